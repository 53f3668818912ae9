''' <summary>
''' Tests GameData and its NameIdList lists with xUnit facts, starting from data built by
''' defaultfill and round-tripping it as in-memory XML through one shared XmlSerializer. Filled,
''' Save and Load are the helpers each fact composes, and Lists uses reflection so that checks reach
''' every NameIdList field without naming each one. The facts cover defaults, lookups, add and
''' remove, enumeration, a full save-load round trip, and loading empty or duplicate-keyed XML.
''' </summary>
Public Class GameDataTests
    Private Shared ReadOnly Xs As New System.Xml.Serialization.XmlSerializer(GetType(GameData))

    Private Shared Function Filled() As GameData
        Dim g As New GameData
        g.defaultfill()
        Return g
    End Function

    Private Shared Function Save(ByVal g As GameData) As String
        Dim w As New System.IO.StringWriter
        Xs.Serialize(w, g)
        Return w.ToString()
    End Function

    Private Shared Function Load(ByVal xml As String) As GameData
        Return Xs.Deserialize(New System.IO.StringReader(xml))
    End Function

    ''' <summary>
    ''' GetFields returns only public fields, and the type must be exactly NameIdList, so properties
    ''' and fields of derived types are skipped.
    ''' </summary>
    Private Shared Function Lists() As IEnumerable(Of System.Reflection.FieldInfo)
        Return GetType(GameData).GetFields().Where(Function(f) f.FieldType Is GetType(GameData.NameIdList))
    End Function

    <Fact>
    Public Sub DefaultfillFillsEveryListButSpellsFilter()
        Dim g = Filled()
        For Each f In Lists()
            ' After defaultfill, SpellsFilter is expected to still be Nothing, so it is checked
            ' for null instead of a count.
            If f.Name = "SpellsFilter" Then
                Assert.Null(f.GetValue(g))
            Else
                Assert.True(f.GetValue(g).Count > 0, f.Name)
            End If
        Next
        Assert.Equal("Increase armor level 20", g.SalvageInfo(15))
    End Sub

    <Fact>
    Public Sub LookupByIdGivesNameOrEmpty()
        Dim g = Filled()
        Assert.Equal("Summoning Mastery Self 7", g.SpellData.GetName(6122))
        Assert.Equal("Armor", g.RuleAppliesTo.Item(2).name)
        Assert.True(g.RuleAppliesTo.ContainsKey(4194304))
        Assert.Equal("(Not Applicable)", g.RuleWeaponTypes.GetName(0))
        ' An absent id gives an empty name from GetName but Nothing from Item.
        Assert.Equal("", g.SpellData.GetName(1))
        Assert.Null(g.SpellData.Item(1))
        Assert.False(g.SpellData.ContainsKey(1))
        ' Keys match whole values, not bit flags: 2 + 4194304 = 4194306 is not a key, though 2 and
        ' 4194304 each are.
        Assert.Equal("", g.RuleAppliesTo.GetName(2 + 4194304))
    End Sub

    <Fact>
    Public Sub AddKeepsFirstNameAndRemoveTakesOut()
        Dim l As New GameData.NameIdList
        Dim first = l.Add("One", 1)
        ' Adding an existing id returns the stored entry and keeps its first name.
        Assert.Same(first, l.Add("Other", 1))
        Assert.Equal("One", l.GetName(1))
        Assert.Equal(1, l.Count)
        ' Removing an absent id changes nothing and does not throw.
        l.Remove(2)
        Assert.Equal(1, l.Count)
        l.Remove(1)
        Assert.False(l.ContainsKey(1))
        Assert.Equal(0, l.Count)
    End Sub

    <Fact>
    Public Sub ForEachYieldsNameIdEntries()
        Dim g = Filled()
        Dim ids As New List(Of Integer)
        For Each n As GameData.NameId In g.HeritageStrings
            Assert.Equal(g.HeritageStrings.GetName(n.Id), n.name)
            ids.Add(n.Id)
        Next
        ' Enumeration order is not asserted, so the ids are sorted before comparison.
        ids.Sort()
        Assert.Equal(Enumerable.Range(1, 11), ids)
    End Sub

    <Fact>
    Public Sub SaveThenLoadGivesTheSameData()
        Dim g = Filled()
        g.version = 12
        g.info = "edited"
        g.SalvageInfo.Add(16, "Added")
        ' Created here because Lists later reads Count on every list, and defaultfill leaves this
        ' one Nothing.
        g.SpellsFilter = New GameData.NameIdList
        g.SpellsFilter.Add("Filtered", 7).Flags = 3
        Dim back = Load(Save(g))
        Assert.Equal(12, back.version)
        Assert.Equal("edited", back.info)
        Assert.Equal(g.SalvageInfo, back.SalvageInfo)
        For Each f In Lists()
            Dim a As GameData.NameIdList = f.GetValue(g)
            Dim b As GameData.NameIdList = f.GetValue(back)
            Assert.Equal(a.Count, b.Count)
            For Each n As GameData.NameId In a
                Assert.Equal(n.name, b.GetName(n.Id))
                Assert.Equal(n.Flags, b.Item(n.Id).Flags)
            Next
        Next
    End Sub

    <Fact>
    Public Sub LoadErrorPaths()
        Dim g = Filled()
        ' Emptied collections must save as self-closing elements and load back empty, while
        ' untouched lists keep their defaults.
        g.SalvageInfo.Clear()
        g.SpellData = New GameData.NameIdList
        Dim xml = Save(g)
        Assert.Contains("<SalvageInfo />", xml)
        Assert.Contains("<SpellData />", xml)
        Dim back = Load(xml)
        Assert.Empty(back.SalvageInfo)
        Assert.Equal("Ceramic", back.SalvageData.GetName(1))
        Assert.Equal(0, back.SpellData.Count)
        Assert.Equal("Melee Defense", back.EquipSkill.GetName(6))

        Dim twice = "<NameId><name>a</name><Id>1</Id></NameId><NameId><name>b</name><Id>1</Id></NameId>"
        ' A duplicate key inside ReadXml surfaces from Deserialize wrapped in
        ' InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Function() Load("<GameData><SetStrings>" & twice & "</SetStrings></GameData>"))
        Dim pair = "<item><int>15</int><string>a</string></item>"
        Assert.Throws(Of InvalidOperationException)(Function() Load("<GameData><SalvageInfo>" & pair & pair & "</SalvageInfo></GameData>"))
    End Sub
End Class
