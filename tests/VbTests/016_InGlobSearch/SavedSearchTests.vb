Imports IxsaLix.Types.Search

''' <summary>
''' Saved searches on the server through InGlobSearch.Itf, as 032's GLOBSearchNEW uses it (a fresh
''' Itf, Init with the search database and the user, then one call).
''' </summary>
<Collection("SipServer")>
Public Class SavedSearchTests
    Private ReadOnly searchDb As String = Path.Combine(Path.GetTempPath(), "search016.db")

    Public Sub New(ByVal fixture As SipServerFixture)
        If Not File.Exists(searchDb) Then
            Dim db As New Common.Data.Database.Connector With {.UseOpenedConnections = False}
            Assert.True(db.CreateDb(searchDb))
            db.Close()
        End If
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    Private Function NewItf() As InGlobSearch.Itf
        Dim itf As New InGlobSearch.Itf
        itf.Init(searchDb, VelneZa.User.Login.ActiveUser.Id)
        Return itf
    End Function

    Private Shared Function NewSearch(ByVal name As String, ByVal visible As Boolean, ParamArray conds() As String) As [Object]
        Dim s As New [Object] With {.name = name, .isNew = True, .isVisible = visible}
        For i As Integer = 0 To conds.Length - 1
            s.fields.Add(i + 1, New Field With {.op = "and", .pos = i + 1, .xmlCond = conds(i)})
        Next
        Return s
    End Function

    Private Shared Function AddSubSearch(ByVal parent As [Object], ByVal child As [Object]) As [Object]
        Dim pos As Integer = parent.fields.Count + 1
        parent.fields.Add(pos, New Field With {.op = "or", .pos = pos, .isSubSearch = True, .subSearchObj = child})
        Return parent
    End Function

    Private Function Find(ByVal name As String) As [Object]
        Return NewItf().OpenSearchList6("").Values.Cast(Of [Object]).FirstOrDefault(Function(s) s.name = name)
    End Function

    <Fact>
    Public Sub SavedSearchIsStoredRenamedOpenedAndDeleted()
        Dim sObj As [Object] = AddSubSearch(NewSearch("Solar rails", True, "<cnd><txt>rail</txt></cnd>"),
                                            NewSearch("", False, "<cnd><cc>DE</cc></cnd>"))
        Assert.True(NewItf().SaveSearch6(sObj, ""))

        Dim listed As [Object] = Find("Solar rails")
        Assert.NotNull(listed)
        Assert.Equal(Location.Database, listed.type)
        Assert.Equal(Format.Version30, listed.version)
        Assert.Equal(4, listed.Pms)
        Assert.True(NewItf().RenameSearch6(listed.id, "Solar mounting rails"))

        Dim opened As [Object] = CType(NewItf().OpenSearchSingle6(listed.id, "")(listed.id), [Object])
        Assert.Equal("Solar mounting rails", opened.name)
        Assert.Equal("<cnd><txt>rail</txt></cnd>", CType(opened.fields(1), Field).xmlCond)
        Dim subField As Field = CType(opened.fields(2), Field)
        Assert.Equal("or", subField.op)
        Assert.Equal(SubSearchValueType.SearchObj, subField.subSrchValType)
        Assert.Equal("<cnd><cc>DE</cc></cnd>", CType(subField.subSearchObj.fields(1), Field).xmlCond)

        Assert.True(NewItf().DeleteSearch6(opened, ""))
        Assert.Null(Find("Solar mounting rails"))
    End Sub

    ''' <summary>
    ''' A search used inside another is refused with the reply that names the other one; the
    ''' search that uses it can be deleted.
    ''' </summary>
    <Fact>
    Public Sub SearchUsedInAnotherSearchIsNotDeleted()
        Assert.True(NewItf().SaveSearch6(NewSearch("Clamps", True, "<cnd><txt>clamp</txt></cnd>"), ""))
        Dim clamps As [Object] = Find("Clamps")
        Assert.True(NewItf().SaveSearch6(AddSubSearch(NewSearch("Clamps in DE", True, "<cnd><cc>DE</cc></cnd>"), clamps), ""))

        Dim reply As String = ""
        Assert.False(NewItf().DeleteSearch6(clamps, reply))
        Assert.Contains("Clamps in DE", reply)
        Assert.NotNull(Find("Clamps"))

        Assert.True(NewItf().DeleteSearch6(Find("Clamps in DE"), reply))
        Assert.True(NewItf().DeleteSearch6(clamps, reply))
        Assert.Null(Find("Clamps"))
    End Sub

    ''' <summary>Searches kept in files: object to XML and back, without Init or a database.</summary>
    <Fact>
    Public Sub SearchObjectConvertsToXmlAndBack()
        Dim sObj As [Object] = AddSubSearch(NewSearch("Pumps", True, "<cnd><txt>pump</txt></cnd>"),
                                            NewSearch("Valves", False, "<cnd><txt>valve</txt></cnd>"))
        Dim xml As String = New InGlobSearch.Itf().SearchObjectToXml(sObj)
        Dim back As [Object] = New InGlobSearch.Itf().XmlToSearchObject(xml)

        Assert.Equal("Pumps", back.name)
        Assert.Equal("<cnd><txt>pump</txt></cnd>", CType(back.fields(1), Field).xmlCond)
        Assert.Equal("Valves", CType(back.fields(2), Field).subSearchObj.name)
    End Sub

    ''' <summary>
    ''' A search opened from the server keeps its id when a new sub-search is added to it; the new
    ''' one gets another id, so the XML reads back as the same tree.
    ''' </summary>
    <Fact>
    Public Sub OpenedSearchWithANewSubSearchConvertsToXmlAndBack()
        Dim sObj As [Object] = NewSearch("Pumps", True, "<cnd><txt>pump</txt></cnd>")
        sObj.id = 2
        sObj.isNew = False
        AddSubSearch(sObj, NewSearch("Valves", False, "<cnd><txt>valve</txt></cnd>"))
        Dim back As [Object] = New InGlobSearch.Itf().XmlToSearchObject(New InGlobSearch.Itf().SearchObjectToXml(sObj))

        Assert.NotNull(back)
        Assert.Equal(2L, back.id)
        Assert.Equal("Valves", CType(back.fields(2), Field).subSearchObj.name)
    End Sub
End Class
