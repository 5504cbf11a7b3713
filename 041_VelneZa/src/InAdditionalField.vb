' Reads and edits additional fields on documents through the server. Each request built here is a
' one-row "info" XML table with a numeric action code, sent as an InAddFldNew process through
' SimpleInterface. Field definitions come back in a FieldList table and are parsed into
' AdditionalFieldList, a dictionary keyed by field id. Values come from a FieldValues table and
' become AdditionalFieldData entries in an AdditionalFieldDataList. GetFieldData parses one reply
' twice, once for each table, and the shared DefaultList stays Nothing until LoadFields fetches
' the definitions.
Imports Common

Public Class InAdditionalField

    ''' <summary>
    ''' Nothing until LoadFields runs; each call replaces it with a freshly fetched list instead of
    ''' merging.
    ''' </summary>
    Shared Property DefaultList As AdditionalFieldList

    Shared Sub LoadFields()
        DefaultList = GetFieldList()
    End Sub

#Region "Field Handling"
    ''' <summary>
    ''' Returns the NEWID of the last row in the reply's Info table, or 0 when the reply is invalid
    ''' or has no such table or rows.
    ''' </summary>
    Public Function AddNewField(ByVal usrId As Long, ByVal fldNme As String) As Int64
        Dim sndXml As String = CreateAddNewFieldXML(usrId, fldNme)
        Dim retXml As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, sndXml)
        Dim fid As Int64
        Dim retX As New Data.XML.Manager(retXml)
        If retX.IsValid = True Then
            If retX.SetTable("Info") = True Then
                While retX.Next
                    fid = retX.ValNum("NEWID")
                End While
            End If
        End If
        Return fid
    End Function

    ''' <summary>
    ''' The reply is discarded, so a failed rename is not reported to the caller.
    ''' </summary>
    Public Sub RenameField(ByVal usrid As Long, ByVal fieldId As Long, ByVal newNme As String)
        Dim sndXml As String = CreateRenameFieldXML(usrid, fieldId, newNme)
        SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, sndXml)
    End Sub
    ''' <summary>
    ''' As with RenameField, the server reply is ignored.
    ''' </summary>
    Public Sub RemoveField(ByVal usrId As Long, ByVal fieldId As Long)
        Dim sndXml As String = CreateRemoveFieldXML(usrId, fieldId)
        SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, sndXml)
    End Sub
#End Region

#Region "Static Field Data (Name,...)"
    ''' <summary>
    ''' One round trip; an invalid or empty reply gives an empty list rather than an error.
    ''' </summary>
    Shared Function GetFieldList() As AdditionalFieldList
        Dim sndXml As String = CreateGetFieldXML()
        Return CreateFieldList(SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, sndXml))
    End Function
#End Region

#Region "Dynamic Field Data (Value,User,LastModifiedDate,...)"
    ''' <summary>
    ''' Instance overload for callers that only need the values; the field definitions parsed from
    ''' the reply go into a local list and are dropped.
    ''' </summary>
    Function GetFieldData(ByVal idLst As Int64(), ByVal isMemId As Boolean) As AdditionalFieldDataList
        Dim dummyFldLst As New AdditionalFieldList()
        Return GetFieldData(idLst, isMemId, dummyFldLst)
    End Function
    ''' <summary>
    ''' The same reply string is parsed twice: its FieldList table replaces outFldLst, and its
    ''' FieldValues table becomes the returned list.
    ''' </summary>
    Shared Function GetFieldData(ByVal idLst As Int64(), ByVal isMemId As Boolean, ByRef outFldLst As AdditionalFieldList) As AdditionalFieldDataList
        Dim sndXml As String = CreateGetFieldDataXML(idLst, isMemId)
        Dim ret As String = SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, sndXml)
        outFldLst = CreateFieldList(ret)
        Return CreateFiledDataList(ret)
    End Function
#End Region

#Region "XML Static Field Info"
    Shared Function CreateFieldList(ByVal inXML As String) As AdditionalFieldList
        Return CreateFieldList(New Data.XML.Manager(inXML))
    End Function
    ''' <summary>
    ''' Duplicate ids are skipped, so the first row for an id wins; AdditionalField stores Id as
    ''' Integer, so an id outside that range fails in its constructor.
    ''' </summary>
    Shared Function CreateFieldList(ByVal x As Data.XML.Manager) As AdditionalFieldList
        Dim lst As New AdditionalFieldList
        If x.IsValid() = True Then
            If x.SetTable("FieldList") = True Then
                While x.Next = True
                    Dim add As New AdditionalField(x.ValNum("id"), x.ValStr("name"))
                    If lst.ContainsKey(add.Id) = False Then
                        lst.Add(add.Id, add)
                    End If
                End While
            End If
        End If
        Return lst
    End Function
#End Region

#Region "XML Field Data"
    Shared Function CreateFiledDataList(ByVal inXML As String) As AdditionalFieldDataList
        Return CreateFiledDataList(New Data.XML.Manager(inXML))
    End Function
    ''' <summary>
    ''' Every FieldValues row is appended in reply order with no duplicate check, so one field can
    ''' appear several times.
    ''' </summary>
    Shared Function CreateFiledDataList(ByVal x As Data.XML.Manager) As AdditionalFieldDataList
        Dim lst As New AdditionalFieldDataList
        If x.IsValid() = True Then
            If x.SetTable("FieldValues") = True Then
                While x.Next() = True
                    AddFieldDataToList(lst, x)
                End While
            End If
        End If
        Return lst
    End Function
    ''' <summary>
    ''' The row's lModUserId and lModUserName become the last-modified user, so no separate user
    ''' lookup is needed.
    ''' </summary>
    Shared Sub AddFieldDataToList(ByVal lst As AdditionalFieldDataList, ByVal x As Data.XML.Manager)
        Dim usr As New User.Model(x.ValNum("lModUserId"), x.ValStr("lModUserName"))
        Dim fld As New AdditionalFieldData(x.ValNum("id"), x.ValStr("value"), x.ValNum("docid"), x.ValNum("memid"), usr, x.ValDate("lModTime"))
        lst.Add(fld)
    End Sub
#End Region

#Region "Update fieldvalue"
    ''' <summary>
    ''' Success comes from the Boolean that ExecuteProcess returns; only on failure is the server
    ''' reply copied into retMsg, which is left unchanged on success.
    ''' </summary>
    Function SetFieldValue(ByVal docId As Long, ByVal fieldId As Long, ByVal fieldVal As String, ByRef retMsg As String) As Boolean
        Dim ret As String = ""
        If SimpleInterface.ExecuteProcess(ServerObject.Type.InAddFldNew, CreateSetFieldXML(docId, fieldId, fieldVal), ret, 0, False, False) = True Then
            Return True
        Else
            retMsg = ret
            Return False
        End If
    End Function
    ''' <summary>
    ''' The condition string is embedded unchanged as the cond value, and the raw reply is returned
    ''' for the caller to parse.
    ''' </summary>
    Shared Function ExecuteAddFldSearch(ByVal xmlCond As String, ByVal intern As Boolean) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, GetAddFldSrchXml(xmlCond))
    End Function
    ''' <summary>
    ''' The CSV text and separator travel with the user id in one request, and the server's reply
    ''' string is returned as it stands.
    ''' </summary>
    Function AppendAddFldToCSV(ByVal csvStr As String, ByVal sep As String, ByVal usrId As Long) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, GetAppendAddFldToCSVXML(csvStr, sep, usrId))
    End Function
    Shared Sub DeleteDistinctVal(ByVal fldId As Long, ByVal fldVal As String)
        ' A literal empty string is given as the reply argument, so nothing from the server is
        ' kept and the result is not checked.
        SimpleInterface.ExecuteProcess(ServerObject.Type.InAddFldNew, GetDeleteDistinctValXML(fldId, fldVal), "", 0, False, False)
    End Sub
    ''' <summary>
    ''' Groups the distinct values by field id in reply order and keeps repeats; rows (7,"a"),
    ''' (7,"b"), (9,"c") give {7: ["a","b"], 9: ["c"]}. An invalid reply or a missing table gives an
    ''' empty dictionary.
    ''' </summary>
    Shared Function GetFldDistinctVal() As Dictionary(Of Long, List(Of String))
        Dim x As New Data.XML.Manager(SimpleInterface.GetServerResponse(ServerObject.Type.InAddFldNew, GetFldDistinctValXml))
        Dim ret As New Dictionary(Of Long, List(Of String))
        If x.IsValid = True AndAlso x.SetTable("FieldDistinctVal") Then
            Do While x.Next = True
                If ret.ContainsKey(x.ValNum("fldId")) = False Then
                    ret.Add(x.ValNum("fldId"), New List(Of String))
                End If
                ret(x.ValNum("fldId")).Add(x.ValStr("val"))
            Loop
        End If
        Return ret
    End Function
#End Region

#Region "Create Server XTML"
    ''' <summary>
    ''' Each builder below writes a single row into an "info" table, with the action value choosing
    ''' the server operation and the other columns carrying its arguments.
    ''' </summary>
    Private Function CreateAddNewFieldXML(ByVal usrId As Long, ByVal fldNme As String) As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValStr("fieldName") = fldNme
        xdoc.ValNum("usrid") = usrId
        xdoc.ValNum("action") = 2
        Return xdoc.Source
    End Function
    Private Function CreateRenameFieldXML(ByVal usrId As Long, ByVal fieldId As Long, ByVal fldNme As String) As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValStr("fieldName") = fldNme
        xdoc.ValNum("usrid") = usrId
        xdoc.ValNum("fieldId") = fieldId
        xdoc.ValNum("action") = 5
        Return xdoc.Source
    End Function
    Private Function CreateRemoveFieldXML(ByVal usrId As Long, ByVal fieldId As Long) As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValNum("usrid") = usrId
        xdoc.ValNum("fieldId") = fieldId
        xdoc.ValNum("action") = 4
        Return xdoc.Source
    End Function
    Private Shared Function GetDeleteDistinctValXML(ByVal fldId As Long, ByVal fldVal As String) As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValNum("fieldId") = fldId
        xdoc.ValStr("fieldVal") = fldVal
        xdoc.ValNum("action") = 20
        Return xdoc.Source
    End Function
    Private Function GetAppendAddFldToCSVXML(ByVal csvStr As String, ByVal sep As String, ByVal usrId As Long) As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValNum("usrid") = usrId
        xdoc.ValNum("action") = 19
        xdoc.ValStr("csv") = csvStr
        xdoc.ValStr("sep") = sep
        Return xdoc.Source
    End Function
    Private Shared Function GetFldDistinctValXml() As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValNum("action") = 18
        Return xdoc.Source
    End Function
    Private Shared Function GetAddFldSrchXml(ByVal xmlCond As String) As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValStr("cond") = xmlCond
        xdoc.ValNum("action") = 100
        Return xdoc.Source
    End Function
    ''' <summary>
    ''' Unlike the other builders, every value is written with ValStr, so the action and the ids go
    ''' in as their string forms.
    ''' </summary>
    Shared Function CreateSetFieldXML(ByVal docid As Long, ByVal fieldId As Long, ByVal fieldVal As String) As String

        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValStr("action") = "3"
        xdoc.ValStr("docId") = docid
        xdoc.ValStr("fieldId") = fieldId
        xdoc.ValStr("fieldVal") = fieldVal

        Return xdoc.Source
    End Function
    Private Shared Function CreateGetFieldXML() As String
        Dim xdoc As New Data.XML.Manager
        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValNum("action") = 17
        Return xdoc.Source
    End Function
    ''' <summary>
    ''' Adds a second table after "info": memlst with memid columns or doclst with docid columns,
    ''' one row per id; an empty idLst leaves that table with no rows.
    ''' </summary>
    Shared Function CreateGetFieldDataXML(ByVal idLst As Long(), ByVal isMemId As Boolean) As String
        Dim xdoc As New Data.XML.Manager
        Dim tblnme As String = ""
        Dim fldnme As String = ""
        If isMemId = True Then
            tblnme = "memlst"
            fldnme = "memid"
        Else
            tblnme = "doclst"
            fldnme = "docid"
        End If

        xdoc.AddTable("info")
        xdoc.AddNew()
        xdoc.ValNum("action") = 1

        xdoc.AddTable(tblnme)
        For Each it As Long In idLst
            xdoc.AddNew()
            xdoc.ValNum(fldnme) = it
        Next
        Return xdoc.Source
    End Function
#End Region

End Class

Public Class AdditionalFieldList
    Inherits Dictionary(Of Int64, AdditionalField)

#Region "Functions"
    ''' <summary>
    ''' Names come out in the dictionary's enumeration order, not sorted.
    ''' </summary>
    Public Function ToStringArray() As String()
        Dim retLst As New List(Of String)
        For Each f As AdditionalField In Me.Values
            retLst.Add(f.Name)
        Next
        Return retLst.ToArray
    End Function
#End Region
End Class
Public Class AdditionalFieldDataList
    Inherits List(Of AdditionalFieldData)

#Region "Functions"
    ''' <summary>
    ''' Removes only the first entry with a matching FldId; Exit For leaves the loop straight after
    ''' Remove, before the enumerator can throw on the changed list.
    ''' </summary>
    Public Sub RemoveByFldId(ByVal fldId As Long)
        For Each s As AdditionalFieldData In Me
            If s.FldId = fldId Then
                Me.Remove(s)
                Exit For
            End If
        Next
    End Sub
#End Region
End Class

''' <summary>
''' Id is an Integer although the constructor takes Int64, so the value is narrowed on assignment.
''' </summary>
Public Class AdditionalField
    Public Sub New(ByVal inId As Int64, ByVal inName As String)
        Id = inId
        Name = inName
    End Sub
    Public Id As Integer = 0
    Public Name As String = ""
End Class
''' <summary>
''' Holds one field value for a document or member, along with who last changed it and when.
''' </summary>
Public Class AdditionalFieldData
    Public Sub New(ByVal inFldId As Long, ByVal inValue As String, ByVal inDocId As Long, ByVal inMemId As Long, ByVal inLModUser As User.Model, ByVal inLModTime As Date)
        FldId = inFldId
        Value = inValue
        DocId = inDocId
        MemId = inMemId
        LModUser = inLModUser
        LModTime = inLModTime
    End Sub
    ''' <summary>
    ''' Builds the last-modified user from the id alone, with an empty name.
    ''' </summary>
    Public Sub New(ByVal inFldId As Long, ByVal inValue As String, ByVal inDocId As Long, ByVal inMemId As Long, ByVal inLModUserId As Long, ByVal inLModTime As Date)
        FldId = inFldId
        Value = inValue
        DocId = inDocId
        MemId = inMemId
        LModUser = New User.Model(inLModUserId, "")
        LModTime = inLModTime
    End Sub
    Public FldId As Integer = 0
    Public DocId As Integer = 0
    Public MemId As Integer = 0
    ''' <summary>
    ''' Both constructors overwrite this placeholder user (id -99, "&lt;NotSet&gt;"), so it only
    ''' remains if fields are later reset.
    ''' </summary>
    Public LModUser As New User.Model(-99, "<NotSet>")
    Public LModTime As Date = New Date(0)
    Public Value As String = ""
End Class
