' Loads, renames, deletes and saves search definitions, each stored as one SearchIndex row whose
' cond column holds its plain fields as XML, with nested sub-searches linked through SearchRel
' parent/child rows. Loading reads an index row, parses its XML into fields keyed by position,
' then recurses into every SearchRel child to rebuild the sub-search tree. Saving walks the same
' tree depth-first: it stamps ids and times, writes each index row, and links each child to its
' parent. After a delete or a save, RemoveDeadSearches purges orphaned relation rows and hidden
' index rows in one transaction. The shared counter fieldErrPos supplies the key whenever two
' fields claim the same position.
Imports IxsaLix
Imports IxsaLix.Types
Imports IxsaLix.Types.Search
Imports Common.Data
Imports Common.Data.Database
Imports MeGlob
Imports Common.Diagnostics
Imports IxsaLix.Types.KeyNameType
Public Class DBSearchNEW

    ''' <summary>
    ''' Each position clash takes the next value above 1000000, so the first clash gets 1000001. The
    ''' counter is shared and never reset, so these keys keep rising across all loads in the
    ''' process.
    ''' </summary>
    Shared fieldErrPos As Long = 1000000

    ''' <summary>
    ''' Save clears this and then fills it with the id of the saved search and of every nested
    ''' sub-search.
    ''' </summary>
    Private Shared excludeIds() As Long


    ''' <summary>
    ''' Returns an empty new object when the connection fails; otherwise GetSObjFromRs builds it
    ''' together with its whole sub-search tree.
    ''' </summary>
    Public Shared Function GetSearch(ByVal searchId As Long) As Types.Search.Object
        Dim db As New Connector
        Dim sObj As New Types.Search.Object
        If db.Connect(Glob.SearchDbPath) Then
            sObj = GetSObjFromRs(db, searchId)
            db.Close()
        End If
        Return sObj
    End Function

    ''' <summary>
    ''' Only header columns are read, so the listed objects carry no fields; hidden rows (isVisible
    ''' = 0) are left out.
    ''' </summary>
    Public Shared Function GetSearchList() As Hashtable
        Dim db As New Connector
        Dim list As New Hashtable

        Dim rs As RecordSet = Nothing
        If db.Connect(Glob.SearchDbPath) Then
            If Methods.GetRecordset(db, "Select * from SearchIndex where isVisible <> 0", rs) Then
                While rs.ReadNext
                    Dim item As New Types.Search.Object
                    item.id = rs.ValNum("id")
                    item.name = rs.ValStr("name")
                    item.crTme = rs.ValDate("crTme")
                    item.lModTme = rs.ValDate("lModTme")
                    item.ownerId = rs.ValNum("OwnerId")
                    item.ownerName = rs.ValStr("OwnerName")
                    item.type = CType(rs.ValNum("type"), Types.Search.Location)
                    item.version = Types.Search.Format.cCondNew
                    ' When an id appears more than once, the first row is kept and later rows are
                    ' skipped.
                    If Not list.ContainsKey(item.id) Then list.Add(item.id, item)
                End While
            End If
            If Not rs Is Nothing Then rs.Close()
            db.Close()
        End If
        Return list
    End Function

    ''' <summary>
    ''' Single quotes in the name are doubled so it stays one SQL string literal. The result is what
    ''' Execute reports, or False when the connection fails.
    ''' </summary>
    Public Shared Function RenameSearch(ByVal searchId As Integer, ByVal newName As String) As Boolean
        Dim result As Boolean = False
        Dim db As New Connector
        If db.Connect(Glob.SearchDbPath) Then
            result = db.Execute("update SearchIndex set name = '" & Replace(newName, "'", "''") & "' where id = " & searchId.ToString)
            db.Close()
        End If
        Return result
    End Function

    ''' <summary>
    ''' If the query fails, an empty object is returned. Otherwise one index row fills the header
    ''' values, and CreateFields rebuilds the fields and, through AddSubSearches, recurses back here
    ''' for each child. All levels share the same open connection.
    ''' </summary>
    Private Shared Function GetSObjFromRs(ByVal db As Connector, ByVal inSrchId As Long)
        Dim currSObj As New Search.Object
        Dim rs As RecordSet = Nothing
        If Methods.GetRecordset(db, "Select * from SearchIndex where id = " & inSrchId.ToString, rs) Then
            rs.ReadNext()

            currSObj.id = rs.ValNum("id")
            currSObj.name = rs.ValStr("name")
            currSObj.crTme = rs.ValDate("crTme")
            currSObj.lModTme = rs.ValDate("lModTme")
            currSObj.type = rs.ValNum("type")
            currSObj.lModUsrId = rs.ValNum("lModUserId")
            currSObj.lModUsrName = rs.ValStr("lModUserName")

            currSObj.ownerId = rs.ValNum("OwnerId")
            currSObj.ownerName = rs.ValStr("OwnerName")
            currSObj.appendResultId = rs.ValNum("appResId")
            currSObj.saveResultId = rs.ValNum("sveResId")

            currSObj.saveResultName = rs.ValStr("sveResName")
            currSObj.dateBehind = rs.ValBool("dateBehind")
            currSObj.isVisible = rs.ValBool("isVisible")
            currSObj.type = CType(rs.ValNum("type"), Location)
            currSObj.includeWholeFam = rs.ValNum("wholeFam")
            currSObj.version = 3
            ' The fields come from the cond XML of this row plus every SearchRel row whose parId
            ' is this id.
            currSObj.fields = CreateFields(db, currSObj.id, rs.ValStr("cond"))
            ' The owner gets Pms 4; every other user gets 2.
            If currSObj.ownerId = Glob.User.Id Then
                currSObj.Pms = 4
            Else
                currSObj.Pms = 2
            End If
        End If
        If Not rs Is Nothing Then rs.Close()
        Return currSObj
    End Function


    ''' <summary>
    ''' XML fields are added before sub-searches. On a position clash, the sub-search is therefore
    ''' the one moved to a fieldErrPos key.
    ''' </summary>
    Private Shared Function CreateFields(ByVal db As Connector, ByVal inSrchId As Long, ByVal inXMLCond As String) As Search.FieldList
        Dim currFieldList As New Search.FieldList

        '*** add fields from xml cond
        AddXMLFields(currFieldList, inXMLCond)

        '*** add sub Searches
        AddSubSearches(db, currFieldList, inSrchId)
        Return currFieldList
    End Function

    ''' <summary>
    ''' Each relation row becomes a sub-search field: pos and op come from the relation row, and the
    ''' child object is loaded recursively by its id. The nesting depth follows the chain of
    ''' relation rows.
    ''' </summary>
    Private Shared Sub AddSubSearches(ByVal db As Connector, ByRef inFieldList As Search.FieldList, ByVal inSrchId As Long)
        Dim rs As RecordSet = Nothing
        If Methods.GetRecordset(db, "Select * from SearchRel where parId = " & inSrchId.ToString, rs) Then
            While rs.ReadNext
                Dim subFld As New Types.Search.Field
                subFld.op = rs.ValStr("op")
                subFld.pos = rs.ValNum("pos")
                subFld.isSubSearch = True
                subFld.subSrchValType = SubSearchValueType.searchObjectX
                subFld.subSearchObj = GetSObjFromRs(db, rs.ValNum("id"))
                AddFieldToList(inFieldList, subFld)

            End While
        End If
        If Not rs Is Nothing Then rs.Close()
    End Sub

    ''' <summary>
    ''' Each child of the root element must carry op and pos attributes; its inner XML is kept
    ''' verbatim as xmlCond. For example, &lt;fields&gt;&lt;field op='and'
    ''' pos='2'&gt;…&lt;/field&gt;&lt;/fields&gt; yields one field under key 2 with op "and". A
    ''' parse error or a missing attribute is reported and ends the loop; fields already added stay
    ''' in the list.
    ''' </summary>
    Private Shared Sub AddXMLFields(ByRef inFieldList As FieldList, ByVal inXMLCond As String)
        Dim cond As Field
        Dim xmlCond As New System.Xml.XmlDocument

        Try
            xmlCond.LoadXml(inXMLCond)
            For Each fld As System.Xml.XmlNode In xmlCond.FirstChild
                cond = New Field
                cond.op = fld.Attributes("op").Value
                cond.pos = Convert.ToInt64(fld.Attributes("pos").Value)
                cond.xmlCond = fld.InnerXml
                AddFieldToList(inFieldList, cond)
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' On a duplicate pos, the field's pos is rewritten to the new fieldErrPos value before it is
    ''' added, so the list key and the field's pos stay equal.
    ''' </summary>
    Private Shared Sub AddFieldToList(ByRef inFieldList As Search.FieldList, ByRef fld As Search.Field)
        If inFieldList.ContainsKey(fld.pos) Then
            fieldErrPos += 1
            fld.pos = fieldErrPos
        End If
        inFieldList.Add(fld.pos, fld)
    End Sub

    ''' <summary>
    ''' Only the index row is deleted here. Its relation rows and any hidden children that become
    ''' unreferenced are removed by RemoveDeadSearches afterwards, over a separate connection.
    ''' </summary>
    Public Shared Sub RemoveSearch(ByVal inSrchId As Long)
        Dim db As New Connector
        If db.Connect(Glob.SearchDbPath) Then
            db.Execute("delete from SearchIndex where id = " & inSrchId.ToString)
            db.Close()
        End If
        RemoveDeadSearches()
    End Sub

    ''' <summary>
    ''' Each pass deletes relation rows whose parent is gone, then hidden index rows that no
    ''' relation row references. Removing a hidden child can orphan its own relation rows, so the
    ''' passes repeat until none are left. For example, after deleting visible A with chain A→B→C (B
    ''' and C hidden): pass 1 removes A→B and then B, pass 2 removes B→C and then C, and the next
    ''' check finds nothing, so the transaction commits. Any failed statement rolls back and returns
    ''' False.
    ''' </summary>
    Public Shared Function RemoveDeadSearches() As Boolean
        Dim db As New Connector
        If db.Connect(Glob.SearchDbPath) Then
            db.BeginTransaction()
            Do
            ' Access, SQL Server and SQLite use NOT IN subqueries; every other database type uses
            ' the LEFT JOIN delete form.
            If db.DatabaseType = SipConnection.ConnectionType.access Or db.DatabaseType = SipConnection.ConnectionType.sqlServer Or db.DatabaseType = SipConnection.ConnectionType.sqLite Then
                If Not db.Execute("delete from SearchRel where (parId) not in (select Id from SearchIndex)") Then
                    db.RollbackTransaction()
                    db.Close()
                    Return False
                End If
                If Not db.Execute("delete from SearchIndex where isVisible = 0 and ((id) not in (select id from SearchRel))") Then
                    db.RollbackTransaction()
                    db.Close()
                    Return False
                End If
            Else
                If Not db.Execute("delete sr.* from SearchRel as sr LEFT JOIN SearchIndex as si ON (sr.parId = si.Id) where si.Id is null") Then
                    db.RollbackTransaction()
                    db.Close()
                    Return False
                End If
                If Not db.Execute("delete si.* from SearchIndex as si LEFT JOIN SearchRel as sr ON (si.id = sr.id) where sr.Id is null and si.isVisible = false") Then
                    db.RollbackTransaction()
                    db.Close()
                    Return False
                End If
            End If
            Loop While HasDeadRelations(db)
            db.CommitTransaction()
            db.Close()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when at least one SearchRel row points to a parent id that has no SearchIndex row.
    ''' </summary>
    Private Shared Function HasDeadRelations(ByVal db As Connector) As Boolean
        Dim rs As RecordSet = db.GetRecordSet("select sr.parId from SearchRel as sr LEFT JOIN SearchIndex as si ON (sr.parId = si.Id) where si.Id is null")
        Dim result As Boolean = rs.HasRows
        rs.Close()
        Return result
    End Function

    ''' <summary>
    ''' The order matters: the tables are ensured, the stored copy of an existing search is removed,
    ''' the tree is written fresh, and the leftovers are purged. A search with id 0 or marked new
    ''' skips the removal step.
    ''' </summary>
    Public Shared Sub Save(ByRef inSrchObj As Types.Search.Object)
        Dim db As New Connector

        ReDim excludeIds(-1)

        If db.Connect(Glob.SearchDbPath) Then
            ' Nothing is written when either table is missing and cannot be created.
            If PrepareTables(db) Then
                '*** get all involved search ids we do not want to update orr change
                excludeIds = GetExcludeIds(inSrchObj)
                '*** remove all old searches
                If Not (inSrchObj.id = 0 Or inSrchObj.isNew) Then RemoveSearch(inSrchObj.id)

                '*** save sObject
                SearchObjectToDB(db, inSrchObj, -1, 0, "")

                RemoveDeadSearches()
            End If
            db.Close()
        End If


    End Sub

    ''' <summary>
    ''' The parent's index row is written before its children. Each child's relation row is written
    ''' only after the child's id is settled. The root is passed parent -1, so it gets no relation
    ''' row.
    ''' </summary>
    Private Shared Sub SearchObjectToDB(ByVal db As Connector, ByRef inSrchObj As Types.Search.Object, ByVal parSearchId As Long, ByVal pos As Long, ByVal op As String)
        '*** prepare search (id, visiblefalg)
        PrepareSearchObject(db, inSrchObj)
        '*** save search index
        SetSearchIndex(db, inSrchObj)
        '*** save search fields
        For Each fld As Search.Field In inSrchObj.fields.Values
            ' Plain fields are not saved here; SetSearchIndex serializes them into the cond
            ' column.
            If fld.isSubSearch Then
                '*** save sub search
                SearchObjectToDB(db, fld.subSearchObj, inSrchObj.id, fld.pos, fld.op)
            End If
        Next
        If parSearchId > 0 Then SetSearchRel(db, parSearchId, inSrchObj.id, pos, op)
    End Sub

    ''' <summary>
    ''' Updates the row with this id when one exists, otherwise adds a new one. The name is written
    ''' only when it is non-blank, so a blank name keeps the stored one. The type column is always
    ''' written as cGeneric.
    ''' </summary>
    Private Shared Sub SetSearchIndex(ByVal db As Connector, ByVal inSObj As Types.Search.Object)

        '*** load details
        Dim rs As RecordSet = db.GetRecordSet("Select * from SearchIndex where id = " & inSObj.id.ToString)
        Dim type As Types.Search.Location = Types.Search.Location.cGeneric

        If rs.HasRows Then
            rs.ReadNext()
        Else
            rs.AddNew()
        End If
        '*** nur Umbenennen
        If Not inSObj.name Is Nothing AndAlso Not inSObj.name.Trim.Length = 0 Then
            rs.ValStr("Name") = inSObj.name
        End If
        rs.ValNum("id") = inSObj.id
        rs.ValDate("crTme") = inSObj.crTme
        rs.ValDate("lModTme") = inSObj.lModTme
        rs.ValNum("type") = type
        rs.ValStr("ownerName") = inSObj.ownerName
        rs.ValNum("ownerId") = inSObj.ownerId

        rs.ValStr("lModUserName") = inSObj.lModUsrName
        rs.ValStr("lModUserId") = inSObj.lModUsrId
        rs.ValStr("appResId") = inSObj.appendResultId
        rs.ValStr("sveResId") = inSObj.saveResultId
        rs.ValStr("sveResName") = inSObj.saveResultName
        ' Convert.ToInt32 stores each flag as 1 for True and 0 for False.
        rs.ValNum("dateBehind") = Convert.ToInt32(inSObj.dateBehind)
        rs.ValNum("isVisible") = Convert.ToInt32(inSObj.isVisible)
        rs.ValNum("wholeFam") = Convert.ToInt32(inSObj.includeWholeFam)
        ' cond holds only the plain fields; sub-searches live in SearchRel.
        rs.ValStr("cond") = GetXMLCondFromSObj(inSObj)
        rs.Update()
        rs.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when both tables exist or were just created. On an existing SearchIndex,
    ''' adding the wholeFam column is attempted on every call, and its result does not affect the
    ''' return value.
    ''' </summary>
    Private Shared Function PrepareTables(ByRef inDb As Connector) As Boolean
        Dim result As Boolean = False
        Dim SearchIndexOk As Boolean = False
        Dim SearchRelOk As Boolean = False
        If inDb.TableExists("SearchIndex") Then
            SearchIndexOk = True
            inDb.Execute("alter table SearchIndex add column wholeFam bit")
        Else
            SearchIndexOk = inDb.Execute("create table SearchIndex (id number, Name text, crTme date, lModTme date, type number, OwnerName text, OwnerId number, lModUserName text, lModUserId number, appResId number, sveResId number, sveResName text, dateBehind bit, isVisible bit, cond memo, wholeFam bit)")
            inDb.Execute("alter table SearchIndex add constraint pk_DownAreaSelection primary key (id)")
        End If
        If inDb.TableExists("SearchRel") Then
            SearchRelOk = True
        Else
            ' A parent can link a given child only once, since (parId, id) is the key.
            SearchRelOk = inDb.Execute("create table SearchRel (parId number, id number, pos number, op text)")
            inDb.Execute("alter table SearchRel add constraint pk_DownAreaSelection primary key (parId, id)")
        End If
        If SearchIndexOk And SearchRelOk Then result = True
        Return result
    End Function

    Private Shared Sub SetSearchRel(ByVal db As Connector, ByVal parId As Long, ByVal id As Long, ByVal pos As Long, ByVal op As String)
        db.Execute("insert into SearchRel (parId, id, pos, op) values(" & parId.ToString & ", " & id.ToString & ", " & pos.ToString & ",'" & Replace(op, "'", "''") & "')")
    End Sub

    ''' <summary>
    ''' A fresh sequence id, creation time and owner are assigned when the search is new or its id
    ''' lies outside 1..999999; for example, id 0 or 1000000 gets a new id. The modification time
    ''' and user are refreshed on every save.
    ''' </summary>
    Private Shared Sub PrepareSearchObject(ByRef db As Connector, ByVal inSrchObj As Types.Search.Object)
        '*** create new search Id
        If inSrchObj.isNew Or inSrchObj.id < 1 Or inSrchObj.id > 999999 Then
            inSrchObj.id = GetNewSearchId(db)
            inSrchObj.crTme = Date.Now
            inSrchObj.ownerId = Glob.User.Id
            inSrchObj.ownerName = Glob.User.Name
        End If
        inSrchObj.lModTme = Date.Now
        inSrchObj.lModUsrName = Glob.User.Name
        inSrchObj.lModUsrId = Glob.User.Id
    End Sub

    ''' <summary>
    ''' The root id comes first, then the sub-search ids depth-first.
    ''' </summary>
    Private Shared Function GetExcludeIds(ByVal sObj As Search.Object) As Long()
        Dim result(-1) As Long
        AddIdToArr(sObj, result)
        Return result
    End Function

    Private Shared Sub AddIdToArr(ByVal sObj As Search.Object, ByRef arr() As Long)
        ' ReDim Preserve arr(arr.Length) grows an array of n elements to n+1, and the new last
        ' slot takes the id. A root 5 with sub-searches 7 and 9 gives {5, 7, 9}, in field
        ' enumeration order.
        ReDim Preserve arr(arr.Length)
        arr(arr.Length - 1) = sObj.id
        For Each fld As Search.Field In sObj.fields.Values
            If fld.isSubSearch Then
                AddIdToArr(fld.subSearchObj, arr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Two plain fields give
    ''' &lt;fields&gt;&lt;field…&gt;…&lt;/field&gt;&lt;field…&gt;…&lt;/field&gt;&lt;/fields&gt;;
    ''' with none, the result is &lt;fields&gt;&lt;/fields&gt;.
    ''' </summary>
    Private Shared Function GetXMLCondFromSObj(ByVal inSObj As Types.Search.Object) As String
        Dim result As String = ""
        For Each fld As Search.Field In inSObj.fields.Values
            If Not fld.isSubSearch Then
                result &= CreateXMLNode(fld)
            End If
        Next
        result = "<fields>" & result & "</fields>"
        Return result
    End Function

    Private Shared Function CreateXMLNode(ByVal inFld As Search.Field) As String
        ' Writes the same op and pos attributes and inner markup that AddXMLFields reads back.
        Return "<field op='" & inFld.op & "' pos='" & inFld.pos.ToString & "'>" & inFld.xmlCond & "</field>"
    End Function

    Private Shared Function GetNewSearchId(ByRef db As Connector) As Long
        Return GetIdFromSeq(db)
    End Function

    ''' <summary>
    ''' The InSeq row 'SearchId' holds the last id issued. The first call seeds it from the
    ''' highest SearchIndex id: with max id 41, it stores and returns 42, and the next call
    ''' returns 43. On an exception the error is reported, shown and passed on to the caller.
    ''' </summary>
    Private Shared Function GetIdFromSeq(ByVal db As Connector) As Long
        Try
            EnsureSeqTabExists(db)

            Dim rs1 As RecordSet = db.GetRecordSet("select * from InSeq where nme = 'SearchId'")
            Dim newId As Long = 0
            If rs1.ReadNext Then
                newId = rs1.ValNum("seqno") + 1
                db.Execute("update InSeq set seqno = " & newId.ToString & " where nme = 'SearchId'")
            Else
                Dim rs2 As RecordSet = db.GetRecordSet("select max(id) maxId from SearchIndex")
                rs2.ReadNext()
                newId = rs2.ValNum("maxId") + 1
                rs2.Close()
                db.Execute("insert into InSeq (nme, seqno) values('SearchId', " & newId.ToString & ")")
            End If
            rs1.Close()
            Return newId
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' InSeq is keyed by nme, so each sequence name has exactly one row.
    ''' </summary>
    Private Shared Sub EnsureSeqTabExists(ByRef db As Connector)
        If Not db.TableExists("inseq") Then
            db.Execute("create table InSeq (nme text, seqno number, primary key(nme))")
        End If
    End Sub

End Class
