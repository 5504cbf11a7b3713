' View model for a history window that loads the active session's entries on a worker thread into
' a thread-safe observable list of HistoryEntryViewModel wrappers, and offers commands to open,
' save, report on, compare and delete them. Showing, opening, comparing and comparing results
' raise events for the host to handle, while renaming and deleting act directly. New entries come
' in through the Add functions, which register them with Manager and append them with the next
' free index. The three count-column flags are read from user options at construction and written
' back and uploaded on every change.
Imports VelneZa
Imports WPFCommon
Imports VelneZa.History
Imports VelneZa.History.Entry
Imports VelneZa.User

Namespace History
Public Class HistoryWindowViewModel
    Inherits BaseViewModel


    Public Event ShowResultSelected(ByVal ety As HistoryEntryViewModel)
    Public Event OpenEntrySelected(ByVal ety As HistoryEntryViewModel)
    Public Event CompareSelected(ByVal ety As HistoryEntryViewModel)
    Public Event CompareResultsButtonPressed(ByVal cmpText As String)

    ''' <summary>
    ''' Update picks the filter from Login.StartMode; this class only stores it and exposes it
    ''' through Filter.
    ''' </summary>
    Public Enum FilterType
        None
        Task
        Project
        Process
    End Enum

    ''' <summary>
    ''' Filled by Init on a worker thread and changed by UI commands, hence the thread-safe
    ''' collection.
    ''' </summary>
    Private _historyList As ThreadsafeObservableCollection(Of HistoryEntryViewModel)
    ''' <summary>
    ''' Set from Manager.ActiveSession in Init and Nothing when no session is active, in which case
    ''' SaveSessionAs passes session id 0.
    ''' </summary>
    Private _session As Session
    Private _filter As FilterType

    Private _selectedEntry As HistoryEntryViewModel

    Private _showDocCnt As Boolean
    Private _showMemCnt As Boolean
    Private _showFamCnt As Boolean

    Private _compareResultText As String



    Public Sub New()

        ' RelayCommand wraps parameterless actions, while each RelayCommand2 handler receives the
        ' command parameter as Object and casts it to HistoryEntryViewModel.
        OpenSessionCommand = New RelayCommand(Sub() OpenSession())
        SaveSessionAsCommand = New RelayCommand(Sub() SaveSessionAs())
        SessionReportCommandAll = New RelayCommand(Sub() SessionReportAll())
        SessionReportCommandSel = New RelayCommand(Sub() SessionReportSel())
        ShowResultCommand = New RelayCommand2(AddressOf ShowResult)
        OpenEntryCommand = New RelayCommand2(AddressOf OpenEntry)
        RenameEntryCommand = New RelayCommand2(AddressOf RenameEntry)
        CompareCommand = New RelayCommand2(AddressOf Compare)
        DeleteCommand = New RelayCommand2(AddressOf Delete)
        CompareResultsCommand = New RelayCommand(Sub() CompareResults())
        ' Double-click uses the current SelectedEntry instead of a command parameter.
        DoubleClickCommand = New RelayCommand(Sub() ShowResult(SelectedEntry))
        DeleteSelectedCommand = New RelayCommand2(Sub() DeleteSelected())
        DeleteAllCommand = New RelayCommand2(Sub() DeleteAll())

        ' The list has to exist before Init_Async starts, because Init clears it on the worker
        ' thread.
        _historyList = New ThreadsafeObservableCollection(Of HistoryEntryViewModel)
        _showDocCnt = ServerUserOptions.UserOptions.ValBool("SH_ShowDocCount")
        _showMemCnt = ServerUserOptions.UserOptions.ValBool("SH_ShowMemCount")
        _showFamCnt = ServerUserOptions.UserOptions.ValBool("SH_ShowFamCount")
        ' Returns at once, so the constructor can finish before HistoryList has been filled.
        Init_Async()

    End Sub


    Public ReadOnly Property HistoryList() As ThreadsafeObservableCollection(Of HistoryEntryViewModel)
        Get
            Return _historyList
        End Get
    End Property


    ''' <summary>
    ''' SelectedEntry is the current row, separate from the Selected flags that GetSelectedEntries
    ''' reads.
    ''' </summary>
    Public Property SelectedEntry() As HistoryEntryViewModel
        Get
            Return _selectedEntry
        End Get
        Set(ByVal value As HistoryEntryViewModel)
            _selectedEntry = value
            If Not _selectedEntry Is Nothing Then
                ' Only MultipleResultCompare entries overwrite CompareResultText, so selecting
                ' another type keeps the earlier text available to CompareResults.
                If _selectedEntry.Type = Entry.EntryType.MultipleResultCompare Then
                    CompareResultText = _selectedEntry.Text
                End If
            End If
            OnPropertyChanged("SelectedEntry")
        End Set
    End Property

    Public Property CompareResultText() As String
        Get
            Return _compareResultText
        End Get
        Set(ByVal value As String)
            _compareResultText = value
            OnPropertyChanged("CompareResultText")
        End Set
    End Property

    Public Property ShowDocCnt() As Boolean
        Get
            Return _showDocCnt
        End Get
        Set(value As Boolean)
            _showDocCnt = value
            ' Both names are raised so that bindings to DocCntVisibility update as well; the
            ' option is written and uploaded on every set, even when the value does not change.
            OnPropertiesChanged("ShowDocCnt", "DocCntVisibility")
            ServerUserOptions.UserOptions.ValBool("SH_ShowDocCount") = _showDocCnt
            ServerUserOptions.UserOptions.Upload()
        End Set
    End Property

    Public Property ShowMemCnt() As Boolean
        Get
            Return _showMemCnt
        End Get
        Set(value As Boolean)
            _showMemCnt = value
            OnPropertiesChanged("ShowMemCnt", "MemCntVisibility")
            ServerUserOptions.UserOptions.ValBool("SH_ShowMemCount") = _showMemCnt
            ServerUserOptions.UserOptions.Upload()
        End Set
    End Property

    Public Property ShowFamCnt() As Boolean
        Get
            Return _showFamCnt
        End Get
        Set(value As Boolean)
            _showFamCnt = value
            OnPropertiesChanged("ShowFamCnt", "FamCntVisibility")
            ServerUserOptions.UserOptions.ValBool("SH_ShowFamCount") = _showFamCnt
            ServerUserOptions.UserOptions.Upload()
        End Set
    End Property

    Public ReadOnly Property DocCntVisibility() As Windows.Visibility
        Get
            ' Collapsed rather than Hidden, so the hidden column takes no layout space.
            If ShowDocCnt Then Return Windows.Visibility.Visible
            Return Windows.Visibility.Collapsed
        End Get
    End Property

    Public ReadOnly Property MemCntVisibility() As Windows.Visibility
        Get
            If ShowMemCnt Then Return Windows.Visibility.Visible
            Return Windows.Visibility.Collapsed
        End Get
    End Property

    Public ReadOnly Property FamCntVisibility() As Windows.Visibility
        Get
            If ShowFamCnt Then Return Windows.Visibility.Visible
            Return Windows.Visibility.Collapsed
        End Get
    End Property


    Public ReadOnly Property Filter() As FilterType
        Get
            Return _filter
        End Get
    End Property


#Region "Commands"

    Public Property OpenSessionCommand() As RelayCommand

    Public Property SaveSessionAsCommand() As RelayCommand

    Public Property SessionReportCommandAll() As RelayCommand
    Public Property SessionReportCommandSel() As RelayCommand

    Public Property ShowResultCommand() As RelayCommand2

    Public Property OpenEntryCommand() As RelayCommand2

    Public Property RenameEntryCommand() As RelayCommand2

    Public Property CompareCommand() As RelayCommand2

    Public Property DeleteCommand() As RelayCommand2

    Public Property CompareResultsCommand() As RelayCommand

    Public Property DoubleClickCommand() As RelayCommand

    Public Property DeleteSelectedCommand() As RelayCommand2

    Public Property DeleteAllCommand() As RelayCommand2


#End Region


    ''' <summary>
    ''' Init runs on a new named thread so that loading entries does not block the constructor.
    ''' </summary>
    Private Sub Init_Async()

        Dim thread As New Threading.Thread(AddressOf Init)
        thread.Name = "HistoryWindowViewModel::Init_Async"
        thread.Start()

    End Sub


    Private Sub Init()

        ' Clearing first makes each later call, from OpenSession or SaveSessionAs, replace the
        ' list instead of appending; with no active session the list stays empty.
        HistoryList.Clear()

        _session = Manager.ActiveSession
        If _session Is Nothing Then Exit Sub

        ' Holds the session's lock while copying Entries.Values, so code locking the same object
        ' cannot change it mid-copy; the sort uses Base's own ordering.
        SyncLock _session
            Dim theList As New List(Of Base)(_session.Entries.Values)
            theList.Sort()
            For Each theEty In theList
                HistoryList.Add(New HistoryEntryViewModel(theEty))
            Next
        End SyncLock

    End Sub


    Public Sub OpenSession()

        Dim overview As New SessionOverviewWindow(False)
        ' ShowDialog returns a nullable Boolean, and GetValueOrDefault treats Nothing like a
        ' cancel.
        If Not overview.ShowDialog().GetValueOrDefault() Then Exit Sub

        Dim overviewVM As SessionOverviewWindowViewModel = DirectCast(overview.DataContext, SessionOverviewWindowViewModel)
        If overviewVM.SelectedSession Is Nothing Then Exit Sub

        ' Comparing ids stops the active session from being reselected and reloaded for nothing.
        If _session IsNot Nothing AndAlso _session.Id = overviewVM.SelectedSession.Id Then Exit Sub ' Session already active -> no changes
        ' The chosen item is cast to SessionViewModel to reach the model that Manager expects;
        ' Init then reloads on the calling thread.
        Manager.SetActiveSession(DirectCast(overviewVM.SelectedSession, SessionViewModel).Model)

        ' Now update
        Init()

    End Sub


    Private Sub SaveSessionAs()

        Dim overview As New SessionOverviewWindow(True)
        If Not overview.ShowDialog() Then Exit Sub

        Dim overviewVM As SessionOverviewWindowViewModel = DirectCast(overview.DataContext, SessionOverviewWindowViewModel)
        Dim txt = overviewVM.TextboxText
        ' An empty name aborts without saving anything.
        If txt.Length <= 0 Then Exit Sub

        Manager.SaveSessionAs(If(_session Is Nothing, 0L, _session.Id), txt)

        ' Now update
        Init()

    End Sub


    ''' <summary>
    ''' Compares trimmed, lower-cased names, so " Alpha " counts as an existing "alpha".
    ''' </summary>
    Private Function NameAlreadyExists(inName As String) As Boolean
        For Each sn As Session In Manager.Sessions.Values
            If inName.Trim.ToLower.Equals(sn.Name.Trim.ToLower) Then Return True
        Next
        Return False
    End Function


    Private Sub SessionReportAll()

        ' Refresh all entries
        Dim maps As New Dictionary(Of Long, Base) ' IDS not counted yet
        ' Collects the entries whose conditions are not yet loaded, keyed by Id, so a single
        ' Manager call refreshes them before the report opens; two entries with the same Id would
        ' make Add throw.
        For Each ety As HistoryEntryViewModel In HistoryList
            If ety.Model.CondLoaded Then Continue For
            maps.Add(ety.Id, ety.Model)
        Next
        Manager.RefreshEntries(maps)

        Report.OpenReport(HistoryList, HistoryList)

    End Sub


    Private Sub SessionReportSel()

        ' Refresh all entries
        Dim selList = GetSelectedEntries()
        Dim maps As New Dictionary(Of Long, Base) ' IDS not counted yet
        For Each ety As HistoryEntryViewModel In selList
            If ety.Model.CondLoaded Then Continue For
            maps.Add(ety.Id, ety.Model)
        Next
        Manager.RefreshEntries(maps)

        ' The report gets the checked entries as its subject and the full list as context.
        Report.OpenReport( _
            GetSelectedEntries(), _
            HistoryList)

    End Sub


    Private Sub ShowResult(ety As Object)

        Dim history_ety As HistoryEntryViewModel = DirectCast(ety, HistoryEntryViewModel)
        ' DirectCast of Nothing yields Nothing, so an empty command parameter ends here without
        ' raising the event.
        If history_ety Is Nothing Then Exit Sub

        RaiseEvent ShowResultSelected(history_ety)

    End Sub


    Private Sub OpenEntry(ety As Object)

        Dim history_ety As HistoryEntryViewModel = DirectCast(ety, HistoryEntryViewModel)
        ' Refreshing before the event means the handler sees current entry data.
        history_ety.Refresh()

        RaiseEvent OpenEntrySelected(history_ety)

    End Sub


    Private Sub Compare(ety As Object)

        Dim history_ety As HistoryEntryViewModel = DirectCast(ety, HistoryEntryViewModel)

        RaiseEvent CompareSelected(history_ety)

    End Sub


    Private Sub RenameEntry(ety As Object)

        Dim history_ety As HistoryEntryViewModel = DirectCast(ety, HistoryEntryViewModel)
        history_ety.Rename()

    End Sub


    Private Sub Delete(ety As Object)

        Dim history_ety As HistoryEntryViewModel = DirectCast(ety, HistoryEntryViewModel)

        ' The entry is removed from Manager first and only then from the visible list.
        Manager.DeleteEntries(New List(Of Base)({history_ety.Model}))
        HistoryList.Remove(history_ety)

    End Sub


    Private Sub CompareResults()

        ' No event is raised for Nothing or empty text.
        If String.IsNullOrEmpty(CompareResultText) Then Exit Sub

        RaiseEvent CompareResultsButtonPressed( _
                                               CompareResultText)

    End Sub


    ''' <summary>
    ''' Returns a new collection of entries whose Selected flag is set, so callers can change
    ''' HistoryList while looping over it.
    ''' </summary>
    Public Function GetSelectedEntries() As ThreadsafeObservableCollection(Of HistoryEntryViewModel)

        Dim result As New ThreadsafeObservableCollection(Of HistoryEntryViewModel)

        For Each ety In HistoryList
            If ety.Selected Then result.Add(ety)
        Next

        Return result

    End Function


    Private Function EnsureOnlyOneSelected() As Boolean
        Return GetSelectedEntries.Count() = 1
    End Function


    ''' <summary>
    ''' True only when exactly one entry is checked and the current row is a PatNumSearch or Search
    ''' entry.
    ''' </summary>
    Private Function OpenEnabled() As Boolean

        If SelectedEntry Is Nothing Then Return False
        If GetSelectedEntries().Count() <> 1 Then Return False

        Return SelectedEntry.Type = VelneZa.History.Entry.EntryType.PatNumSearch _
            OrElse SelectedEntry.Type = VelneZa.History.Entry.EntryType.Search

    End Function


    ''' <summary>
    ''' Returns the entry with the greatest CrTime, keeps the earlier one in list order on a tie,
    ''' and returns Nothing for an empty list.
    ''' </summary>
    Private Function GetLastEntry() As HistoryEntryViewModel

        Dim result As HistoryEntryViewModel = Nothing

        For Each theEty In HistoryList
            If result Is Nothing Then
                result = theEty
                Continue For
            End If
            If theEty.CrTime > result.CrTime Then
                result = theEty
            End If
        Next

        Return result

    End Function


    ''' <summary>
    ''' Each Add wrapper casts the result of AddEntry to the subclass that matches the entry type it
    ''' passes.
    ''' </summary>
    Public Function AddResultSet(ByVal rstId As Long, ByVal rstName As String) As ResultSet
        Return DirectCast(AddEntry(EntryType.ResultSet, rstName), ResultSet)
    End Function

    Public Function AddCitationSearch(ByVal cond As String) As CitationSearch
        Return DirectCast(AddEntry(EntryType.CitationSearch, cond), CitationSearch)
    End Function

    Public Function AddResultCompare(ByVal cond As String) As ResultCompare
        Return DirectCast(AddEntry(EntryType.ResultCompare, cond), ResultCompare)
    End Function

    Public Function AddMultipleResultCompare(ByVal cond As String) As MultipleResultCompare
        Return DirectCast(AddEntry(EntryType.MultipleResultCompare, cond), MultipleResultCompare)
    End Function

    Public Function AddCleverSearch(ByVal cond As String) As CleverSearch
        Return DirectCast(AddEntry(EntryType.CleverSearch, cond), CleverSearch)
    End Function

    Public Function AddPatNumSearch(ByVal cond As String) As PatNoSearch
        Return DirectCast(AddEntry(EntryType.PatNumSearch, cond), PatNoSearch)
    End Function

    Public Function AddSearch(ByVal cond As String) As VelneZa.History.Entry.Search
        Return DirectCast(AddEntry(EntryType.Search, cond), VelneZa.History.Entry.Search)
    End Function


    Private Function AddEntry(ByVal type As Entry.EntryType, ByVal cond As String) As Entry.Base

        Dim newEty As Entry.Base
        ' A result set's name is used as both condition and text; every other type gets its
        ' display text from SearchEntryEncoder, built from the type, the current list and the
        ' condition.
        If type = Entry.EntryType.ResultSet Then
            ' No need for decoding with rst name
            newEty = Manager.AddEntry(cond, cond, type)
        Else
            newEty = Manager.AddEntry(cond, SearchEntryEncoder.GetText(type, HistoryList, cond), type)
        End If

        Dim newEtyVM As New HistoryEntryViewModel(newEty)
        ' Indices continue from the current maximum: with indices 1, 2 and 5 the new entry gets 6,
        ' and with an empty list it gets 1.
        newEtyVM.InitializeIdx(GetMaxIdx() + 1)
        _historyList.Add(newEtyVM)

        Return newEty

    End Function


    Private Function GetMaxIdx() As Long

        ' Starting at 0 means a list whose indices are all zero or below also yields 0.
        Dim result As Long = 0
        For Each theEty In _historyList
            If theEty.Idx > result Then result = theEty.Idx
        Next

        Return result

    End Function


    ''' <summary>
    ''' TaskProject and ResearchTask both map to Task, while Regular, SuperAdmin and any unlisted
    ''' mode map to None.
    ''' </summary>
    Public Sub Update()

        If Login.StartMode = InavStartType.TaskProject OrElse Login.StartMode = InavStartType.ResearchTask Then
            _filter = FilterType.Task
        ElseIf Login.StartMode = InavStartType.Process Then
            _filter = FilterType.Process
        ElseIf Login.StartMode = InavStartType.Project Then
            _filter = FilterType.Project
        ElseIf Login.StartMode = InavStartType.Regular OrElse Login.StartMode = InavStartType.SuperAdmin Then
            _filter = FilterType.None
        Else
            _filter = FilterType.None
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the active user's license flag.
    ''' </summary>
    Public ReadOnly Property SessionsAllowed() As Boolean
        Get
            If Login.ActiveUser.License.SessionsAllowed Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Sub DeleteSelected()
        Dim selectedItems = GetSelectedEntries()
        Dim list As New List(Of Base)
        ' Loops over the separate collection from GetSelectedEntries, so removing items from
        ' HistoryList does not disturb the loop, and then deletes all the models in one Manager
        ' call.
        For Each ety In selectedItems
            HistoryList.Remove(ety)
            list.Add(ety.Model)
        Next

        Manager.DeleteEntries(list)
    End Sub

    Private Sub DeleteAll()
        ' Clears the session object and the view list directly instead of going through
        ' Manager.DeleteEntries.
        If _session IsNot Nothing Then _session.Clear()
        HistoryList.Clear()
    End Sub

End Class
End Namespace
