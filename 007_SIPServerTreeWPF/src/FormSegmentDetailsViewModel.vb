' Backs the segment details dialog. The constructor loads the segment's users and filters
' synchronously, then fetches notification settings and the saved-search list on two background
' threads; the search results are handed back to the UI thread. Property setters and the segment
' model's PropertyChanged handler record short change keys in _changeList through AddChange.
' AddChange ignores duplicates and anything arriving while _noChng is set. On OK, UploadToServer
' reads those keys to decide which server calls to make: a segment-level update, a notification
' update and per-user observation updates. The owning view must set ActionClose before any command
' closes the dialog, and it reads RetValue afterwards.
Option Strict Off

Imports System.Collections.Generic
Imports System.Windows.Input
Imports VelneZa
Imports WPFCommon
Imports SIPServerTreeWPF.SearchModule
Imports Common.Diagnostics
Imports Common.Dialogs

Public Class FormSegmentDetailsViewModel
    Inherits BaseViewModel

    Public Enum ReturnValue
        Ok
        Cancel
    End Enum

    Public Event OpenSearchEvent(ByVal ety As IxsaLix.Types.Search.Object)

    ''' <summary>
    ''' While True, AddChange records nothing. It is raised only while UpdateDropDownSearch rebuilds
    ''' the search combo.
    ''' </summary>
    Private _noChng As Boolean = False

    Private _isProcessVersion As Boolean = False

    ''' <summary>
    ''' Stays False until the background notification read succeeds. Until then, notification
    ''' changes from the model are not recorded as "ntfy" and do not update SendMailText.
    ''' </summary>
    Private _notifyInitDone As Boolean = False

    ''' <summary>
    ''' Stays Cancel unless Command_Ok passes its name check, so closing by any other path reports
    ''' Cancel.
    ''' </summary>
    Private _retValue As ReturnValue = ReturnValue.Cancel
    Private _filterList As Dictionary(Of Int32, String) = New Dictionary(Of Int32, String)
    Private _srchList As Dictionary(Of Int32, IxsaLix.Types.Search.Object) = New Dictionary(Of Int32, IxsaLix.Types.Search.Object)
    Private _changeList As New List(Of String)

    ''' <summary>
    ''' The segment must be assigned first, because GetAllUsrAndFilter reads it. That call also
    ''' fills _filterList, which InitFilterList then needs. The two threads may still be running
    ''' when the constructor returns, so their results arrive later through property notifications.
    ''' </summary>
    Public Sub New(ByVal inSgt As SegmentModel, ByVal isProcessVersion As Boolean)
        Segment = inSgt
        SendMailText = Glob4.Language(228)

        _isProcessVersion = isProcessVersion

        GetAllUsrAndFilter()
        UserList.Sort(New UserComparer)
        Me.InitFilterList()

        Dim theNotifyThread As New Threading.Thread(AddressOf Thread_InitEmailInterval)
        theNotifyThread.Name = "InitEmailInterval"
        theNotifyThread.Start()

        Dim theSearchThread As New Threading.Thread(AddressOf Thread_InitSearchList)
        theSearchThread.Name = "InitSearchList"
        theSearchThread.Start()

        ' Change keys are reset at the end so that setup work in the constructor does not count as
        ' an edit. Work done later by the background threads is gated separately.
        _changeList.Clear()
    End Sub

    Public ReadOnly Property RetValue() As ReturnValue
        Get
            Return _retValue
        End Get
    End Property

    Private WithEvents _sgt As SegmentModel

    Public Property Segment() As SegmentModel
        Get
            Return _sgt
        End Get
        Set(ByVal value As SegmentModel)
            _sgt = value
        End Set
    End Property

    Private _sendMailText As String = ""

    Public Property SendMailText() As String
        Get
            Return _sendMailText
        End Get
        Set(ByVal value As String)
            _sendMailText = value
            OnPropertyChanged("SendMailText")
        End Set
    End Property

    Private _filterListString As New List(Of String)

    Public Property FilterListString() As List(Of String)
        Get
            Return _filterListString
        End Get
        Set(ByVal value As List(Of String))
            _filterListString = value
            OnPropertyChanged("FilterListString")
        End Set
    End Property

    Private _actualFilter As String

    Public Property ActualFilter() As String
        Get
            Return _actualFilter
        End Get
        Set(ByVal value As String)
            _actualFilter = value
            ' The segment's FilterId is recomputed from the new display name, and the change is
            ' recorded under the "filter" key for UploadToServer.
            _sgt.FilterId = GetActFilterId()
            Me.AddChange("filter")
            OnPropertyChanged("ActualFilter")

        End Set
    End Property

    Private _filterUser As String

    Public Property FilterUser() As String
        Get
            Return _filterUser
        End Get
        Set(ByVal value As String)
            _filterUser = value
            OnPropertyChanged("FilterUser")
            ' The typed text re-filters the user list immediately. See ApplyUserFilter for how
            ' matching works.
            Me.ApplyUserFilter(value)
        End Set
    End Property

    Private _usrLst As New List(Of User)

    Public Property UserList() As List(Of User)
        Get
            Return _usrLst
        End Get
        Set(ByVal value As List(Of User))
            _usrLst = value
            OnPropertyChanged("UserList")
        End Set
    End Property

    Private _actualSearch As Search

    Public Property ActualSearch() As Search
        Get
            Return _actualSearch
        End Get
        Set(ByVal value As Search)
            _actualSearch = value
            ' Writes the chosen search id straight into the segment model and marks the search as
            ' changed. The value is dereferenced without a check.
            _sgt.SearchId = value.SearchId
            Me.AddChange("srch")
            OnPropertyChanged("ActualSearch")
        End Set
    End Property

    Private _cboSearchList As New List(Of Search)

    Public Property ComboSearchList() As List(Of Search)
        Get
            Return _cboSearchList
        End Get
        Set(ByVal value As List(Of Search))
            _cboSearchList = value
            OnPropertyChanged("ComboSearchList")
        End Set
    End Property

    Private _sgtEmailNotifyPossible As Boolean = True

    Public Property SegmentEmailNotifyPossible() As Boolean
        Get
            Return _sgtEmailNotifyPossible
        End Get
        Set(ByVal value As Boolean)
            _sgtEmailNotifyPossible = value
            OnPropertyChanged("SegmentEmailNotifyPossible")
        End Set
    End Property


    ''' <summary>
    ''' Hidden for a standard license, and for segments the model reports as memory based. Visible
    ''' otherwise.
    ''' </summary>
    Public ReadOnly Property ObserveVisible As Boolean
        Get
            If VelneZa.User.Login.ActiveUser.License.IsStandard Then
                Return False

            ElseIf Me._sgt.IsMemBased Then
                Return False
            Else
                Return True

            End If
        End Get
    End Property


    Public ReadOnly Property AllowedToChange As Boolean
        Get
            ' Relies on the ordering of SegmentPermissionType: Write and any higher level allow
            ' editing.
            Return Me._sgt.Pms >= SegmentPermissionType.Write
        End Get
    End Property

    Public ReadOnly Property SearchAllowedToChange As Boolean
        Get
            ' Editing the search additionally requires a professional or premium license on top of
            ' write permission.
            Return Me.AllowedToChange AndAlso (VelneZa.User.Login.ActiveUser.License.IsProfessional OrElse _
                                  VelneZa.User.Login.ActiveUser.License.IsPremium)
        End Get
    End Property

    Public ReadOnly Property ProcessVisibility() As System.Windows.Visibility
        Get
            If _isProcessVersion Then
                Return Windows.Visibility.Collapsed
            Else
                Return Windows.Visibility.Visible
            End If
        End Get
    End Property

    Private _commandOpenLinkBrowser As ICommand
    Private _commandOpenSearchCommand As ICommand
    Private _commandDeselectAll As ICommand
    Private _commandShowFilter As ICommand
    Private _commandShowSearchList As ICommand
    Private _commandCancel As ICommand
    Private _commandOk As ICommand
    Private _commandHelp As ICommand

    Public ReadOnly Property LinkBrowserCommand() As ICommand
        Get
            If _commandOpenLinkBrowser Is Nothing Then
                _commandOpenLinkBrowser = New RelayCommand(AddressOf Command_OpenLinkbrowser)
            End If
            Return _commandOpenLinkBrowser
        End Get
    End Property

    Public ReadOnly Property CommandOpenSearch() As ICommand
        Get
            If _commandOpenSearchCommand Is Nothing Then
                _commandOpenSearchCommand = New RelayCommand(AddressOf Command_OpenSearch)
            End If
            Return _commandOpenSearchCommand
        End Get
    End Property

    Public ReadOnly Property CommandDeselectAll() As ICommand
        Get
            If _commandDeselectAll Is Nothing Then
                _commandDeselectAll = New RelayCommand(AddressOf Command_DeselectAll)
            End If
            Return _commandDeselectAll
        End Get
    End Property

    Public ReadOnly Property CommandShowFilter() As ICommand
        Get
            If _commandShowFilter Is Nothing Then
                _commandShowFilter = New RelayCommand(AddressOf Command_ShowFilter)
            End If
            Return _commandShowFilter
        End Get
    End Property

    Public ReadOnly Property CommandShowSearchList() As ICommand
        Get
            If _commandShowSearchList Is Nothing Then
                _commandShowSearchList = New RelayCommand(AddressOf Command_ShowSearchList)
            End If
            Return _commandShowSearchList
        End Get
    End Property

    Public ReadOnly Property CommandCancel() As ICommand
        Get
            If _commandCancel Is Nothing Then
                _commandCancel = New RelayCommand(AddressOf Command_Close)
            End If
            Return _commandCancel
        End Get
    End Property

    Public ReadOnly Property CommandOk() As ICommand
        Get
            If _commandOk Is Nothing Then
                _commandOk = New RelayCommand(AddressOf Command_Ok)
            End If
            Return _commandOk
        End Get
    End Property


    Public ReadOnly Property CommandHelp() As ICommand
        Get
            If _commandHelp Is Nothing Then
                _commandHelp = New RelayCommand(AddressOf Command_Help)
            End If
            Return _commandHelp
        End Get
    End Property

    Private _actionClose As Action

    Public Property ActionClose() As Action
        Get
            Return _actionClose
        End Get
        Set(ByVal value As Action)
            _actionClose = value
        End Set
    End Property

    ''' <summary>
    ''' Asks the segment for its users and fills _filterList with id-to-name filter pairs as a side
    ''' effect. Each returned user is wrapped in a User view object. Failures are reported, leaving
    ''' the lists empty or partial.
    ''' </summary>
    Private Sub GetAllUsrAndFilter()
        Try
            Dim usrLst = Me._sgt.GetFilterAndUser(Me._filterList, 0)

            For Each usr In usrLst
                Dim u = New User
                u.FromIxsaLixUser(usr)
                _usrLst.Add(u)
            Next

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Display names are added in dictionary key order. The current filter is then set through the
    ''' field rather than the property, so no "filter" change is recorded and FilterId is not
    ''' rewritten. If FilterId is not a key, the lookup throws, the error is reported, and
    ''' ActualFilter stays unset.
    ''' </summary>
    Private Sub InitFilterList()
        For n As Int32 = 0 To _filterList.Count - 1
            FilterListString.Add(_filterList(_filterList.Keys(n)))
        Next

        Try
            _actualFilter = _filterList.Item(CInt(_sgt.FilterId))
            OnPropertyChanged("ActualFilter")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Does a reverse lookup from display name to id; the first key whose name matches is returned.
    ''' Key -1 is mapped to 0, and no match also yields 0. Example: with {-1:"A", 5:"B"}, "A"
    ''' returns 0, "B" returns 5 and "C" returns 0.
    ''' </summary>
    Private Function GetActFilterId() As Int64
        'Return the id of the spezified filter name.
        Dim erg As Int64
        Dim fid As Int64 = 0

        For n As Int32 = 0 To _filterList.Count - 1
            If _filterList(_filterList.Keys(n)) = Me.ActualFilter Then
                fid = _filterList.Keys(n)
                If fid = -1 Then fid = 0
                erg = fid
                Return erg
            End If
        Next

        erg = fid
        Return erg
    End Function

    ''' <summary>
    ''' Matching is case-insensitive substring search over name, first name, surname and email, each
    ''' trimmed. A user stays visible if any field contains the text. Empty text shows every user.
    ''' </summary>
    Private Sub ApplyUserFilter(ByVal val As String)
        val = val.ToLower()

        If val.Length = 0 Then
            For Each usr In _usrLst
                usr.IsVisible = Windows.Visibility.Visible
            Next
        Else
            For Each usr In _usrLst
                Dim cols = New String() {usr.Name, usr.PreName, usr.SurName, usr.Email}
                Dim cid = Windows.Visibility.Collapsed

                For Each t In cols
                    Dim ts = t.Trim().ToLower()

                    If ts.Contains(val) Then
                        cid = Windows.Visibility.Visible
                        Exit For
                    End If
                Next

                usr.IsVisible = cid
            Next
        End If
    End Sub

    ''' <summary>
    ''' this is the Thread start point
    ''' it reads the email config and calls the init setttings 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Thread_InitEmailInterval()
        Try
            Dim isChecked As Boolean = True
            ' Runs on a background thread, so the properties set here raise change notifications
            ' from that thread. When the read fails, nothing is changed and change recording for
            ' notifications stays off.
            If _sgt.GetServerSegmentNotify(VelneZa.User.Login.ActiveUser.Id, isChecked) Then
                SegmentEmailNotifyPossible = isChecked
                ' A UserDefault interval is turned into Instant here, before _notifyInitDone is
                ' set. If the model raises a change for this, it is not counted as a user edit.
                If _sgt.EmailNotificationInterval = NotifyInterval.UserDefault Then
                    _sgt.EmailNotificationInterval = NotifyInterval.Instant
                End If

                If _sgt.EmailNotificationInterval = NotifyInterval.Instant Then
                    SendMailText = Glob4.Language(228)
                Else
                    ' For any interval other than Instant, the localized text has a word replaced
                    ' to suit the interval wording.
                    SendMailText = Glob4.Language(228).Replace("jede", "jeden")
                End If

                _notifyInitDone = True
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the model's change handler. Before initialization finishes it does nothing, so
    ''' the label and change list are left alone.
    ''' </summary>
    Private Sub EmailIntervalChanged()
        If _notifyInitDone Then
            Me.AddChange("ntfy")

            If _sgt.EmailNotificationInterval = NotifyInterval.Instant Then
                SendMailText = Glob4.Language(228)
            Else
                SendMailText = Glob4.Language(228).Replace("jede", "jeden")
            End If
        End If
    End Sub

    Private Sub Thread_InitSearchList()
        Try
            Me.GetSearchList()

            ' The combo list is built on the UI thread through the dispatcher, because it replaces
            ' a bound collection. Fetching the searches stays on this background thread.
            System.Windows.Application.Current.Dispatcher.Invoke(New Action(AddressOf Me.UpdateDropDownSearch))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub GetSearchList()
        Dim gSrch = GlobalSearch.GlobalSearch_Itf.Instance
        gSrch.Init(VelneZa.User.Login.ActiveUser.Id)
        ' A Nothing result is replaced by an empty dictionary, so later code can loop over
        ' _srchList.Values without a null check.
        Me._srchList = gSrch.OpenSearchList6("")
        If Me._srchList Is Nothing Then Me._srchList = New Dictionary(Of Int32, IxsaLix.Types.Search.Object)
    End Sub

    ''' <summary>
    ''' Builds a new list starting with a "&lt;None&gt;" entry with id 0, which also serves as the
    ''' default selection. The segment's current search replaces that default if it is found; the
    ''' last match wins. The selection is set through the field, so no "srch" change is recorded.
    ''' </summary>
    Private Sub UpdateDropDownSearch()
        _noChng = True
        Dim tmp As New List(Of Search)

        Dim n As New Search()
        n.SearchName = "<None>"
        n.SearchId = 0
        tmp.Add(n)
        _actualSearch = n

        For Each v In _srchList.Values
            n = New Search()
            n.SearchName = v.name
            n.SearchId = v.id
            tmp.Add(n)

            If n.SearchId = _sgt.SearchId Then
                _actualSearch = n
            End If
        Next
        _noChng = False

        ComboSearchList = tmp
        OnPropertyChanged("ActualSearch")

    End Sub

    Private Sub Command_OpenSearch()
        ' Id 0 is the "<None>" entry, so there is nothing to open.
        If ActualSearch Is Nothing OrElse ActualSearch.SearchId = 0 Then Return

        For Each v In _srchList.Values
            If v.id = Me.ActualSearch.SearchId Then
                RaiseEvent OpenSearchEvent(v)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears the observation flag of every user in one step and records a single "famObs" change.
    ''' </summary>
    Private Sub Command_DeselectAll()
        For Each u In UserList
            u.FamObsActive = False
        Next

        Me.AddChange("famObs")
    End Sub

    Private Sub Command_ShowFilter()
        Try
            ' Opens a web page with the default handler, passing the UI language in lowercase and
            ' the active user name as query values. Failures are reported and also shown in a
            ' message box.
            Process.Start("https://www.portal-host.example/index.aspx?lang=" & _
                          INavOptions.InavUserIni.Instance.Language.ToLower() & _
                          "&ab=an&action=ObsOver&user=" & VelneZa.User.Login.ActiveUser.Name)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the search picker as a modal dialog, pre-selected on the current search id. On OK, the
    ''' segment's search id is updated and the matching combo entry is assigned through
    ''' ActualSearch, which also records "srch". If no combo entry matches, the combo keeps its old
    ''' selection.
    ''' </summary>
    Private Sub Command_ShowSearchList()
        If ActualSearch Is Nothing Then Exit Sub
        Dim frm As New FormSegmentSearch
        Dim vm As New FormSegmentSearchModelView(_srchList, ActualSearch.SearchId)

        vm.CloseAction = AddressOf frm.Close
        frm.DataContext = vm
        frm.ShowDialog()

        If vm.ActualSearch IsNot Nothing And vm.meIsOK Then
            _sgt.SearchId = vm.ActualSearch.SearchId

            For Each srch In _cboSearchList
                If srch.SearchId = _sgt.SearchId Then
                    ActualSearch = srch
                End If
            Next

            AddChange("srch")
        End If
    End Sub

    Private Sub Command_Help()
        HelpLink.OpenHelp("G_Lnk_Help_SgtObs_")
    End Sub

    ''' <summary>
    ''' A name containing '#' is rejected and the dialog stays open with RetValue still Cancel.
    ''' Otherwise the changes are uploaded and the dialog is closed.
    ''' </summary>
    Private Sub Command_Ok()

        ' is name containing #
        If Me.Segment.Name.Contains("#") Then
            SipDialog.Show(Glob4.Language(7145), "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
            Return
        End If

        _retValue = ReturnValue.Ok
        UploadToServer()
        Command_Close()
    End Sub

    Private Sub Command_Close()
        ' ActionClose must be assigned by the owning view before any close or OK command can run.
        _actionClose.Invoke()
    End Sub

    ''' <summary>
    ''' Maps model property names to change keys. Enabled and interval changes count only after
    ''' notification initialization has finished, and a change to IsCriticalSearch counts as a
    ''' search change.
    ''' </summary>
    Private Sub ServerSegment_Changed(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _sgt.PropertyChanged
        If e.PropertyName = "EmailNotificationEnabled" Then
            If _notifyInitDone Then Me.AddChange("ntfy")

        ElseIf e.PropertyName = "EmailNotificationInterval" Then
            Me.EmailIntervalChanged()

        ElseIf e.PropertyName = "Name" Then
            Me.AddChange("tit")

        ElseIf e.PropertyName = "Description" Then
            Me.AddChange("dsc")

        ElseIf e.PropertyName = "IsCriticalSearch" Then
            Me.AddChange("srch")
        End If
    End Sub

    ''' <summary>
    ''' Each key is stored at most once, so repeated edits to the same field are recorded once.
    ''' </summary>
    Private Sub AddChange(ByVal nme As String)
        If Not _noChng Then
            If Not _changeList.Contains(nme) Then
                _changeList.Add(nme)
            End If
        End If
    End Sub

    Private Sub UploadToServer()
        For Each usr In _usrLst
            ' Per-user observation edits are folded into the change list here, before the flags
            ' below are computed.
            If usr.IsFamObsChanged Then Me.AddChange("famObs")
        Next

        Dim err As String = ""

        Dim tit = _changeList.Contains("tit")
        Dim txt = _changeList.Contains("dsc") Or _changeList.Contains("cmt")
        Dim src = _changeList.Contains("srch")
        Dim flt = _changeList.Contains("filter")

        ' The segment-level update is skipped when observation changes exist but title, text and
        ' search do not; the per-user calls then carry the other values. Example: "filter" alone
        ' makes the call. "filter" plus "famObs" skips it, and the filter id is sent with each
        ' per-user call instead.
        If (tit Or txt Or src Or flt) AndAlso Not (_changeList.Contains("famObs") And Not tit And Not txt And Not src) Then

            ' The search id sent is the current combo selection, falling back to the segment's own
            ' value when there is none.
            If GlobSegmentTree.SetSegmentDetails(_sgt.Id, False, tit, txt, True, src, False, _sgt.Name, False, _sgt.Comment, _sgt.Description, Me.GetActFilterId(), If(Me.ActualSearch Is Nothing, _sgt.SearchId, Me.ActualSearch.SearchId), Me.Segment.IsCriticalSearch, 0, err) Then
                _sgt.IsObservated = False
            End If
        End If

        If _changeList.Contains("ntfy") Then _sgt.SetServerSegmentNotify(VelneZa.User.Login.ActiveUser.Id)

        If _changeList.Contains("famObs") Then
            ' Above 10000 families, the pending per-user changes are discarded without any server
            ' call and the segment is marked as not observed.
            If _sgt.Count > 10000 Then
                MsgBox("The maximum number of observed patent families is limited to " & 10000 & " per user!", MsgBoxStyle.Information)
                For Each usr In _usrLst
                    If usr.SomethingChanged Then
                        usr.SomethingChanged = False
                    End If
                Next
                _sgt.IsObservated = False
            Else
                For Each usr In _usrLst
                    If usr.SomethingChanged Then
                        ' One server call is made for each user whose flags changed. A failure
                        ' shows the returned error text for that user, and the user's changed flag
                        ' is cleared either way.
                        If Not GlobSegmentTree.SetSegmentDetails(_sgt.Id, True, tit, txt, False, src, usr.FamObsActive, _sgt.Name, usr.FamObsMailActive, _sgt.Comment, _sgt.Description, Me.GetActFilterId(), If(Me.ActualSearch Is Nothing, _sgt.SearchId, Me.ActualSearch.SearchId), Me.Segment.IsCriticalSearch, usr.Id, err) Then
                            Dim inDia = New Common.Forms.DialogBox()
                            Dim but = New Windows.Forms.Control() {inDia.Buttons.OK}
                            inDia.ShowDialog(vbCrLf & "failed to create observation" & vbCrLf & "user: " & usr.Name & vbCrLf & "error: " & err, "", but)
                        End If
                        usr.SomethingChanged = False
                    End If
                Next
                ' The observed state is recomputed from the users: it is True if at least one user
                ' has observation active.
                _sgt.IsObservated = False
                For Each usr In _usrLst
                    If usr.FamObsActive Then _sgt.IsObservated = True
                Next
            End If

        End If
    End Sub

    Private Sub Command_OpenLinkbrowser()
        Dim linkAPI = New SegmentLinkBrowser.Itf()
        Dim cntLinks = linkAPI.StartLinkBrowser(New SegmentLinkBrowser.ViewModeling.SegmentLinkBrowserViewModel(Me.Segment.Id, VelneZa.User.Login.ActiveUser.Id))

        ' The segment's link flag follows the link count returned by the link browser: any
        ' positive count sets it, and zero or less clears it.
        If cntLinks > 0 Then
            Me.Segment.HasSegmentLink = True
        Else
            Me.Segment.HasSegmentLink = False
        End If
    End Sub
End Class
