' Routes search objects between the local old-format database, the local new-format database, the
' server store and files, choosing the target from each object's type and version. Lists from
' several stores are merged by id. Files and drag-and-drop use XML text saved with an .isf
' extension. Ids sent to old-format calls, and the SearchIndex and SearchRel ids in file XML, are
' negated.
Imports System.IO

Public Class SearchIO
  ''' <summary>
  ''' The values are bit flags (1, 2, 8), so several stores can be requested together; all three
  ''' combined give 11.
  ''' </summary>
  Public Enum SearchLocation
    localOld = 1
    localNew = 2
    serverNew = 8
  End Enum

  Public Shared Function GetSearchList() As Hashtable
    Return GetSearchList(SearchLocation.localNew Or SearchLocation.localOld Or SearchLocation.serverNew)
  End Function

  Public Shared Function GetSearchList(ByVal sType As SearchLocation) As Hashtable
    Dim outList As New Hashtable
    ' The stores are read in this fixed order and AddToList keeps the first object for each id. If
    ' id 7 exists both in the new local database and on the server, the local object wins.
    If (sType And SearchLocation.localOld) = SearchLocation.localOld Then AddToList(DBSearchOLD.GetSearchList, outList)
    If (sType And SearchLocation.localNew) = SearchLocation.localNew Then AddToList(DBSearchNEW.GetSearchList, outList)
    If (sType And SearchLocation.serverNew) = SearchLocation.serverNew Then AddToList(GLOBSearchNEW.GetSearchList, outList)

    Return outList
  End Function

  Public Shared Sub SetSearchObjectValid(ByRef inSObj As IxsaLix.Types.Search.Object)
    ' Version 10 and 20 objects are always converted afresh using the negated id. Version 30
    ' objects are reloaded from their store only when they arrived with no fields. Every other
    ' combination, including file objects, is left untouched. ByRef replaces the caller's
    ' reference.
    If inSObj.version = IxsaLix.Types.Search.Format.Version20 Or inSObj.version = IxsaLix.Types.Search.Format.Version10 Then
      inSObj = SearchConverter.ConvertSearch(-inSObj.id)
    ElseIf inSObj.version = IxsaLix.Types.Search.Format.Version30 And inSObj.type = IxsaLix.Types.Search.Location.globNEW Then
      If inSObj.fields.Count = 0 Then
        inSObj = SearchArea.GLOBSearchNEW.GetSearch(inSObj.id)
      End If
    ElseIf inSObj.version = IxsaLix.Types.Search.Format.Version30 And (inSObj.type = IxsaLix.Types.Search.Location.localOLD Or inSObj.type = IxsaLix.Types.Search.Location.localNEW) Then
      If inSObj.fields.Count = 0 Then
        inSObj = SearchArea.DBSearchNEW.GetSearch(inSObj.id)
      End If
    End If
  End Sub

  Public Shared Function GetSearch(ByVal id As Long, ByVal sType As SearchLocation, ByRef outSObj As IxsaLix.Types.Search.Object) As Boolean
    ' Each call rebuilds the whole list for sType before the lookup. When the id is absent,
    ' outSObj is left as it was passed in.
    Dim slist As Hashtable = GetSearchList(sType)

    Dim hasFound As Boolean = False
    If slist.ContainsKey(id) Then
      outSObj = slist(id)
      hasFound = True
    End If

    Return hasFound
  End Function

  Private Shared Sub AddToList(ByVal inListFrom As Hashtable, ByVal inListTo As Hashtable)
    For Each s As IxsaLix.Types.Search.Object In inListFrom.Values
      If Not inListTo.ContainsKey(s.id) Then inListTo.Add(s.id, s)
    Next
  End Sub

  Public Shared Sub Save(ByRef inSObj As IxsaLix.Types.Search.Object)
    If inSObj.type = IxsaLix.Types.Search.Location.globNEW Then
      ' A server save may replace ids on inSObj. File objects are written to their own filePath,
      ' and every other type goes to the new local database.
      GLOBSearchNEW.Save(inSObj)
    Else
      If inSObj.type = IxsaLix.Types.Search.Location.file Then
        SearchObjectToFile(inSObj.filePath, inSObj)
      Else
        DBSearchNEW.Save(inSObj)
      End If
    End If
  End Sub

  Public Shared Function Rename(ByVal inSObj As IxsaLix.Types.Search.Object, ByVal newName As String) As Boolean
    ' A blank or whitespace-only name exits with the default False and renames nothing.
    If newName.Trim.Length = 0 Then Exit Function

    If inSObj.type = IxsaLix.Types.Search.Location.globNEW Then
      Return GLOBSearchNEW.RenameSearch(inSObj.id, newName)
    Else
      ' Only version 30 local objects go to the new database. Older ones pass the negated id to
      ' the old database.
      If inSObj.version = IxsaLix.Types.Search.Format.Version30 Then
        Return DBSearchNEW.RenameSearch(inSObj.id, newName)
      Else
        Return DBSearchOLD.RenameSearch(-inSObj.id, newName)
      End If
    End If
  End Function

  Public Shared Function Remove(ByVal inSObj As IxsaLix.Types.Search.Object) As Boolean
    ' Only the server version 30 branch assigns result, so the other three branches return True.
    Dim result As Boolean = True

    If inSObj.type = IxsaLix.Types.Search.Location.globNEW Then
      If inSObj.version = IxsaLix.Types.Search.Format.Version30 Then
        result = GLOBSearchNEW.RemoveSearch(inSObj)
      Else
        GLOBSearchOLD.RemoveSearch(-inSObj.id)
      End If
    Else
      If inSObj.version = IxsaLix.Types.Search.Format.Version30 Then
        DBSearchNEW.RemoveSearch(inSObj.id)
      Else
        DBSearchOLD.RemoveSearch(-inSObj.id)
      End If
    End If

    Return result
  End Function

  Public Shared Sub PrepareDragDrop(ByVal sObj As IxsaLix.Types.Search.Object, ByVal data As Object)
    Dim dirInfo As New INavOptions.TempDirectory

    ' Only the file-name part of the generated name is kept. It becomes the object's name, and
    ' therefore the name of the dropped file.
    Dim fName As String = Common.FileSystem.SipFileSystemItem.GetFreeFileName(dirInfo.Directory, "isf")
    Dim fInfo As New FileInfo(fName)
    If sObj Is Nothing Then Exit Sub

    If data Is Nothing Then data = New DataObject

    sObj.name = fInfo.Name
    AddDataToDataObject(data, sObj)
  End Sub

  Public Shared Sub AddDataToDataObject(ByVal d As DataObject, ByVal sObj As IxsaLix.Types.Search.Object)
    If sObj Is Nothing Then Exit Sub

    Dim dirInfo As New INavOptions.TempDirectory
    Dim fName As String = ""
    ' The file is placed in the temporary directory under the object's name, and
    ' GetValidSearchFileName forces its extension to .isf.
    fName = dirInfo.Directory & "\" & sObj.name

    fName = GetValidSearchFileName(fName)

    SearchObjectToFile(fName, sObj)
    If d Is Nothing Then
      d = New DataObject
    End If
    ' FileDrop carries a one-element array, so a drop target receives exactly this path.
    d.SetData(DataFormats.FileDrop, New String() {fName})

  End Sub

  Public Shared Function GetValidSearchFileName(ByVal inName As String) As String
    ' A dot counts as an extension only if it comes after the last slash. C:\a.b\c becomes
    ' C:\a.b\c.isf and C:\x\c.txt becomes C:\x\c.isf, while c.ISF is kept because the comparison
    ' is lower-cased.
    If inName.LastIndexOf(".") > inName.LastIndexOfAny(New Char() {"\"c, "/"c}) Then
      If Not inName.Substring(inName.LastIndexOf(".")).ToLower.Equals(".isf") Then
        inName = inName.Substring(0, inName.LastIndexOf(".")) & ".isf"
      End If
    Else
      inName += ".isf"
    End If

    Return inName
  End Function

  Public Shared Function SearchObjectFromFile(ByVal path As String) As IxsaLix.Types.Search.Object
    Dim result As IxsaLix.Types.Search.Object = Nothing
    Try
      Dim fInfo As New FileInfo(path)
      ' A missing file returns Nothing. Any read or parse exception is reported and also returns
      ' Nothing.
      If fInfo.Exists Then
        result = XmlToSearchObject(File.ReadAllText(path))
        result.type = IxsaLix.Types.Search.Location.file
        result.filePath = path
        ' name holds the file name with its extension. The file type is set on this node and,
        ' through SetSObjType, on every subsearch.
        result.name = fInfo.Name
        SetSObjType(result, IxsaLix.Types.Search.Location.file)
      End If
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      result = Nothing
    End Try

    Return result
  End Function


  Public Shared Function SearchObjectToFile(ByVal path As String, ByVal sObj As IxsaLix.Types.Search.Object) As Boolean
    Try
      ' WriteAllText overwrites an existing file. Errors are reported and returned as False.
      File.WriteAllText(path, SearchObjectToXml(sObj))
      Return True
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      Return False
    End Try
  End Function

  Public Shared Sub SetSObjType(ByRef sObj As IxsaLix.Types.Search.Object, ByVal t As IxsaLix.Types.Search.Location)
    ' Pms is set to 4 on every node together with the type, recursing through each subsearch
    ' field.
    sObj.type = t
    sObj.Pms = 4
    For Each f As IxsaLix.Types.Search.Field In sObj.fields.Values
      If f.isSubSearch Then SetSObjType(f.subSearchObj, t)
    Next
  End Sub

  Public Shared Sub SetSObjRandomId(ByRef sObj As IxsaLix.Types.Search.Object)
    ' Each node, nested ones included, gets its own new key.
    sObj.id = Common.Tools.UniqueKey.CreateKey
    For Each f As IxsaLix.Types.Search.Field In sObj.fields.Values
      If f.isSubSearch Then SetSObjRandomId(f.subSearchObj)
    Next
  End Sub

  Public Shared Function XmlToSearchObject(ByVal inXmlStr As String) As IxsaLix.Types.Search.Object
    Dim sObj As IxsaLix.Types.Search.Object = SearchObject.XmlToSearchObject(inXmlStr)
    SetSObjType(sObj, IxsaLix.Types.Search.Location.file)
    Return sObj
  End Function

  Public Shared Function SearchObjectToXml(ByVal inSObj As IxsaLix.Types.Search.Object) As String
    Dim str As String = SearchObject.SearchObjectToXml(inSObj)
    Dim xml As New Common.Data.XML.Manager(str)

    ' set the Ids for the SerachRelation to old style
    If xml.IsValid Then
      ' The negation loops run only when the generated text parses as valid XML.
      If xml.SetTable("SearchIndex") Then
        While Not xml.EOF
          xml.ValNum("id") = -xml.ValNum("id")
          xml.MoveNext()
        End While
      End If
      If xml.SetTable("SearchRel") Then
        While Not xml.EOF
          ' A SearchRel row with id 12 and parid 3 is written as -12 and -3, which matches the
          ' negated ids used for old-format calls.
          xml.ValNum("id") = -xml.ValNum("id")
          xml.ValNum("parid") = -xml.ValNum("parid")
          xml.MoveNext()
        End While
      End If
    End If
    Return xml.Source
  End Function


  Public Shared ReadOnly Property SearchConverter() As cSearchConverter.Itf
    Get
      ' Created and initialised with the search database path on first access. It is then cached
      ' in MeGlob.Glob and reused by every later call.
      If MeGlob.Glob.SearchConverter Is Nothing Then
        MeGlob.Glob.SearchConverter = New cSearchConverter.Itf
        MeGlob.Glob.SearchConverter.Init(MeGlob.Glob.SearchDbPath)
      End If

      Return MeGlob.Glob.SearchConverter
    End Get
  End Property

  Private Shared ReadOnly Property SearchObject() As InGlobSearch.Itf
    Get
      ' Each access builds a new InGlobSearch.Itf without calling Init. In this class it is used
      ' only for XML conversion.
      Return New InGlobSearch.Itf
    End Get
  End Property

  Public Shared Function GetSearchInfo(ByVal srchId As Long) As List(Of String)
    Dim xml As New Common.Data.XML.Manager
    ' The request is a one-row info table holding the searchreq action code and the search id.
    xml.AddTable("info")
    xml.AddField("action")
    xml.AddField("srchId")
    xml.AddNew()

    xml.ValNum("action") = CLng(VelneZa.ServerObject.Type.searchreq)
    xml.ValNum("srchId") = srchId

    Dim result As String = ""
    If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.free_important_17, xml.ToString, result) Then
      Dim list As New List(Of String)
      Dim xmlResp As New Common.Data.XML.Manager(result)
      ' Rows of the searchinfo table are read in order, giving one string per info value.
      xmlResp.SetTable("searchinfo")
      While Not xmlResp.EOF
        list.Add(xmlResp.ValStr("info"))
        xmlResp.MoveNext()
      End While

      Return list
    End If

    ' Reached only when ExecuteProcess returns False, so a failed request throws instead of
    ' returning an empty list.
    Throw New Exception("Server-Request Failed.")

  End Function
End Class
