' Keeps a local catalogue of server result sets, keyed by number, in step with the server. Init
' rebuilds the dictionary from Server.GetResultSets. AddNew, Save, Append, Rename and Remove first
' call the matching Server method and change the local entry only when that call reports success.
' A result set can also be turned into a one-row XML table, written to an .irs file in the
' temporary directory and offered as a file drop, and it can be read back from such a file.
' ResultSetList wraps the shared ResulSet instance and exposes its entries by key and as a live
' value collection.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Common.Config
Imports Common.Core.FileOperations
Imports Common.Data
Imports Common.Diagnostics
Imports Common.Forms
Imports IxsaLix.Types
Imports INavOptions.TempDirectory
Imports LngSelect.LocalisationDb
Imports LngSelect.Parameters

Namespace ResultSet
''' <summary>
''' Single shared instance reached through Instance; the constructor is private, so every caller
''' works on the same dictionary.
''' </summary>
Public Class ResulSet
    Private Shared _instance As ResulSet
    Private _initDone As Boolean
    ''' <summary>
    ''' Maps the numeric result key to its entry; Init fills it, and the mutating methods keep it
    ''' matching the server after successful calls.
    ''' </summary>
    Private _resultSets As Generic.Dictionary(Of Long, TypeResult)

    Private Sub New()
        _initDone = False
        _resultSets = New Generic.Dictionary(Of Long, TypeResult)
    End Sub
    Public Shared ReadOnly Property Instance As ResulSet
        Get
            ' Created lazily on first access; nothing is loaded until Init runs, which InitDone
            ' reports.
            If _instance Is Nothing Then
                _instance = New ResulSet()

            End If
            Return _instance
        End Get

    End Property
    Public ReadOnly Property InitDone As Boolean
        Get
            Return _initDone
        End Get
    End Property

    ''' <summary>
    ''' Returns the dictionary itself, so changes made through it affect every user of the instance.
    ''' </summary>
    Public ReadOnly Property ResultSets As Dictionary(Of Long, TypeResult)
        Get
            Return _resultSets
        End Get
    End Property

    ''' <summary>
    ''' Sicherstellung das Liste ermittelt wurde
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        Dim dicSets As Generic.Dictionary(Of String, TypeResultCol)
        Dim resSet As TypeResult

        Try

            ' The flag is cleared and the list emptied first, so if the server call or the copying
            ' throws, InitDone stays False and the dictionary holds only the entries added before
            ' the failure.
            _initDone = False
            _resultSets.Clear()

            dicSets = Server.GetResultSets()

            If dicSets IsNot Nothing Then
                ' Entries whose key text is not numeric after the leading "N" is stripped are
                ' skipped without notice.
                For Each restag As String In dicSets.Keys
                    resSet = New TypeResult()
                    Dim item As String
                    item = dicSets(restag).resColKey
                    If item.StartsWith("N") Then
                        item = item.Substring(1)
                    End If
                    If IsNumeric(item) Then
                        ' The stored key is the key text without its optional leading "N", so "N17"
                        ' gives 17.
                        resSet.Key = CInt(item)
                        resSet.Name = dicSets(restag).resColNme
                        resSet.lModSvr = dicSets(restag).resColLModSvr
                        resSet.owner = dicSets(restag).resColOwner
                        resSet.count = dicSets(restag).resColCnt
                        resSet.pms = dicSets(restag).resColPerm
                        resSet.obs = dicSets(restag).resColObs
                        ' On duplicate keys the first entry read wins and later ones are dropped.
                        If Not _resultSets.ContainsKey(resSet.Key) Then
                            _resultSets.Add(resSet.Key, resSet)
                        End If
                    End If

                Next
            End If
            _initDone = True
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers must check InitDone to
            ' learn whether loading finished.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub AddDataToDataObject(d As DataObject, resId As Long, usrId As Long)
        ' The indexer throws KeyNotFoundException when resId is not loaded, and this happens
        ' before the other overload's error handling, so the exception reaches the caller.
        AddDataToDataObject(d, _resultSets(resId), usrId)
    End Sub
    ''' <summary>
    ''' Verpackung des Suchergebnis-sets für den Exceloutput
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="inResult"></param>
    ''' <param name="usrId"></param>
    ''' <remarks></remarks>
    Public Sub AddDataToDataObject(d As DataObject, inResult As TypeResult, usrId As Long)
        If inResult IsNot Nothing Then
            Try
                ' The file name comes from GetValidResultFileName, so a set named "Leads" becomes
                ' Leads.irs in the temporary directory; WriteAllText overwrites an existing file
                ' of that name.
                Dim path As String = New INavOptions.TempDirectory().Directory & "\" & GetValidResultFileName(inResult.Name)
                ResultToFile(path, inResult, usrId)
                If d Is Nothing Then d = New DataObject()

                ' Only the path goes on the data object as a file drop; the receiver reads the XML
                ' from disk.
                d.SetData(DataFormats.FileDrop, New String() {path})
            Catch ex As Exception
                ' Failures while writing or packing are reported and swallowed, so the caller gets
                ' no signal.
                ErrorReporting.ReportError(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Erzeugt einen validen Resultset Datei-name, auf Basis des eigenen Resultset-Namens
    ''' </summary>
    ''' <param name="inName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValidResultFileName(inName As String) As String
        ' Uses the last dot, so "a.b.c" becomes "a.b.irs", "Leads" becomes "Leads.irs", and
        ' "Leads.IRS" is kept because the comparison is lower-cased.
        If inName.LastIndexOf(".") > -1 Then
            If Not inName.Substring(inName.LastIndexOf(".")).ToLower().Equals(".irs") Then
                inName = inName.Substring(0, inName.LastIndexOf(".")) & ".irs"
            End If
        Else
            inName = inName & ".irs"
        End If
        Return inName
    End Function

    Public Sub ResultToFile(inPath As String, inResult As TypeResult, usrId As Long)
        System.IO.File.WriteAllText(inPath, ResultToXML(inResult, usrId))
    End Sub
    Public Shared Function ResultToXML(inResult As TypeResult, usrId As Long) As String
        Dim newxml As New Common.Data.XML.Manager()

        ' Builds a single table with one row; ResultFromXML expects exactly this table name and
        ' reads its first row.
        newxml.AddTable("ResultSet")

        newxml.AddNew()
        newxml.set_ValDate("lModSvr", inResult.lModSvr)
        ' The key is written twice, as text under svrTabId and as a number under Key; only Key is
        ' read back.
        newxml.set_ValStr("svrTabId", inResult.Key)
        newxml.set_ValStr("owner", inResult.owner)
        newxml.set_ValNum("count", inResult.count)
        newxml.set_ValNum("pms", inResult.pms)
        newxml.set_ValBool("obs", inResult.obs)
        newxml.set_ValNum("Key", inResult.Key)
        newxml.set_ValStr("name", inResult.Name)
        ' The user id passed in is stored as createUser, separately from the owner of the set.
        newxml.set_ValNum("createUser", usrId)

        Return newxml.Source
    End Function
    Public Function ResultFromFile(inPath As String) As TypeResult
        Dim data As String
        data = System.IO.File.ReadAllText(inPath)

        Return ResultFromXML(data)
    End Function
    Public Function ResultFromXML(inXML As String) As TypeResult
        Dim fromxml As New Common.Data.XML.Manager(inXML)
        Dim resSet As New TypeResult()
        ' If the XML is invalid, lacks the ResultSet table or has no row, an empty TypeResult is
        ' returned rather than Nothing, so a null check cannot detect failure.
        If fromxml.IsValid AndAlso fromxml.SetTable("ResultSet") AndAlso fromxml.Next() Then
            resSet.lModSvr = fromxml.get_ValDate("lModSvr")
            resSet.owner = fromxml.get_ValStr("owner")
            resSet.count = fromxml.get_ValNum("count")
            resSet.pms = fromxml.get_ValNum("pms")
            resSet.obs = fromxml.get_ValBool("obs")
            ' CInt throws OverflowException for stored values outside the Integer range.
            resSet.Key = CInt(fromxml.get_ValNum("Key"))
            resSet.Name = fromxml.get_ValStr("name")
            resSet.createUser = fromxml.get_ValNum("createUser")
        End If

        Return resSet
    End Function
    Public Function ItemFromName(inName As String) As TypeResult
        For Each res As IxsaLix.Types.TypeResult In _resultSets.Values
            ' The comparison is trimmed and case-insensitive, so " Leads " matches "leads"; the
            ' first match in dictionary order is returned.
            If res.Name.ToString().Trim().ToLower().Equals(inName.Trim().ToLower()) Then
                Return res
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Aufruf durch neuzusammenstellung einer Abfrage- Identifikation des Server-Suchergebnisses..
    ''' Bereitstellung Prüfung bei Konflikten und Namens-Änderung und anderer?
    ''' Die Existenz des Resultsets wird dabei nach dem Namen geprüft
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <param name="svrTabId"></param>
    ''' <param name="srchAllCnt">bei verwendung im Merge - Prozess wird die Trefferzahl mit der Anzahl der Maximal trefferdzahl übergeben</param>
    ''' <param name="key"></param>
    ''' <param name="replacedOld"></param>
    ''' <param name="usr"></param>
    ''' <returns></returns>
    ''' ''' <remarks></remarks>
    Public Function AddNew(name As String, ByRef svrTabId As Long, srchAllCnt As Long, ByRef key As Integer, ByRef replacedOld As Boolean, usr As VelneZa.User.Model) As Boolean
        Dim resultSet As TypeResult
        Dim result As Common.Forms.DialogBox

        ' Empty or whitespace-only names are rejected before any server call.
        If Not Len(name.Trim()) > 0 Then
            Return False
        End If
        resultSet = Me.ItemFromName(name)
        ' key starts out equal to svrTabId, so in the new-name branch Save sees equal key and
        ' table id and clears the table id; for example, 42 and 42 become key 42 and table id 0
        ' before Server.Save.
        key = svrTabId

        If Not resultSet Is Nothing Then
            result = New Common.Forms.DialogBox()
            ' Existence is checked by name, so a name clash asks the user, with localized text
            ' 2307, whether to overwrite.
            result.ShowYesNo(GetLng(CInt(2307)))
            If result.ClickedButton Is result.Buttons.Yes Then
                replacedOld = True
                ' On confirmation the matched set's key is passed to Save in the table-id
                ' position, so the save targets the existing entry; replacedOld tells the caller
                ' this happened.
                Return Me.Save(name, svrTabId, resultSet.Key, srchAllCnt, usr)
            Else
                Return False
            End If
        Else
            Return Save(name, key, svrTabId, srchAllCnt, usr)
        End If
    End Function
    ''' <summary>
    ''' Anhängen an ein bestehendes Ergebnisset, Server und lokal, AutoJoin!!
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="svrTabId"></param>
    ''' <param name="srchAllCnt"></param>
    ''' <param name="usrId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Append(key As Long, ByRef svrTabId As Integer, srchAllCnt As Long, usrId As Long) As Boolean
        Dim resultSet As TypeResult
        Dim done As Boolean = False
        ' The implicit narrowing to Integer throws OverflowException for keys beyond the Integer
        ' range.
        Dim ikey As Integer = key
        Dim cnt As Integer
        ' cnt receives the new hit count from the server, and it is applied to the local entry
        ' only on success.
        If Server.Append(ikey, svrTabId, CInt(usrId), "", CInt(srchAllCnt), cnt) Then
            key = ikey
            ' A set that is not loaded locally is left alone, yet the method still reports success
            ' because the server call worked.
            If Me._resultSets.ContainsKey(key) Then

                resultSet = Me._resultSets(key)
                ' The entry is taken out, updated and added back under the same key, so the
                ' dictionary holds the changed value.
                Me._resultSets.Remove(key)

                resultSet.count = cnt
                Me._resultSets.Add(key, resultSet)
            End If
            done = True
        End If
        Return done
    End Function

    ''' <summary>
    ''' Speicher parameter setzt auch das ergebnisset ein, 
    ''' Trefferzahl wird im Falle der Merge - Prozedur übergeben, da die Mergeprozedur aus der Zusammenführung der Anzahl der 
    ''' Maximaltreffer besteht..
    ''' soll aber auch die "alten" ergebnissets in der Liste ersetzen, damit immer der Maximaltrefferwert in der Syscon ausgegeben wird...
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="key"></param>
    ''' <param name="svrTabId"></param>
    ''' <param name="srchAllCnt"></param>
    ''' <param name="usr"> </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Save(name As String, ByRef key As Integer, ByRef svrTabId As Integer,
                         srchAllCnt As Long, usr As User.Model) As Boolean
        Dim ikey As Integer = key
        Dim isvrTabId As String = ""
        Dim resultSet As IxsaLix.Types.TypeResult
        Dim done As Boolean = False
        ' Equal key and table id mean a plain save, so the table id is cleared before the server
        ' call.
        If ikey = svrTabId Then

            svrTabId = 0
        End If

        If Server.Save(ikey, svrTabId, usr.Id, name, CInt(srchAllCnt), isvrTabId) Then
            ' A positive table id after the call becomes the key; otherwise the key from
            ' Server.Save is used, and the caller's key is updated either way.
            If svrTabId > 0 Then
                key = svrTabId
            Else
                key = ikey
            End If
            ' An existing local entry is reused, otherwise a new one is created; its permissions
            ' are reset to 0, its count is set to the passed hit total and its modified time to
            ' the local clock.
            If _resultSets.ContainsKey(key) Then
                resultSet = _resultSets(key)
                _resultSets.Remove(key)
            Else
                resultSet = New IxsaLix.Types.TypeResult()
            End If
            resultSet.Name = name
            resultSet.Key = key
            resultSet.pms = 0
            resultSet.count = srchAllCnt
            resultSet.owner = usr.Name
            resultSet.lModSvr = Now
            _resultSets.Add(key, resultSet)
            done = True
        End If
        Return done
    End Function
    ''' <summary>
    ''' Entfernen eines gesamten Resultsets
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Remove(key As Long) As Boolean
        ' The local entry is removed only after the server confirms, and removing an absent key
        ' does nothing.
        If Server.Remove(key) Then
            _resultSets.Remove(key)
            Return True

        End If

        Return False
    End Function
    ''' <summary>
    ''' Umbennen eines Resultsets
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Rename(name As String, key As Long) As Boolean
        Dim resultSet As IxsaLix.Types.TypeResult
        Dim done As Boolean = False

        ' Narrowing to Integer for the server call throws OverflowException for keys beyond the
        ' Integer range.
        Dim iKey As Integer = CInt(key)

        If Len(name.Trim()) = 0 Then
            Return False

        End If

        If Server.Rename(name, iKey) Then
            ' Success is reported even if the set is not loaded locally; only a loaded entry gets
            ' the new name.
            If Me._resultSets.ContainsKey(key) Then

                resultSet = Me._resultSets(key)
                Me._resultSets.Remove(key)

                resultSet.Name = name
                Me._resultSets.Add(key, resultSet)
            End If
            done = True
        End If
        Return done

    End Function

    Public Function GetItemByName(n As String) As IxsaLix.Types.TypeResult
        Dim res As IxsaLix.Types.TypeResult = Nothing
        For Each r As IxsaLix.Types.TypeResult In Me._resultSets.Values
            ' Uses the same trimmed, case-insensitive match as ItemFromName.
            If r.Name.Trim().ToLower().Equals(n.Trim().ToLower()) Then
                res = r
                Exit For
            End If
        Next
        Return res
    End Function

    Public Function GetServerTabId(ByVal resultName As String) As Integer


        For Each res As IxsaLix.Types.TypeResult In Me._resultSets.Values
            ' Unlike the name lookups, this match is exact and case-sensitive, and a missing name
            ' throws instead of returning Nothing.
            If res.Name.Equals(resultName) Then
                Return res.Id
            End If
        Next

        Throw New Exception("Result " & resultName & " was not found")

    End Function
End Class

''' <summary>
''' Read-only view over a ResulSet, plus loading flags for callers.
''' </summary>
Public Class ResultSetList
    Public IsLoaded As Boolean = False
    Public IsLoading As Boolean = False
    Private meWaitWindow As DialogBox = Nothing
    Private orgResultSet As ResulSet 'Quelle der Daten

    Private Shared g_default As ResultSetList

    Public Shared ReadOnly Property [Default]() As ResultSetList
        Get
            If (g_default Is Nothing) Then
                ' The default list wraps ResulSet.Instance, so it sees the same entries as the
                ' shared instance.
                g_default = New ResultSetList(ResulSet.Instance)
            End If
            Return g_default
        End Get
    End Property


    ''' <summary>
    ''' Returns Nothing for an unknown key instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(key As Long) As IxsaLix.Types.TypeResult
        Get
            If Me.orgResultSet.ResultSets.ContainsKey(key) Then
                Return Me.orgResultSet.ResultSets(key)
            Else
                Return Nothing
            End If

        End Get

    End Property
    Public ReadOnly Property List As Dictionary(Of Long, IxsaLix.Types.TypeResult).ValueCollection
        Get
            ' This is a live collection: it reflects later Init, Save or Remove calls, and
            ' enumerating it while the dictionary changes throws InvalidOperationException.
            Return Me.orgResultSet.ResultSets.Values
        End Get
    End Property

    ''' <summary>
    ''' Über Provider Methode
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        Me.IsLoaded = False
        Try

            Me.IsLoading = True
            ' ResulSet.Init catches its own errors, so this handler only sees failures that escape
            ' it.
            Me.orgResultSet.Init()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

        Me.IsLoading = False
        ' IsLoaded is set even when loading failed; ResulSet.InitDone tells whether the data is
        ' complete.
        Me.IsLoaded = True
    End Sub

    Public Sub New(inResultSet As ResulSet)
        orgResultSet = inResultSet
    End Sub

End Class

End Namespace
