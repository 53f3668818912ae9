''' <summary>
''' Loads the data file, or writes the defaults to it when it is missing or its version differs,
''' then prints the spell name of each id given after the path.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim path As String = args(0)
        Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(GameData))
        Dim data As GameData = Nothing
        If System.IO.File.Exists(path) Then
            Using f As System.IO.Stream = System.IO.File.OpenRead(path)
                data = xs.Deserialize(f)
            End Using
        End If
        If data Is Nothing OrElse data.version <> New GameData().version Then
            data = New GameData
            data.defaultfill()
            Using f As System.IO.Stream = System.IO.File.Create(path)
                xs.Serialize(f, data)
            End Using
        End If
        For Each id As String In args.Skip(1)
            Console.WriteLine("{0} {1}", id, data.SpellData.GetName(CInt(id)))
        Next
    End Sub
End Module
