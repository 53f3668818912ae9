''' <summary>
''' Generic dictionary that XmlSerializer can write and read as a field of GameData. Like
''' NameIdList, the XML is hand-written through IXmlSerializable as a run of item elements, each
''' holding the key, then the value.
''' </summary>
Public Class SDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)
    Implements System.Xml.Serialization.IXmlSerializable
    Private Shared ReadOnly keyer As New System.Xml.Serialization.XmlSerializer(GetType(TKey))
    Private Shared ReadOnly valuer As New System.Xml.Serialization.XmlSerializer(GetType(TValue))

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return Nothing
    End Function

    ''' <summary>
    ''' Leaves the reader just past this dictionary's own element. A key already present fails the
    ''' load, as in NameIdList.
    ''' </summary>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        If reader.IsEmptyElement Then
            reader.Read()
            Exit Sub
        End If
        reader.Read()
        reader.MoveToContent()
        Do While reader.Name = "item"
            reader.ReadStartElement("item")
            Dim key As TKey = keyer.Deserialize(reader)
            Dim value As TValue = valuer.Deserialize(reader)
            reader.ReadEndElement()
            Add(key, value)
            reader.MoveToContent()
        Loop
        reader.ReadEndElement()
    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        For Each pair As KeyValuePair(Of TKey, TValue) In Me
            writer.WriteStartElement("item")
            keyer.Serialize(writer, pair.Key)
            valuer.Serialize(writer, pair.Value)
            writer.WriteEndElement()
        Next
    End Sub

End Class
