''' <summary>
''' Loads, saves, renames and deletes searches held by the InGlobSearch component, and builds and
''' initialises a fresh component for every call. A save sends the object tree, then reads the
''' returned NewIndexList to swap local ids for assigned ones and marks every nested search as
''' globNEW. A delete is reported as failed when the response flags the search as used by another
''' search, and the parent names are then shown in a dialog.
''' </summary>
Public Class GLOBSearchNEW
  ''' <summary>
  ''' Returns Nothing when the id is absent or the component fails to start, because a Hashtable
  ''' indexer yields Nothing for a missing key.
  ''' </summary>
  Public Shared Function GetSearch(ByVal inSrchId As Long) As IxsaLix.Types.Search.Object
    Dim sList As Hashtable = GetSearchList(inSrchId)

    Return sList(inSrchId)
  End Function

  Public Shared Function GetSearchList() As Hashtable
    ' -999 is the sentinel that GetSearchList(Long) treats as a request for the full list.
    Return GetSearchList(-999)
  End Function

  Public Shared Function GetSearchList(ByVal inSearchId As Long) As Hashtable
    Dim outList As New Hashtable
    Dim sObj As InGlobSearch.Itf = Nothing
    Dim xmlStr As String = ""
    ' If initialisation fails, the empty Hashtable is returned and xmlStr is never read.
    If InitGlobSearchObject(sObj) Then
      If inSearchId = -999 Then
        outList = sObj.OpenSearchList6(xmlStr)
      Else
        outList = sObj.OpenSearchSingle6(inSearchId, xmlStr)
      End If
    End If

    Return outList
  End Function

  Public Shared Function RenameSearch(ByVal searchId As Integer, ByVal newName As String) As Boolean
    Dim searchObj As Object = Nothing
    Dim xmlString As String = ""

    If InitGlobSearchObject(searchObj) Then
      Return searchObj.RenameSearch6(searchId, newName)
    Else
      Return False
    End If
  End Function

  Public Shared Sub Save(ByRef inSObj As IxsaLix.Types.Search.Object)
    Dim searchObj As Object = Nothing
    Dim xmlStr As String = ""

    If InitGlobSearchObject(searchObj) Then
      If searchObj.SaveSearch6(inSObj, xmlStr) Then
        ' Only a successful save updates the caller's object. On failure, inSObj keeps its local
        ' ids and type.
        SetNewIds(inSObj, GetNewIdList(xmlStr))
        SetSrchGlob(inSObj)
      End If
    End If
  End Sub

  Private Shared Function GetNewIdList(ByVal xmlStr As String) As Dictionary(Of Long, Long)
    Dim xml As New Common.Data.XML.Manager(xmlStr)
    Dim outDict As New Dictionary(Of Long, Long)

    If xml.IsValid Then
      If xml.SetTable("NewIndexList") Then
        While Not xml.EOF
          ' A repeated LocalId keeps its first NewId. An invalid document or a missing table gives
          ' an empty map, which leaves all ids unchanged.
          If Not outDict.ContainsKey(xml.ValNum("LocalId")) Then
            outDict.Add(xml.ValNum("LocalId"), xml.ValNum("NewId"))
          End If
          xml.MoveNext()
        End While
      End If
    End If

    Return outDict
  End Function

  Private Shared Sub SetSrchGlob(ByRef sObj As IxsaLix.Types.Search.Object)
    sObj.type = IxsaLix.Types.Search.Location.globNEW

    For Each f As IxsaLix.Types.Search.Field In sObj.fields.Values
      If f.isSubSearch Then SetSrchGlob(f.subSearchObj)
    Next
  End Sub

  Private Shared Sub SetNewIds(ByRef sObj As IxsaLix.Types.Search.Object, ByRef idList As Dictionary(Of Long, Long))
    ' Ids with no entry in the map are kept, so a partial list remaps only the nodes it names.
    If idList.ContainsKey(sObj.id) Then
      sObj.id = idList(sObj.id)
    End If

    For Each f As IxsaLix.Types.Search.Field In sObj.fields.Values
      If f.isSubSearch Then SetNewIds(f.subSearchObj, idList)
    Next
  End Sub

  Public Shared Function RemoveSearch(ByVal inSObj As IxsaLix.Types.Search.Object) As Boolean
    Dim searchObj As Object = Nothing
    Dim xmlStr As String = ""
    Dim hasRemoved As Boolean = False

    If InitGlobSearchObject(searchObj) Then
      hasRemoved = searchObj.DeleteSearch6(inSObj, xmlStr)

      ' The parent check runs even when DeleteSearch6 returned False, and a parent flag forces the
      ' result to False.
      If CheckIfHasParent(xmlStr) Then
        ShowParentMessage(xmlStr)
        hasRemoved = False
      End If

    End If

    Return hasRemoved
  End Function

  Private Shared Sub ShowParentMessage(ByVal xmlStr As String)
    Dim xml As New Common.Data.XML.Manager
    Dim dialog As New Common.Forms.DialogBox
    Dim allNames As String = ""
    Dim chr As Char = Convert.ToChar(34)

    xml.Source = xmlStr
    If xml.IsValid Then
      If xml.SetTable("SearchRel") Then
        While Not xml.EOF
          ' Each ParName is wrapped in chr and ends with a newline, giving one line per SearchRel
          ' row.
          allNames &= chr & xml.ValStr("ParName") & chr & Environment.NewLine
          xml.MoveNext()
        End While

        dialog.ShowOk("This search cannot be deleted, because this search is used in some other search." & _
                      Environment.NewLine & "Below is a list of those search:" & Environment.NewLine & allNames)
      End If
    End If
  End Sub

  Private Shared Function CheckIfHasParent(ByVal xmlStr As String) As Boolean
    Dim hasParent As Boolean = False
    Dim temp As New Common.Data.XML.Manager
    temp.Source = xmlStr
    If temp.IsValid Then
      ' Invalid XML and a missing info table both count as no parent.
      If temp.SetTable("info") Then
        hasParent = temp.ValBool("searchHasParent")
      End If
    Else
      hasParent = False
    End If
    Return hasParent
  End Function

  Private Shared Function InitGlobSearchObject(ByRef outGlobSearchObject As InGlobSearch.Itf) As Boolean
    Dim success As Boolean = False
    ' Any exception, including one thrown by Init, is reported and turned into False, so callers
    ' skip their work.
    Try
      outGlobSearchObject = New InGlobSearch.Itf
      If outGlobSearchObject Is Nothing Then Return False
      outGlobSearchObject.Init(MeGlob.Glob.SearchDbPath, MeGlob.Glob.User.Id)
      success = True
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      success = False
    End Try

    Return success
  End Function

End Class
