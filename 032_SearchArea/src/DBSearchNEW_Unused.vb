' Writes a search object and its nested sub-searches into a local database and reads stored
' conditions back. PrepareSearchObject stamps the object, giving it a new id from the InSeq
' counter when needed, and SetSearchIndex then writes one SearchIndex row holding the object's
' plain fields as an XML condition. Each sub-search field is written the same way, recursively,
' and tied to its parent by a SearchRel row with its position and operator. AddXMLFields turns
' such a condition back into fields keyed by position. The shared fieldErrPos counter hands out
' spare keys when two fields claim the same position.
Imports Common.Constants
Imports Common.Types
Imports Common.Types.Search
Imports Common.Data.Database

Imports System.Xml

Public Class DBSearchNEW_Unused
    Private Shared excludeIds() As Integer
    ''' <summary>
    ''' Shared across all calls for the life of the process: each position clash in AddFieldToList
    ''' takes the next value, so relocated fields get keys 1000001, 1000002 and so on, and these are
    ''' never reused.
    ''' </summary>
    Private Shared fieldErrPos As Integer = 1000000

    ''' <summary>
    ''' Expects a root element whose children each carry op and pos attributes, the shape
    ''' GetXMLCondFromSObj writes, and each child's inner XML becomes that field's condition. A
    ''' parse error or a missing attribute is reported and ends the loop, so fields already added
    ''' stay in the list.
    ''' </summary>
    Private Shared Sub AddXMLFields(ByRef inFieldList As FieldList, ByVal inXMLCond As String)
        Dim xmlCond As New XmlDocument
        Try
            xmlCond.LoadXml(inXMLCond)
            ' FirstChild is the root element only when the string has no XML declaration or
            ' leading comment in front of it.
            For Each xNde As XmlNode In xmlCond.FirstChild
                Dim fld As New Field
                fld.op = xNde.Attributes.Item("op").Value
                fld.pos = Convert.ToInt32(xNde.Attributes.Item("pos").Value)
                fld.xmlCond = xNde.InnerXml
                AddFieldToList(inFieldList, fld)
            Next
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Positions are the list keys. If two fields both claim pos 3, the second is stored under the
    ''' next fieldErrPos value instead of making Add throw. Its own pos is changed too, so it
    ''' matches its key.
    ''' </summary>
    Private Shared Sub AddFieldToList(ByRef inFieldList As FieldList, ByRef fld As Field)
        If inFieldList.ContainsKey(fld.pos) Then
            fieldErrPos = fieldErrPos + 1
            fld.pos = fieldErrPos
        End If
        inFieldList.Add(fld.pos, fld)
    End Sub

    ''' <summary>
    ''' The parent's row is written first so that its id is final before the children are written
    ''' with it as their parent id. A call with parSearchId 0 writes no SearchRel row, which marks
    ''' the top of the tree.
    ''' </summary>
    Private Shared Sub SearchObjectToDB_Unused(ByVal db As Connector, ByRef inSrchObj As Search.Object, ByVal parSearchId As Long, ByVal pos As Long, ByVal op As String)
        ' get new search id and announce date
        PrepareSearchObject(db, inSrchObj)
        SetSearchIndex(db, inSrchObj)
        For Each fld As Field In inSrchObj.fields.Values
            If fld.isSubSearch Then
                SearchObjectToDB_Unused(db, fld.subSearchObj, inSrchObj.id, fld.pos, fld.op)
            End If
        Next
        If parSearchId > 0 Then
            SetSearchRel(db, parSearchId, inSrchObj.id, pos, op)
        End If
    End Sub

    ''' <summary>
    ''' Updates the row with the object's id if one exists and adds it otherwise. Saved-search
    ''' objects are stored with location Down and all other objects with Up.
    ''' </summary>
    Private Shared Sub SetSearchIndex(ByVal db As Connector, ByVal inSObj As Search.Object)
        ' check if Search Id is already in searchindex
        Dim rstRSet As RecordSet = db.GetRecordSet("Select * from SearchIndex where id = " & inSObj.id.ToString)
        Dim type As Search.Location

        If inSObj.type = DownAreaType.SavedSearchType Then
            type = Search.Location.Down
        Else
            type = Search.Location.Up
        End If

        If rstRSet.HasRows Then
            rstRSet.ReadNext()
        Else
            rstRSet.AddNew()
        End If

        ' A blank name is skipped, so an existing row keeps its stored name rather than being
        ' cleared.
        If inSObj.name IsNot Nothing AndAlso inSObj.name.Trim().Length <> 0 Then
            rstRSet.ValStr("Name") = inSObj.name 'must be non-modified for save search list
        End If

        rstRSet.ValNum("id") = inSObj.id
        rstRSet.ValDate("crTme") = inSObj.crTme
        rstRSet.ValDate("lModTme") = inSObj.lModTme
        rstRSet.ValNum("type") = CInt(type)
        rstRSet.ValStr("ownerName") = inSObj.ownerName
        rstRSet.ValNum("ownerId") = inSObj.ownerId
        rstRSet.ValStr("lModUserName") = inSObj.lModUsrName
        rstRSet.ValStr("lModUserId") = inSObj.lModUsrId.ToString
        ' With the process service active, only actionId is written; otherwise the append and save
        ' result columns are written and actionId is left alone.
        If VelneZa.User.Login.IsProcessServiceActive Then
            rstRSet.ValStr("actionId") = inSObj.actionId.ToString
        Else
            rstRSet.ValStr("appResId") = inSObj.appendResultId.ToString
            rstRSet.ValStr("sveResId") = inSObj.saveResultId.ToString
            rstRSet.ValStr("sveResName") = inSObj.saveResultName
        End If
        rstRSet.ValNum("isVisible") = Convert.ToInt32(inSObj.isVisible)
        rstRSet.ValNum("wholeFam") = Convert.ToInt32(inSObj.includeWholeFam)
        ' Sub-search fields are left out of cond, because they are stored as their own rows and
        ' linked through SearchRel.
        rstRSet.ValStr("cond") = GetXMLCondFromSObj(inSObj)
        rstRSet.Update()
        rstRSet.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when each table already existed or its create statement reported success.
    ''' The results of the primary-key statements do not affect the return value.
    ''' </summary>
    Private Shared Function PrepareTables(ByRef inDb As Connector) As Boolean
        Dim res As Boolean = False
        Dim bSrchTabExists As Boolean = False
        Dim bRelTabExists As Boolean = False

        If inDb.TableExists("SearchIndex") Then
            bSrchTabExists = True
            ' These run on every call while the table exists, and their results are not checked.
            inDb.Execute("alter table SearchIndex add column wholeFam bit")
            inDb.Execute("alter table SearchIndex add column actionId number")
        Else
            bSrchTabExists = inDb.Execute("create table SearchIndex (id number, Name text, crTme date, lModTme date, type number, OwnerName text, OwnerId number, lModUserName text, lModUserId number, appResId number, sveResId number, sveResName text, dateBehind bit, isVisible bit, cond memo, wholeFam bit, actionId number)")
            inDb.Execute("alter table SearchIndex add constraint pk_DownAreaSelection primary key (id)")
        End If

        If inDb.TableExists("SearchRel") Then
            bRelTabExists = True
        Else
            bRelTabExists = inDb.Execute("create table SearchRel (parId number, id number, pos number, op text)")
            inDb.Execute("alter table SearchRel add constraint pk_DownAreaSelection primary key (parId, id)")
        End If

        If bSrchTabExists And bRelTabExists Then
            res = True
        End If
        Return res
    End Function

    Private Shared Sub SetSearchRel(ByVal db As Connector, ByVal parId As Long, ByVal id As Long, ByVal pos As Long, ByVal op As String)
        ' A null operator becomes an empty string, and single quotes are doubled so the value
        ' stays inside the SQL literal. The ids and pos are numbers, so they are joined in
        ' directly.
        Dim safeOp As String = If(op, "").Replace("'", "''")
        db.Execute("insert into SearchRel (parId, id, pos, op) values(" & parId.ToString & ", " & id.ToString & ", " & pos.ToString & ",'" & safeOp & "')")
    End Sub

    ''' <summary>
    ''' A fresh id, creation time and owner are given when the object is new or its id falls outside
    ''' 1..999999, for example id 0 or 1000000. The last-modified time and user are stamped on every
    ''' call.
    ''' </summary>
    Private Shared Sub PrepareSearchObject(ByRef db As Connector, ByVal inSrchObj As Search.Object)
        ' if test loaded on SvrTestSel Form is a new one then get a new search Id from database
        If inSrchObj.isNew Or inSrchObj.id < 1 Or inSrchObj.id > 999999 Then
            inSrchObj.id = GetNewSearchId(db)
            inSrchObj.crTme = DateTime.Now
            inSrchObj.ownerId = VelneZa.User.Login.ActiveUser.Id
            inSrchObj.ownerName = VelneZa.User.Login.ActiveUser.Name
        End If
        inSrchObj.lModTme = DateTime.Now
        inSrchObj.lModUsrName = VelneZa.User.Login.ActiveUser.Name
        inSrchObj.lModUsrId = VelneZa.User.Login.ActiveUser.Id
    End Sub

    ''' <summary>
    ''' Collects the object's id and every nested sub-search id depth-first, each parent before its
    ''' children, starting from an empty array (bound -1 means zero length).
    ''' </summary>
    Private Shared Function GetExcludeIds(ByVal sObj As Search.Object) As Long()
        Dim lst(-1) As Long
        AddIdToArr(sObj, lst)
        Return lst
    End Function

    Private Shared Sub AddIdToArr(ByVal sObj As Search.Object, ByRef arr() As Long)
        Array.Resize(arr, arr.Length + 1)
        arr(arr.Length - 1) = sObj.id
        For Each fld As Search.Field In sObj.fields.Values
            If fld.isSubSearch Then
                AddIdToArr(fld.subSearchObj, arr)
            End If
        Next
    End Sub

    Private Shared Function GetXMLCondFromSObj(ByVal inSObj As Search.Object) As String
        Dim res As String = ""
        For Each fld As Field In inSObj.fields.Values
            If Not fld.isSubSearch Then
                res = res + CreateXMLNode(fld)
            End If
        Next
        ' An object with no plain fields gives "<fields></fields>".
        res = "<fields>" + res + "</fields>"
        Return res
    End Function

    Private Shared Function CreateXMLNode(ByVal inFld As Field) As String
        Const ws As String = " "
        ' xmlCond is put in as raw markup, so it must itself be well-formed for AddXMLFields to
        ' read it back.
        Return "<field" + ws + "op='" + inFld.op + "'" + ws + "pos='" + inFld.pos.ToString + "'>" + inFld.xmlCond + "</field>"
    End Function

    Private Shared Function GetNewSearchId(ByRef db As Connector) As Integer
        Return GetIdFromSeq(db)
    End Function

    ''' <summary>
    ''' With an InSeq row of seqno 41, this stores and returns 42. With no row, it seeds the counter
    ''' from SearchIndex, so a max id of 17 gives 18; that path needs SearchIndex to exist. Errors
    ''' are reported, shown in a message box and rethrown.
    ''' </summary>
    Private Shared Function GetIdFromSeq(ByVal db As Connector) As Integer
        Try
            EnsureSeqTabExists(db)
            Dim sRSet As RecordSet = db.GetRecordSet("select * from InSeq where nme = 'SearchId'")
            Dim seqNo As Integer = 0
            If sRSet.ReadNext() Then
                seqNo = sRSet.ValInt("seqno") + 1
                db.Execute("update InSeq set seqno = " & seqNo.ToString & " where nme = 'SearchId'")
            Else
                Dim sRSet2 As RecordSet = db.GetRecordSet("select max(id) maxId from SearchIndex")
                seqNo = sRSet2.ValInt("maxId") + 1
                sRSet2.Close()
                db.Execute("insert into InSeq (nme, seqno) values('SearchId', " & seqNo.ToString & ")")
            End If
            sRSet.Close()
            Return seqNo
        Catch exc As Exception
            Common.Diagnostics.ErrorReporting.ReportError(exc)
            MsgBox(exc.Message)
            Throw
        End Try
        ' Not reached: on failure the error is reported and passed on to the caller.
        Return 0
    End Function

    Private Shared Sub EnsureSeqTabExists(ByRef db As Connector)
        If db.TableExists("inseq") = False Then
            db.Execute("create table InSeq (nme text, seqno number, primary key(nme))")
        End If
    End Sub
End Class
