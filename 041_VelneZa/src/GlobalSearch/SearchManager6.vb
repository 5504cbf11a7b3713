' Converts search objects to and from the XML tables SearchIndex and SearchRel, and exchanges them
' with the server's Search process through SimpleInterface.ExecuteProcess; each request carries an
' info row with a numeric action. Reading runs MakeCollectionsFromXml, which fills srchCol from
' SearchIndex rows and relCol from SearchRel links, then MakeSearchTree, which hangs each link's
' child under the parent with the matching id. Writing reverses this: CreateSearchXml flattens a
' tree into the same lists, assigning ids with SetFreeId, and MakeXmlFromCollection writes them
' out. SObjFromXml, OpenSearch and CreateSearchXml each replace the lists, so tree building uses
' the last parse.
Imports System.Xml
Imports Common
Imports Common.Diagnostics
Imports IxsaLix.Types.Search

Namespace GlobalSearch

Public Class SearchManager6
    ''' <summary>
    ''' Flat list of the searches, one entry per SearchIndex row; it is replaced, not appended to,
    ''' by each parse or serialization.
    ''' </summary>
    Private srchCol As List(Of Types.Search.Object)
    ''' <summary>
    ''' Ids handed out by SetFreeId during the current CreateSearchXml; the list is only created
    ''' there, which SetFreeId relies on.
    ''' </summary>
    Private newSrchIds As List(Of Int64)
    ''' <summary>
    ''' One Field per parent-child link: parId is the parent's id, subSearchObj the child and pos
    ''' its slot in the parent's fields.
    ''' </summary>
    Private relCol As List(Of Field)

    ''' <summary>Removes all relations with the specified search object from the srchrel and srchindex tables. This action can not be
    ''' canceled.</summary>
    ''' <returns>Returns a string that describes the error that occured if the function returns false.</returns>
    Public Function DeleteSearch(ByVal sObj As Types.Search.Object, ByRef resStr As String) As Boolean
        Dim retVal As Boolean = True
        Dim xman As New Data.XML.Manager

        Try
            xman.AddTable("info")
            xman.AddNew()
            xman.set_ValNum("action", 5)
            xman.set_ValNum("srchId", sObj.id)
            retVal = SimpleInterface.ExecuteProcess(ServerObject.Type.Search, xman.Source, resStr, 0, False, False)

            ' A reply whose info row sets searchHasParent turns a successful call into False, with
            ' resStr still holding that reply.
            If retVal = True AndAlso CheckIfHasParent(resStr) = True Then retVal = False
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Reuses the info table of the given permissions XML if it has one, otherwise appends one with
    ''' a new row, then writes action 6 and usrid before sending.
    ''' </summary>
    Public Sub SetUsrPms(ByVal pmsXmlStr As String, ByVal usrId As Int64)
        Dim xman As New Data.XML.Manager
        Dim resStr As String = ""

        xman.Source = pmsXmlStr
        If xman.SetTable("info") = False Then
            xman.AddTable("info")
            xman.SetTable("info")
            xman.AddNew()
        End If

        xman.set_ValNum("action", System.Convert.ToInt32(6))
        xman.set_ValNum("usrid", usrId)
        ' The return value and reply of ExecuteProcess are ignored and exceptions are not caught,
        ' so callers only learn of a failure through an exception.
        SimpleInterface.ExecuteProcess(ServerObject.Type.Search, xman.Source, resStr, 0, False, False)
    End Sub

    Public Function GetUserPms(ByVal srchId As Int64, ByVal usrId As Int64, ByRef retVal As String) As Boolean
        Dim xman As New Data.XML.Manager
        ' True only when ExecuteProcess reports success; retVal then holds the reply, and an
        ' exception is reported and gives False.
        Dim success As Boolean = False
        retVal = ""

        Try
            xman.AddTable("info")
            xman.AddNew()
            xman.set_ValNum("usrid", usrId)
            xman.set_ValNum("action", 7)
            xman.set_ValNum("srchId", srchId)
            If SimpleInterface.ExecuteProcess(ServerObject.Type.Search, xman.Source, retVal, 0, False, False) = True Then
                success = True
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Reads searchHasParent from the first info row of a reply; invalid XML, a missing info table
    ''' or no row all give False.
    ''' </summary>
    Private Function CheckIfHasParent(ByVal xmlStr As String) As Boolean
        Dim retVal As Boolean = False
        Dim xman As New Data.XML.Manager

        xman.Source = xmlStr
        If xman.IsValid = True Then
            ' And evaluates both operands, so Next runs even after SetTable fails; the flag is
            ' read only when both return True.
            If xman.SetTable("info") And xman.Next Then
                retVal = xman.get_ValBool("searchHasParent")
            End If
        Else
            retVal = False
        End If

        Return retVal
    End Function

    ''' <summary>Creates a search-object from the given parameter</summary>
    Public Function SObjFromXml(ByVal inXmlStr As String) As Types.Search.Object
        Dim retVal As Types.Search.Object = Nothing

        Try
            Me.MakeCollectionsFromXml(inXmlStr, True)

            ' If inXmlStr is not valid XML the lists are left empty, so srchCol holds nothing from
            ' the previous call.
            If srchCol.Count > 0 Then
                ' GetTopId gives -1 when no SearchIndex id is free of a parent, so no object
                ' matches and Nothing is returned.
                Dim topId As Int64 = GetTopId(inXmlStr)
                For Each obj As Types.Search.Object In srchCol
                    If obj.id = topId Then
                        ' The tree is built on the collected object itself; if several rows share
                        ' the top id, the last one's tree is returned.
                        retVal = MakeSearchTree(obj, 0)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            retVal = Nothing
        End Try

        Return retVal
    End Function

    ''' <summary>Reads all the informaton needed to create a search object from the DB.</summary>
    ''' <returns>A list of all search objects existing in the database with the specified action.</returns>
    Public Function OpenSearch(ByRef resStr As String, ByVal inAction As Int32, ByVal srchId As Int64) As Dictionary(Of Int32, Types.Search.Object)
        Dim retVal As New Dictionary(Of Int32, Types.Search.Object)
        Dim xman As New Data.XML.Manager

        Try
            xman.AddTable("info")
            xman.AddNew()
            xman.set_ValNum("action", inAction)
            xman.set_ValNum("srchId", srchId)
            ' The success flag is not checked; the reply is parsed as it is, and an invalid one
            ' leaves the lists empty and the dictionary empty.
            SimpleInterface.ExecuteProcess(ServerObject.Type.Search, xman.Source, resStr, 0, False, False)

            ' Only action 9 reads SearchRel as well; with any other action relCol stays empty, so
            ' the returned searches carry no subsearch fields.
            If inAction = 9 Then
                MakeCollectionsFromXml(resStr, True)
            Else
                MakeCollectionsFromXml(resStr, False)
            End If

            For Each obj As Types.Search.Object In srchCol
                Dim tmp As Types.Search.Object = MakeSearchTree(obj.Clone, 0)
                ' Hidden searches are left out of the result, yet they still appear as subsearches
                ' inside visible ones, because MakeSearchTree does not check visibility.
                If tmp.isVisible = True Then
                    retVal.Add(tmp.id, tmp)
                End If
            Next
        Catch ex As Exception
            ' Add throws on a repeated id; this catch shows the message and returns the searches
            ' added before it.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return retVal
        End Try

        Return retVal
    End Function

    ''' <summary>Tries to find the id of the first search in the collection given by the parameter.
    ''' This has to be the search with a not existing parid in the list before)</summary>
    Private Function GetTopId(ByVal inXmlStr As String) As Int64
        ' Treats SearchRel's id column as the child id, so the root is a SearchIndex id never
        ' listed there; both dictionaries serve as sets. Example: index ids {1, 2, 3} and relation
        ' ids {2, 3} give 1. Invalid XML or no such id gives -1, and if several qualify the last
        ' one met in the loop is kept.
        Dim xman As New Data.XML.Manager
        Dim ids As New Dictionary(Of Int64, Int64)
        Dim parIds As New Dictionary(Of Int64, Int64)
        Dim retVal As Int64 = -1

        xman.Source = inXmlStr
        If xman.IsValid = True Then
            If xman.SetTable("SearchIndex") = True Then
                While xman.Next = True
                    If ids.ContainsKey(xman.get_ValNum("id")) = False Then
                        ids.Add(xman.get_ValNum("id"), xman.get_ValNum("id"))
                    End If
                End While
            End If

            If xman.SetTable("SearchRel") = True Then
                While xman.Next = True
                    If parIds.ContainsKey(xman.get_ValNum("id")) = False Then
                        parIds.Add(xman.get_ValNum("id"), xman.get_ValNum("id"))
                    End If
                End While
            End If
        End If

        For Each kvp As KeyValuePair(Of Int64, Int64) In ids
            If parIds.ContainsKey(kvp.Key) = False Then
                retVal = kvp.Key
            End If
        Next

        Return retVal
    End Function

    ''' <summary>Adds all the subsearches to the parent searchs field-list and thereby creates a searchtree.</summary>
    Private Function MakeSearchTree(ByVal sObj As Types.Search.Object, ByVal nRecursionLevel As Int32) As Types.Search.Object
        ' More than 100 nested levels throws, which also ends cycles: a link whose parId and child
        ' id are both 1 would otherwise recurse forever on search 1.
        If nRecursionLevel > 100 Then Throw New Exception("Invalid search object: The recursion level is too high (danger of stack overflow)")

        Dim retVal As Types.Search.Object = sObj

        For Each fld As Types.Search.Field In relCol
            If fld.parId = sObj.id Then
                fld.subSrchValType = Types.Search.SubSearchValueType.SearchObj
                ' The relation's subSearchObj is replaced by the built subtree, so relCol keeps
                ' that subtree for any later MakeSearchTree call on the same lists.
                fld.subSearchObj = MakeSearchTree(fld.subSearchObj.Clone, nRecursionLevel + 1)
                retVal.fields.Add(fld.pos, fld)
            End If
        Next

        Return retVal
    End Function

    ''' <summary>Creates collections of the objects from a simple and a relation form.</summary>
    Private Sub MakeCollectionsFromXml(ByVal inXml As String, ByVal withFields As Boolean)
        Dim xman As New Data.XML.Manager

        srchCol = New List(Of Types.Search.Object)
        relCol = New List(Of Field)

        xman.Source = inXml
        If xman.IsValid = False Then Exit Sub

        If xman.SetTable("SearchIndex") = True Then
            While xman.Next = True
                Dim tmp As New Types.Search.Object
                tmp.id = xman.get_ValInt("id")
                tmp.name = xman.get_ValStr("name")
                tmp.actionId = xman.get_ValInt("actionId")
                tmp.appendResultId = xman.get_ValNum("appResId")
                tmp.saveResultId = xman.get_ValNum("sveResId")
                tmp.ownerId = xman.get_ValNum("owner")
                tmp.lModUsrId = xman.get_ValNum("lmoduser")
                tmp.lModTme = xman.get_ValDate("lmodtme")
                tmp.crTme = xman.get_ValDate("crTme")
                tmp.isVisible = xman.get_ValBool("isVisible")
                tmp.includeWholeFam = xman.get_ValBool("wholeFam")
                tmp.saveResultName = xman.get_ValStr("sveResName")
                tmp.Pms = xman.get_ValInt("pms")
                tmp.ownerName = xman.get_ValStr("ownerName")
                tmp.lModUsrName = xman.get_ValStr("lModUserName")
                tmp.citOptions = xman.get_ValStr("citoptions")
                ' These two values are not read from the XML; every parsed object gets location
                ' database and format current.
                tmp.type = Types.Search.Location.database
                tmp.version = Types.Search.Format.current
                tmp.searchInPublicSegments = xman.get_ValBool("searchInNetwork")

                ' cond may arrive as text or as embedded XML; the text form is tried first, and an
                ' empty result falls back to get_ValXml.
                Dim xmlFldStr As String = xman.get_Value("cond")
                If xmlFldStr.Length = 0 Then xmlFldStr = xman.get_ValXml("cond")
                tmp.fields = CreateFields(xmlFldStr)
                srchCol.Add(tmp)
            End While
        End If

        ' Relations are read only when withFields is set, and only from rows whose child id
        ' belongs to a search already parsed from SearchIndex.
        If withFields = True AndAlso xman.SetTable("SearchRel") = True Then
            While xman.Next = True
                If SearchInList(srchCol, xman.get_ValNum("id")) = True Then
                    Dim tmp As New Field
                    tmp.parId = xman.get_ValNum("parid")
                    tmp.op = xman.get_ValStr("op")
                    tmp.pos = xman.get_ValInt("pos")
                    tmp.isSubSearch = True
                    tmp.subSearchObj = GetSearchFromList(srchCol, xman.get_ValNum("id"))
                    relCol.Add(tmp)
                End If
            End While
        End If
    End Sub

    Private Function GetSearchFromList(ByVal inList As List(Of Types.Search.Object), ByVal id As Int64) As Types.Search.Object
        For Each [cObj] As Types.Search.Object In inList
            If [cObj].id = id Then Return [cObj]
        Next
        Return New Types.Search.Object
    End Function

    Private Function SearchInList(ByVal inList As List(Of Types.Search.Object), ByVal id As Int64) As Boolean
        For Each [cObj] As Types.Search.Object In inList
            If [cObj].id = id Then Return True
        Next
        Return False
    End Function

    Private Function CreateFields(ByVal inXml As String) As FieldList
        ' Parses the <fields> string made by GetXMLCondFromSObj: each child of the first node
        ' becomes a Field keyed by its pos, with op taken from its attribute and its inner XML
        ' kept as xmlCond. Example: "<fields><field op='a' pos='2'>c</field></fields>" gives one
        ' field under key 2 with xmlCond "c".
        Dim xdoc As New XmlDocument
        Dim retVal As New FieldList
        Dim tmp As Field

        Try
            If inXml = "" Then Return retVal
            xdoc.LoadXml(inXml)

            For Each xnode As XmlNode In xdoc.FirstChild
                tmp = New Field
                tmp.op = xnode.Attributes("op").Value
                tmp.pos = System.Convert.ToInt32(xnode.Attributes("pos").Value)
                tmp.xmlCond = xnode.InnerXml
                retVal.Add(tmp.pos, tmp)
            Next
        Catch ex As Exception
            ' Malformed XML or a missing op or pos attribute is reported, and the fields parsed
            ' before the error are returned.
            ErrorReporting.ReportError(ex)
        End Try

        Return retVal
    End Function


    ''' <summary>Renames the given search and returns true on success. Otherwise false</summary>
    Public Function RenameSearch(ByVal usrId As Int64, ByVal srchId As Int64, ByVal newName As String) As Boolean
        ' Sends action 3 with the user, the search id and the new name; the reply is discarded,
        ' only the success flag is returned, and an exception gives False.
        Dim retVal As Boolean = False
        Dim xman As New Data.XML.Manager
        Dim resStr As String = ""

        Try
            xman.AddTable("info")
            xman.AddNew()
            xman.set_ValNum("usrid", usrId)
            xman.set_ValNum("action", 3)
            xman.set_ValNum("srchId", srchId)
            xman.set_ValStr("srchNme", newName)
            retVal = SimpleInterface.ExecuteProcess(ServerObject.Type.Search, xman.Source, resStr, 0, False, False)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            retVal = False
        End Try

        Return retVal
    End Function

    Public Function SaveSearch(ByVal inSObj As Types.Search.Object, ByRef resStr As String) As Boolean
        Dim retVal As Boolean = False
        Dim xman As New Data.XML.Manager

        Try
            ' The tree is serialized first and the info table with action 1 is then added to the
            ' same document, so one request carries SearchIndex, SearchRel and info.
            xman.Source = CreateSearchXml(inSObj)
            xman.AddTable("info")
            xman.AddNew()
            xman.set_ValNum("action", 1)
            retVal = SimpleInterface.ExecuteProcess(ServerObject.Type.Search, xman.Source, resStr, 0, False, False)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>Turns a search-object into an xml-string (standard form)</summary>
    Public Function CreateSearchXml(ByVal inSObj As Types.Search.Object) As String
        ' All three lists must be reset before AddSearchToCollection, since SetFreeId checks
        ' newSrchIds and srchCol for ids already taken.
        srchCol = New List(Of Types.Search.Object)
        newSrchIds = New List(Of Int64)
        relCol = New List(Of Field)
        AddSearchToCollection(inSObj)
        Return MakeXmlFromCollection()
    End Function

    Private Function MakeXmlFromCollection() As String
        ' Writes the lists in the shape MakeCollectionsFromXml reads: one SearchIndex row per
        ' search and one SearchRel row per link, with the child's id in the id column.
        Dim xman As New Data.XML.Manager
        xman.AddTable("SearchIndex")

        For Each sObj As Types.Search.Object In srchCol
            xman.AddNew()
            xman.set_ValNum("id", sObj.id)
            xman.set_ValStr("Name", sObj.name)
            xman.set_ValStr("appResId", sObj.appendResultId.ToString)
            xman.set_ValStr("sveResId", sObj.saveResultId.ToString)
            xman.set_ValNum("actionId", sObj.actionId)
            xman.set_ValStr("cond", GetXMLCondFromSObj(sObj))
            xman.set_ValBool("isNew", sObj.isNew)
            xman.set_valBool("isVisible", sObj.isVisible)
            xman.set_ValBool("wholeFam", sObj.includeWholeFam)
            xman.set_ValStr("sveResName", sObj.saveResultName)
            xman.set_ValStr("citoptions", sObj.citOptions)
            xman.set_ValBool("searchInNetwork", sObj.searchInPublicSegments)

            xman.set_ValNum("owner", sObj.ownerId)
            xman.set_ValNum("lmoduser", sObj.lModUsrId)
            xman.set_ValDate("lmodtme", sObj.lModTme)
            xman.set_ValDate("crTme", sObj.crTme)
            xman.set_ValNum("pms", sObj.Pms)
            xman.set_ValStr("ownerName", sObj.ownerName)
            xman.set_ValStr("lModUserName", sObj.lModUsrName)
        Next

        xman.AddTable("SearchRel")

        For Each fld As Types.Search.Field In relCol
            xman.AddNew()
            xman.set_ValNum("parId", fld.parId)
            xman.set_ValNum("id", fld.subSearchObj.id)
            xman.set_ValNum("pos", fld.pos)
            xman.set_ValStr("op", fld.op)
        Next

        Return xman.Source
    End Function

    ''' <summary>Recursively traverses the search-object and its subsearches and adds every search to a global collection</summary>
    Private Sub AddSearchToCollection(ByVal inSObj As Types.Search.Object)
        SetFreeId(inSObj)
        srchCol.Add(inSObj)

        For Each fld As Types.Search.Field In inSObj.fields.Values
            If fld.isSubSearch = True Then
                SetFreeId(fld.subSearchObj)

                ' parId takes the parent's id after SetFreeId ran on it, so the link matches the
                ' id written to SearchIndex.
                fld.parId = inSObj.id
                relCol.Add(fld)
                AddSearchToCollection(fld.subSearchObj)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives the smallest positive id not yet handed out nor held by a search already collected when
    ''' the id is below 1 or was already
    ''' handed out. Example: handed out {1, 2, 4} and id 0 gives 3. Other positive ids are kept and
    ''' not recorded.
    ''' </summary>
    Private Sub SetFreeId(ByRef inSObj As Types.Search.Object)
        Dim vtmp As Int32 = 1
        If newSrchIds.Contains(inSObj.id) = True Or inSObj.id < 1 Then
            ' Probing counts up from 1 and also skips ids held by searches already collected.
            ' Example: collected ids {1, 5}, none handed out yet, and id 0 gives 2.
            While newSrchIds.Contains(vtmp) = True OrElse SearchInList(srchCol, vtmp) = True
                vtmp += 1
            End While

            inSObj.id = vtmp
            newSrchIds.Add(vtmp)
        End If
    End Sub

    Private Function GetXMLCondFromSObj(ByVal inSObj As Types.Search.Object) As String
        ' Joins only non-subsearch fields inside <fields>; a search without plain fields gives
        ' "<fields></fields>".
        Dim retVal As String = ""

        For Each fld As Types.Search.Field In inSObj.fields.Values
            If fld.isSubSearch = False Then
                retVal += CreateXMLNode(fld)
            End If
        Next
        retVal = "<fields>" & retVal & "</fields>"

        Return retVal
    End Function

    Private Function CreateXMLNode(ByVal inFld As Types.Search.Field) As String
        ' op and xmlCond are concatenated verbatim inside single-quoted markup, so xmlCond must be
        ' well-formed XML for CreateFields to read it back.
        Return "<field op='" & inFld.op & "' pos='" & inFld.pos.ToString & "'>" & inFld.xmlCond & "</field>"
    End Function

End Class

End Namespace
