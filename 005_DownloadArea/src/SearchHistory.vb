' Wraps the search history window and its view model behind one lazily created instance that
' implements ISearchHistory. Creating the instance blocks until an active history session exists.
' The Add methods forward to the view model and then scroll the window to its end, and the lookups
' scan HistoryList. View model events are turned into result compares, result set loads or
' reopened search dialogs through the global objects.
Imports VelneZa
Imports VelneZa.History
Imports Common.Diagnostics
Imports SIP.Core.History
Imports SearchArea
Imports System.Windows.Interop
Imports System.Windows.Forms.Integration

Public Class SearchHistory
    Implements ISearchHistory

    Private Shared _instance As SearchHistory

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive this view model's events.
    ''' </summary>
    Private WithEvents _viewModel As New HistoryWindowViewModel

    Private _form As New HistoryWindow(_viewModel)

    Public Shared ReadOnly Property Instance() As SearchHistory
        Get
            If _instance Is Nothing Then
                _instance = New SearchHistory
            End If
            Return _instance
        End Get
    End Property

    Public ReadOnly Property HistoryForm() As HistoryWindow
        Get
            Return _form
        End Get
    End Property

    Private Sub New()
        ' Lets the WPF window take keyboard input while shown modeless from Windows Forms. This is
        ' repeated in Show because the window may be replaced there.
        ElementHost.EnableModelessKeyboardInterop(_form)

        'Session auswählen
        While VelneZa.History.Manager.activeSession Is Nothing
            ' The loop ends only after an active session is set, so cancelling the dialog or
            ' confirming without a selection shows it again.
            Dim overview As New SessionOverviewWindow(False)
            If overview.ShowDialog Then
                With DirectCast(overview.DataContext, SessionOverviewWindowViewModel)
                    If Not .SelectedSession Is Nothing Then
                        VelneZa.History.Manager.setActiveSession(.SelectedSession.Model)
                    End If
                End With
            End If
        End While

    End Sub

    Public Sub Show() Implements ISearchHistory.Show
        ' A visible window is activated, restored if minimized and brought into view instead of
        ' being shown again.
        If _form.IsVisible Then
            _form.Activate()
            If _form.WindowState = System.Windows.WindowState.Minimized Then
                _form.WindowState = System.Windows.WindowState.Normal
            End If
            _form.BringIntoView()
        Else
            Dim wiop = New WindowInteropHelper(_form)

            ' The handle is zero before the first Show and after a close. A closed WPF window
            ' cannot be shown again, so a new one is built on the same view model and its entries
            ' carry over.
            If wiop.Handle = IntPtr.Zero Then
                _form = New HistoryWindow(_viewModel)
            End If

            ElementHost.EnableModelessKeyboardInterop(_form)
            _form.Show()
            _form.UnSelectFirstEntry()
            _form.ScollToEnd()
        End If
    End Sub

    Public Sub Close() Implements ISearchHistory.Close
        _form.Close()
    End Sub

    Public Function AddPatNumSearch(ByVal cond As String) As Entry.PatNoSearch Implements ISearchHistory.AddPatNumSearch
        Dim ety = _viewModel.AddPatNumSearch(cond)
        _form.ScollToEnd()
        Return ety
    End Function

    Public Function AddSearch(ByVal cond As String) As Entry.Base Implements ISearchHistory.AddSearch
        Dim res As Entry.Search = Nothing
        ' Calls from another thread are marshalled to the overview form's thread with a
        ' synchronous Invoke, so res is set before the method returns.
        If MeGlob.Glob1.FormOverView.InvokeRequired Then
            Dim hlpObjectForInvoke As DownloadArea.SearchHistory = Me
            MeGlob.Glob1.FormOverView.Invoke(New MethodInvoker(Sub() res = hlpObjectForInvoke.INV_AddSearch(cond)))
        Else
            res = INV_AddSearch(cond)
        End If
        Return res
    End Function

    Public Function INV_AddSearch(ByVal cond As String) As Entry.Search Implements ISearchHistory.INV_AddSearch
        Dim ety = _viewModel.AddSearch(cond)
        _form.ScollToEnd()
        Return ety
    End Function

    Public Function AddResultSet(ByVal rstId As Long, ByVal rstName As String) As Entry.ResultSet Implements ISearchHistory.AddResultSet
        Dim ety = _viewModel.AddResultSet(rstId, rstName)
        _form.ScollToEnd()
        Return ety
    End Function

    Public Function AddCitationSearch(ByVal cond As String) As Entry.CitationSearch Implements ISearchHistory.AddCitationSearch
        Dim ety = _viewModel.AddCitationSearch(cond)
        _form.ScollToEnd()
        Return ety
    End Function

    Public Function AddCleverSearch(ByVal cond As String) As Entry.CleverSearch Implements ISearchHistory.AddCleverSearch
        Dim ety = _viewModel.AddCleverSearch(cond)
        _form.ScollToEnd()
        Return ety
    End Function

    Public Function AddResultCompare(ByVal cond As String) As Entry.ResultCompare Implements ISearchHistory.AddResultCompare
        Dim ety = _viewModel.AddResultCompare(cond)
        _form.ScollToEnd()
        Return ety
    End Function

    Public Function AddMultipleResultCompare(ByVal cond As String) As Entry.MultipleResultCompare Implements ISearchHistory.AddMultipleResultCompare
        Dim ety = _viewModel.AddMultipleResultCompare(cond)
        _form.ScollToEnd()
        Return ety
    End Function

    ''' <summary>
    ''' The entry's model is updated, then the first listed entry with the same id raises
    ''' PropertyChanged so the window redraws it. Nothing is ignored, and an unlisted id leaves the
    ''' view as it was.
    ''' </summary>
    Public Sub UpdateEty(ByVal ety As Entry.Base) Implements ISearchHistory.UpdateEty
        If Not ety Is Nothing Then
            ety.Update()
            For Each e In _viewModel.HistoryList
                If e.Id = ety.id Then
                    e.RaisePropertyChanged()
                    Return
                End If
            Next
        End If
    End Sub

    Public Sub SetError(ety As Entry.Base, errMsg As String) Implements ISearchHistory.SetError
        ' The error text is applied only when the last request's return state is above -5;
        ' otherwise the entry stays unchanged.
        If SimpleInterface.GetLastRequestReturnState() > -5 Then
            Dim text As String = ety.Text
            ' The message goes on a new line after existing text, or replaces an empty text.
            If ety.Text.Length > 0 Then
                text &= Environment.NewLine & errMsg
            Else
                text = errMsg
            End If
            ety.rename(text)
        End If
    End Sub

    Private Sub mFormViewModel_CompareResultsButtonPressed(cmpText As String) Handles _viewModel.CompareResultsButtonPressed
        Try
            ResultSetCompare.Compare(cmpText)
        Catch pex As SearchArea.SearchHistoryCompareBoxParser.ParseException
            ' Compare has already shown the message; here the faulty span of the compare text is
            ' selected in the window.
            _form.SetResultCompareSelection(pex.PositionStart, pex.PositionEnd)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mFormViewModel_CompareSelected(ety As HistoryEntryViewModel) Handles _viewModel.CompareSelected
        Try
            ' A result set loads only when the entry has one and it is not the one already loaded.
            ' The second argument is True when any result set is loaded.
            If ety.RstId > 0 And MeGlob.Glob1.Search.serverTabId <> ety.RstId Then
                MeGlob.Glob1.FormOverView.LoadResultSet(New IxsaLix.Types.TypeResult(ety.RstId, ""), Not MeGlob.Glob1.Search.serverTabId <= 0)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only patent number searches and searches reopen a dialog; other entry types do nothing.
    ''' </summary>
    Private Sub mFormViewModel_OpenEntrySelected(ety As HistoryEntryViewModel) Handles _viewModel.OpenEntrySelected
        If ety.Type = Entry.EntryType.PatNumSearch Then
            MeGlob.Glob1.Search.OpenPatNoDialog(ety.Cond)
        ElseIf ety.Type = Entry.EntryType.Search Then
            MeGlob.Glob1.Search.ShowSearchFromSearchObject(SearchEntryEncoder.SearchObjectFromXml(ety.Cond))
        End If
    End Sub

    Private Sub mFormViewModel_EntrySelected(ety As HistoryEntryViewModel) Handles _viewModel.ShowResultSelected
        Try
            If ety.RstId > 0 Then
                MeGlob.Glob1.Search.LoadResultSet(New IxsaLix.Types.TypeResult(ety.RstId, ""), "", False, 0, ety.FtTerms)
            Else
                ' Entries without a result set fall back to reopening their search.
                mFormViewModel_OpenEntrySelected(ety)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function GetEntryNameFromResultSet(rstId As Long) As String Implements ISearchHistory.GetEntryNameFromResultSet
        For Each e In _viewModel.HistoryList
            If e.RstId = rstId Then
                Return e.Idx.ToString
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' A search object is returned only for a Search entry with this id, decoded from its Cond
    ''' after a Refresh. A matching entry of another type ends the scan and yields Nothing.
    ''' </summary>
    Public Function GetSearchObject(shId As Long) As IxsaLix.Types.Search.Object Implements ISearchHistory.GetSearchObject
        Dim res As IxsaLix.Types.Search.Object = Nothing
        For Each e In _viewModel.HistoryList
            If e.Id = shId Then
                If e.Type = Entry.EntryType.Search Then
                    'entries werden nur seitens sip und intern ersetzt
                    e.Refresh()
                    res = SearchEntryEncoder.SearchObjectFromXml(e.Cond)
                End If
                Exit For
            End If
        Next
        Return res
    End Function

    Public Function GetEntryFromShId(shId As Long) As Entry.Base Implements ISearchHistory.GetEntryFromShId
        Dim res As Entry.Base = Nothing

        For Each vme In _viewModel.HistoryList
            If vme.Id = shId Then
                res = vme.Model
                Exit For
            End If

        Next

        Return res

    End Function

    Public Function GetEntryFromName(name As String) As Entry.Base Implements ISearchHistory.GetEntryFromName
        For Each vme In _viewModel.HistoryList
            ' For example, "R12" fails this first test against index 12. It then matches the
            ' second test, because lowercasing and removing every "r" gives "12".
            If String.Equals(vme.Idx.ToString, name, StringComparison.OrdinalIgnoreCase) Then
                Return vme.model
            End If
            If String.Equals(vme.Idx.ToString, name.ToLower.Replace("r", String.Empty), StringComparison.OrdinalIgnoreCase) Then
                Return vme.model
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' entfernt Einträge, die serverseitig nicht mehr vorhanden sind
    ''' </summary>
    Public Sub Update() Implements ISearchHistory.Update
        ' The view model is updated before the window redraws, and each step runs only when that
        ' part exists.
        If Not _viewModel Is Nothing Then
            _viewModel.Update()
        End If

        If Not _form Is Nothing Then
            _form.UpdateView()
        End If

    End Sub


End Class
