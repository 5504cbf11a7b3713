' Shows, loads and closes one shared search dialog. Callers get the instance from Default and open
' it with Show or ShowDialog; every overload goes through DoShowDialog to INVOKE_DoShowDialog,
' which rebuilds the open/save menus, can clear the current search, and shows the form with or
' without an owner. ApplyShowSettings applies settings that depend on the user and sets initDone
' to True at the end of each show. A close by the user only hides the form so the same instance is
' reused, while any other close reason drops it. Two MainSearchManager instances, advanced and
' simple, are created once, and the advanced one starts as the active manager.
Imports LngSelect
Imports SipTextSearch
Imports IxsaLix.Search
Imports System.Windows.Forms
Imports Common.Controls
Imports IxsaLix
Imports Common.Diagnostics
Imports SearchArea.Types

Partial Public Class SearchAreaDialog
    Inherits Common.Forms.SipSimpleForm

#Region "Declarations"

#Region "Private Declarations"
    Private simpleSearchInit As Boolean = False
    Private patNoSrchInit As Boolean = False
    Private noDropDownItemSelect As Boolean = False
    Private patNoLst As New List(Of PatentNumberParser.TypePatNo)
    Private patNoSearchOptions As PatSearchOption = PatSearchOption.[Nothing]
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Lazily creates the single instance on first access; after ResetFormMain the next access
    ''' builds a new form, and the constructor runs InitializeComponent and SetSearchManager again.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As SearchAreaDialog
        Get
            If m_Default Is Nothing Then
                m_Default = New SearchAreaDialog
            End If
            Return m_Default
        End Get
    End Property
    ''' <summary>
    ''' Called when the form closes for a reason other than the user closing it, so Default never
    ''' hands out a disposed form.
    ''' </summary>
    Public Shared Sub ResetFormMain()
        m_Default = Nothing
    End Sub
    Public Property SearchManager() As MainSearchManager
        Get
            Return _SearchManager
        End Get
        Set(ByVal value As MainSearchManager)
            _SearchManager = value
        End Set
    End Property
#End Region

#Region "Public Events"
#End Region

#End Region

    Private Sub New()
        InitializeComponent()
        SetSearchManager()
    End Sub

#Region "ShowFormDialog"
    ''' <summary>
    ''' Set back to False by Me_VisibleChanged each time the form becomes visible, so an earlier OK
    ''' result never carries over to a new showing.
    ''' </summary>
    Friend IsOk As Boolean = False                                'Flag for dialogresult
    Dim SearchInResult As Boolean = False
#Region "Public functions"
    Public Overloads Sub Show(ByVal parForm As System.Windows.Forms.Form)
        DoShowDialog(parForm, False, False, False)
    End Sub
    Public Overloads Sub Show(ByVal parForm As System.Windows.Forms.Form, clearSearch As Boolean, checkPublicSegments As Boolean)
        DoShowDialog(parForm, clearSearch, False, checkPublicSegments)
    End Sub
    Public Overloads Sub ShowDialog(ByVal parForm As System.Windows.Forms.Form)
        DoShowDialog(parForm, False, True, False)
    End Sub
    Public Overloads Sub ShowDialog(ByVal parForm As System.Windows.Forms.Form, clearSearch As Boolean, checkPublicSegments As Boolean)
        DoShowDialog(parForm, clearSearch, True, checkPublicSegments)
    End Sub
#End Region

    ''' <summary>
    ''' Callers may be on any thread; when InvokeRequired is True, Invoke runs the work on the
    ''' form's UI thread and blocks until it returns, which for a modal show means until the dialog
    ''' closes.
    ''' </summary>
    Private Sub DoShowDialog(ByVal parForm As System.Windows.Forms.Form, clearSearch As Boolean, ByVal isModal As Boolean, ByVal checkPublicSegments As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(
                Sub()
                    INVOKE_DoShowDialog(parForm, clearSearch, isModal, checkPublicSegments)
                End Sub))
        Else
            INVOKE_DoShowDialog(parForm, clearSearch, isModal, checkPublicSegments)
        End If
    End Sub
    ''' <summary>
    ''' If the form is already visible, nothing is shown again, but the menus are rebuilt and
    ''' ApplyShowSettings runs.
    ''' </summary>
    Private Sub INVOKE_DoShowDialog(ByVal parForm As System.Windows.Forms.Form, clearSearch As Boolean, ByVal isModal As Boolean, ByVal checkPublicSegments As Boolean)
        ' initDone stays False while the menus and options below are set up, and becomes True once
        ' they have been applied.
        initDone = False

        InitOpenSaveButtons()
        If clearSearch Then
            SearchManager.ClearSearch()
        End If

        Dim showFormDialog As Boolean = True

        'Show Form modal
        ' No owner is passed when the window is reused (005 passes Nothing once it owns it); it
        ' is then shown with the owner it has.
        If parForm Is Nothing OrElse parForm.OwnedForms.Contains(Me) Then showFormDialog = False
        ' ShowDialog blocks until the dialog closes, so the settings are applied before the call;
        ' the ApplyShowSettings after this block then runs a second time once the modal dialog has
        ' returned.
        If Not Me.Visible Then
            If isModal Then
                ApplyShowSettings()
                If showFormDialog Then
                    MyBase.ShowDialog(parForm)
                Else
                    MyBase.ShowDialog()
                End If
            Else
                If showFormDialog Then
                    MyBase.Show(parForm)
                Else
                    MyBase.Show()
                End If
                ' A modeless Show returns at once, so the result list and the stored SearchObject
                ' are loaded after the form is on screen; a modal show does not do this here.
                InitResultList()
                OpenSearchObject(SearchObject)


            End If
        End If
        ApplyShowSettings()
    End Sub

    ''' <summary>
    ''' The public-segment search is forced on when the user's search is inactive or its validity
    ''' time has passed, for example SearchValid yesterday against DateTime.Now today. This only
    ''' sets the button to checked and never unchecks it.
    ''' </summary>
    Private Sub ApplyShowSettings()
        If Not MeGlob.Glob.User.SearchActive Or MeGlob.Glob.User.SearchValid < DateTime.Now Then
            btnPubSgtSrch.Checked = True
        End If
        ' The patent unit button appears only for TreeId 4 and is hidden for every other value.
        If MeGlob.Glob.User.TreeId = 4 Then
            btnPatentunit.Visible = True
        Else
            btnPatentunit.Visible = False
        End If
        ShowStartUpSearchTab()
        initDone = True
    End Sub

#Region "ShowWordListDialog"
#End Region

#End Region

#Region " MainFrame Events "

#Region "Form Closing"
    Private Sub FormMainDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Damit closing verhindert wird
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        Else
            ResetFormMain()
        End If
    End Sub
#End Region

#Region "Open Save Buttons"
    ''' <summary>
    ''' The menus are cleared and rebuilt on every show, so items never pile up. Each item's Name
    ''' holds the number as text, 3 for the Global entry and 5 for the File entry, and the Global
    ''' entry is preselected.
    ''' </summary>
    Private Sub InitOpenSaveButtons()

        btnSaveAs.Items.Clear()
        Dim toolItem = btnSaveAs.Items.Add(LngSelect.LocalisationDb.GetLng(1509) & " .. (Global)")
        toolItem.Name = CInt(3).ToString
        toolItem = btnSaveAs.Items.Add(LngSelect.LocalisationDb.GetLng(1509) & " .. (File)")
        toolItem.Name = CInt(5).ToString
        For Each item As System.Windows.Forms.ToolStripMenuItem In btnSaveAs.Items
            item.Image = My.Resources.disk
        Next
        btnSaveAs.SelectItem(btnSaveAs.Items(0))

        btnOpenSearch.Items.Clear()
        toolItem = btnOpenSearch.Items.Add(LngSelect.LocalisationDb.GetLng(13) & " (Global)")
        toolItem.Name = CInt(3).ToString
        toolItem = btnOpenSearch.Items.Add(LngSelect.LocalisationDb.GetLng(13) & " (File)")
        toolItem.Name = CInt(5).ToString
        For Each item As System.Windows.Forms.ToolStripMenuItem In btnOpenSearch.Items
            item.Image = My.Resources.folder_horizontal_open
        Next
        btnOpenSearch.SelectItem(btnOpenSearch.Items(0))
    End Sub

#End Region

#Region "Me_VisibleChanged"
    Private Sub Me_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Not binds more loosely than =, so this reads Not (Visible = False), which is True only
        ' when the form has just become visible.
        If Not Me.Visible = False Then
            IsOk = False
        End If
    End Sub
#End Region

#Region "Me_Load"
    ''' <summary>
    ''' Any exception is reported and shown in a message box, and the form still loads with the
    ''' steps done before the failure.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.magnifier_left.GetHicon())

            ' Does nothing when the constructor has already created both managers.
            SetSearchManager()
            SetToolsItems()
            Me.Text = "Melvovik"
            SetBtnSpace()
            SetControlsVisible()
            tMnuBg = New Common.Controls.SipControlBackGround(Me.pnlHead, SipControlBackGround.SipControlGradientSyle.doubleGradient)
            Dim placeholder As String = LngSelect.LocalisationDb.GetLng(2836)
            ' A localized label that starts with the full German word is shortened to fit on the
            ' button; other texts are used as they are.
            If placeholder.Trim.StartsWith("Öffentliche") Then
                placeholder = placeholder.Replace("Öffentliche", "Öffentl.")
            End If

            btnPublicSegment.Text = placeholder
            ' SetControlsVisible has already hidden these buttons for any TreeId of zero or below,
            ' so for TreeId 0 this repeats that result.
            If MeGlob.Glob.User.TreeId = 0 Then
                btnFamCmt.Visible = False
                btnAddFldPub.Visible = False
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#End Region

#Region "public Functions"
    Public Sub LoadSearchObject(ByVal inSObj As IxsaLix.Types.Search.Object)
        OpenSearchObject(inSObj)
    End Sub
    ''' <summary>
    ''' The object is stored as the current SearchObject even when it is Nothing, and it is passed
    ''' to the active manager in either case; only a non-Nothing object updates the public-segment
    ''' button from its searchInPublicSegments flag.
    ''' </summary>
    Private Sub OpenSearchObject(ByVal sObj As IxsaLix.Types.Search.Object)
        SearchObject = sObj
        If Not sObj Is Nothing Then
            btnPubSgtSrch.SetChecked(sObj.searchInPublicSegments, False)
        End If
        SearchManager.OpenSearch(sObj)
    End Sub

#Region " Controls Visible given by the Licence"


    ''' <summary>
    ''' A premium licence counts like a professional one, so the result-set, legal-status and
    ''' append/save controls show for either. btnResultSet is set visible first and then takes the
    ''' licence value.
    ''' </summary>
    Private Sub SetControlsVisible()
        btnLegStatEval.Visible = False
        btnIPC.Visible = True
        btnResultSet.Visible = True
        btnPublicSegment.Visible = True
        Dim prfPro As Boolean = LicenceInfo.IsProfessional
        If Not prfPro Then prfPro = LicenceInfo.IsPremium
        btnAppendResSet.Visible = prfPro
        btnShowResSetAppend.Visible = prfPro
        btnSaveResSet.Visible = prfPro
        btnShowResSetSave.Visible = prfPro
        btnResultSet.Visible = prfPro
        btnLegStat.Visible = prfPro
        Me.lblAppend.Visible = prfPro
        Me.lblSave.Visible = prfPro
        pnlPublicSegment.Visible = True
        btnFamCmt.Visible = MeGlob.Glob.User.TreeId > 0
        btnAddFldPub.Visible = MeGlob.Glob.User.TreeId > 0
        If Not MeGlob.Glob.User.SearchActive Or MeGlob.Glob.User.SearchValid < DateTime.Now Then
            btnPubSgtSrch.Checked = True
        End If
    End Sub

#End Region

    Private Sub SetToolsItems()
        btnTools.Items.Clear()
        btnTools.Items.Add(Me.btnSearchHistory)
        ' The search history entry is always added; the search report entry is added only for a
        ' professional or premium licence.
        If LicenceInfo.IsProfessional Or LicenceInfo.IsPremium Then
            btnTools.Items.Add(Me.btnSrchReport)
        End If
    End Sub

    Private Sub SetSearchManager()
        ' If either manager is missing, both are rebuilt on their panels and the advanced one
        ' becomes active. Drag and drop is turned off on the simple manager's top container.
        If searchMngrAdv Is Nothing Or searchMngrSimple Is Nothing Then
            searchMngrAdv = New MainSearchManager(Me.pnlMainSearchContainer)
            searchMngrSimple = New MainSearchManager(Me.pnlMainSearchContainerSimpleSearch)
            searchMngrSimple.TopContainer.AllowDrop = False
            SearchManager = searchMngrAdv
        End If
    End Sub
#End Region

End Class
