' A patent detail window sets itself up and then shows one document at a time from events raised
' by a global view handler and by its own full-text handler. The constructor and Load apply
' styles, translations and license-dependent visibility, and Load subscribes the full-text
' handler. UpdateView resets per-document state, stores the document and member ids under a lock
' and reloads pictures, keywords and additional fields. ViewHandler_ViewEvent routes each event
' type to a setter, and some of those setters read the stored ids. When the user closes the
' window, closing is cancelled so the same instance can be shown again.
Imports System.IO
Imports InavBasics
Imports RentaRia
Imports IPCSelect
Imports LngSelect
Imports SearchArea
Imports SIP.Core
Imports VelneZa
Imports VelneZa.Tasks
Imports WordExport
Imports VelneZa.DocStats
Imports Common
Imports Common.Controls
Imports DownloadArea.Docdetailview

Partial Public Class FormPatentView
    Inherits InavBaseForm

    ''' <summary>
    ''' Runs after the base call so that Visible already holds its new value, and split settings are
    ''' reloaded only when the form becomes visible, not when it is hidden.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)

        If Not Me.DesignMode AndAlso Me.Visible Then
            LoadSplitSettings()
        End If
    End Sub

#Region "   Properties and Varaibles, constructor"


    ''' <summary>
    ''' These read-only properties return the form's own control and collection instances, so
    ''' callers work on the live objects the form displays.
    ''' </summary>
    Public ReadOnly Property MultipageImage As Common.Controls.MultipageImage
        Get
            Return picImage
        End Get
    End Property

    ''' <summary>
    ''' Holds the member id stored by the last UpdateView call and stays 0 until a document has been
    ''' shown.
    ''' </summary>
    Public ReadOnly Property MemId As Integer
        Get
            Return meMemId
        End Get
    End Property

    Public ReadOnly Property MosaicView As Common.Controls.MosaicView
        Get
            Return picMosaic
        End Get
    End Property

    Public ReadOnly Property FullText As FullTextInfo
        Get
            Return meFullText
        End Get
    End Property

    Public ReadOnly Property Family As Dictionary(Of Long, VelneZa.SipPatentMember)
        Get
            Return meFamily
        End Get
    End Property

    Public ReadOnly Property ClickHandler As InavBasics.Threading.MultipleCallHandler
        Get
            Return meClickHandler
        End Get
    End Property

    Private _zoomFactor As Single = 0
    Private meUpldOptLockObj As New Object
    Private ImageLockObj As New Object
    Private breakup As Boolean = False
    Private meFamily As Dictionary(Of Long, VelneZa.SipPatentMember) = New Dictionary(Of Long, VelneZa.SipPatentMember)

    ''' <summary>
    ''' UpdateView writes these three fields together inside SyncLock Me. meDocId then selects the
    ''' first-page request in the SetAllImages event and the additional-field values, and
    ''' meScrollPos returns to 0 for each new document.
    ''' </summary>
    Private meDocId As Integer = 0
    Private meMemId As Integer = 0
    Private meScrollPos As Integer = 0

    ''' <summary>
    ''' Maps a column to its last sort direction; SetSortOrderSettings copies a direction only when
    ''' the last sorted column has an entry here.
    ''' </summary>
    Private mSortOrder As Dictionary(Of Integer, SortOrder) = New Dictionary(Of Integer, SortOrder)
    Private meFullText As FullTextInfo = New FullTextInfo

    Private WithEvents btnShowAllImgBtn As Common.Controls.SipToolStripButtonControl = Nothing
    Private WithEvents m_pdfDownload As ImageDownload

    Private WithEvents citTree As SIPCitationTree.CitationTree_Itf = New SIPCitationTree.CitationTree_Itf

    Private meClickHandler As New InavBasics.Threading.MultipleCallHandler
    Private meBottomBarInitDone As Boolean = False

    Private m_StatusDict As Dictionary(Of Integer, VelneZa.Evaluation.Status.Model) = New Dictionary(Of Integer, VelneZa.Evaluation.Status.Model)
    Private m_AddFldChanged As Boolean = False
    Private m_DocStatCommentChanged As Boolean = False

    Private meLastSortCol As Column = Column.Doc

    ''' <summary>
    ''' Starts True, and Load keeps it True while it builds the controls, then clears it just before
    ''' AdaptCommentArea moves the comment splitter.
    ''' </summary>
    Private _noSplitSave As Boolean = True

    'Language dictionary
    Private ReadOnly _languages As New Dictionary(Of Long, String)
    ''' <summary>
    ''' Created in the constructor and given a 700 ms interval in Load; each tick toggles the info
    ''' icon between its normal and lightened look.
    ''' </summary>
    Private WithEvents _fadingTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Records which of the two icon states is showing so the next tick switches to the other one.
    ''' </summary>
    Private _taskCmtInfoIsFaded As Boolean = False

    Private _bAddFieldsVisible As Boolean = False

    Private _Tooltip1 As New ToolTip

    ''' <summary>
    ''' Designer components exist only after InitializeComponent, so the styling and button
    ''' visibility below must come after it.
    ''' </summary>
    Public Sub New()
        AddClickHandlers(Me)
        ' This call is required by the designer.
        InitializeComponent()

        _fadingTimer = New System.Windows.Forms.Timer

        ' The smallest main split width is the minimum form width less the left margin on both
        ' sides, e.g. 800 - 2 * 3 = 794.
        _Min_SplitMainWidth = (MinimumSize.Width - 2 * Me.Margin.Left)

        ImplementStyle()

        ' These global options set the first visibility of both buttons; Load may still hide
        ' btnDocComment for the license or network.
        btnDocComment.Visible = INavOptions.ExtendedInterface.AllowCommentFeature
        btnShowAddFld.Visible = INavOptions.ExtendedInterface.AllowAddFieldsFeature
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Load calls this after the Init steps, so every label, menu entry and tooltip receives text
    ''' in the current language.
    ''' </summary>
    Public Sub Translate()
        Me.Text = LngSelect.My.Resources.strings.detailView

        lstIpc.FlatStyle = FlatStyle.Flat
        lstIpc.FlatStyle = FlatStyle.Popup

        ' lblFiled und lblBasis schreiben sich
        ' in der Designansicht nicht richtig
        lblFiled.Text = LngSelect.ExtendedInterface.Filed & ":"
        ToolStripLabelFiled.Text = LngSelect.ExtendedInterface.Filed & ":"
        lblIpc.Text = "IPC/CPC:"
        ' FirstCharUp capitalises only the first letter, so "published" becomes "Published" and
        ' the rest is kept as it is.
        lblPub.Text = FirstCharUp(LngSelect.ExtendedInterface.Published) & ":"
        lblApplicant.Text = LngSelect.ExtendedInterface.Applicant & ":"
        lblInventor.Text = LngSelect.ExtendedInterface.Inventor & ":"
        lblOpposition.Text = LngSelect.ExtendedInterface.Opposition & ":"

        ViewToolStripMenuItem.Text = LngSelect.My.Resources.strings.view
        ToolsToolStripMenuItem.Text = LngSelect.My.Resources.strings.tools
        btnReadNotRel.Text = LngSelect.ExtendedInterface.UnRead

        txtDocCmt.GreyedText = LngSelect.ExtendedInterface.Comment

        btnSgtAssign.Text = LngSelect.My.Resources.strings.AssignPatent
        btnWorkFlowHistory.Text = LngSelect.My.Resources.strings.WorkFlowHistory
        btnUp.Text = LngSelect.My.Resources.strings.Previous
        btnDown.Text = LngSelect.My.Resources.strings.Next

        _Tooltip1.SetToolTip(btnDocComment, LngSelect.My.Resources.strings.commentHistory & "/" & LngSelect.My.Resources.strings.additionalFields)
        _Tooltip1.SetToolTip(btnHLMenu, LngSelect.My.Resources.strings.editHighlightingScheme)
        _Tooltip1.SetToolTip(btnKeywordsMenu, LngSelect.My.Resources.strings.wordStatistic)
        _Tooltip1.SetToolTip(btnFTLG, LngSelect.My.Resources.strings.fullTextDownload)
        btnShowAddFld.Text = LngSelect.My.Resources.strings.DocumentComment
        lblAddFldTab.Text = LocalisationDb.GetLng(1582) & ":"
        lblAddFldTab.Font = New Font(lblAddFldTab.Font, FontStyle.Bold)
        lblDocCmtStat.Text = LocalisationDb.GetLng(2533) & ":"
        lblDocCmtStat.Font = New Font(lblDocCmtStat.Font, FontStyle.Bold)
        btnSaveAddFld.Text = LngSelect.My.Resources.strings.save
        btnCnclAddFld.Text = LngSelect.My.Resources.strings.cancel
    End Sub

    ''' <summary>
    ''' A regular-weight font is built from the form's font family and size and applied to both
    ''' toolstrips and to the form's combo boxes.
    ''' </summary>
    Private Sub ImplementStyle()
        Dim regularFont As Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Regular)
        ImplementStyleSettings(Me.ToolStrip1.Items, regularFont)
        ImplementStyleSettings(Me.ToolStrip2.Items, regularFont)

        Dim iconSize As New Size(32, 32)
        ' When ToolStrip2 scales its images to 32x32, ToolStrip1 takes the size of the
        ' btnShowAddFld image, e.g. 24x24; otherwise ToolStrip1 keeps its scaling.
        If Me.ToolStrip2.ImageScalingSize.Equals(iconSize) Then
            Me.ToolStrip1.ImageScalingSize = Me.btnShowAddFld.Image.Size
        End If

        ' Only controls placed directly on the form are visited, because the ControlCollection
        ' overload does not recurse, so combo boxes inside panels keep their style.
        ImplementStyleSettings(Me.Controls, regularFont)
    End Sub

    ''' <summary>
    ''' Menu items are handled recursively through their drop-down items, so submenus of any depth
    ''' get the font. Items of any type not tested below keep their font.
    ''' </summary>
    Private Sub ImplementStyleSettings(ByVal tsItems As ToolStripItemCollection, ByVal fnt As Font)
        For Each item As ToolStripItem In tsItems
            If TypeOf item Is ToolStripMenuItem Then
                Dim myItem As ToolStripMenuItem = CType(item, ToolStripMenuItem)
                ImplementItemStyle(myItem, fnt)
                If myItem.HasDropDownItems Then
                    ImplementStyleSettings(myItem.DropDownItems, fnt)
                End If

            ElseIf TypeOf item Is ToolStripButton Then
                Dim myItem As ToolStripButton = CType(item, ToolStripButton)
                ImplementItemStyle(myItem, fnt)

            ElseIf TypeOf item Is ToolStripTextBox Then
                Dim myItem As ToolStripTextBox = CType(item, ToolStripTextBox)
                ImplementItemStyle(myItem, fnt)

            ElseIf TypeOf item Is ToolStripStatusLabel Then
                Dim myItem As ToolStripStatusLabel = CType(item, ToolStripStatusLabel)
                ImplementItemStyle(myItem, fnt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only ComboBox children are restyled here; every other control type is passed over.
    ''' </summary>
    Private Sub ImplementStyleSettings(ByVal ctrls As Control.ControlCollection, ByVal fnt As Font)
        For Each ctrl As Control In ctrls
            If TypeOf ctrl Is ComboBox Then
                Dim myItem As ComboBox = CType(ctrl, ComboBox)
                ImplementItemStyle(myItem, fnt)
            End If
        Next
    End Sub

    Private Sub ImplementItemStyle(ByVal item As ToolStripItem, ByVal fnt As Font)
        ' The type test repeats the caller's filter, so only the four item kinds handled by
        ' ImplementStyleSettings ever get the font.
        If TypeOf item Is ToolStripMenuItem Or TypeOf item Is ToolStripButton Or TypeOf item Is ToolStripTextBox Or TypeOf item Is ToolStripStatusLabel Then
            item.Font = fnt
        End If
    End Sub

    Private Sub ImplementItemStyle(ByVal item As ComboBox, ByVal fnt As Font)
        ' DropDownList makes the combo box choice-only, so the user cannot type free text into it.
        item.DropDownStyle = ComboBoxStyle.DropDownList
        item.FlatStyle = FlatStyle.Popup
        item.Font = fnt
    End Sub

    ''' <summary>
    ''' When the comment feature is turned off, this hides the comment controls and shrinks the
    ''' comment area to the additional-fields part. The splitter is set to the area's height in
    ''' either case.
    ''' </summary>
    Private Sub AdaptCommentArea()
        If Not INavOptions.ExtendedInterface.AllowCommentFeature Then
            txtBoxComment.Visible = False
            cboDocCmtStat.Visible = False
            lblDocCmtStat.Visible = False
            PanelEvaluation.Visible = False
            PanelEvaluation.Height = 0
            ' The row-count check lets the third row be removed only once, so a second call does
            ' not remove another row. With a tab height of 120 and a button height of 25, the area
            ' becomes 120 + 2 * 25 = 170.
            If CommentArea.RowStyles.Count = 3 Then
                CommentArea.RowStyles.RemoveAt(2)
                CommentArea.Height = tabAddFld.Height + 2 * btnSaveAddFld.Height
                btnShowAddFld.Text = LocalisationDb.GetLng(1582)
            End If
        End If
        splitDocCmt.SplitPosition = CommentArea.Height
        tabAddFld.AdaptColumnsWidth()
    End Sub

    ''' <summary>
    ''' Steps run in order inside one Try, so if any step throws, the steps after it are skipped and
    ''' only a message box is shown.
    ''' </summary>
    Private Sub FormPatentView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            _noSplitSave = True
            Me.Controls.Add(New CommentTextBox(txtDocCmt, Me))
            Me.Icon = Icon.FromHandle(My.Resources.patentView.GetHicon())
            Me.Text = LngSelect.ExtendedInterface.DetailsView

            ' The full-text handler has to exist before the AddHandler below subscribes to its
            ' ViewEvent.
            meFullTextHandler = New FullTextHandler

            'Problem mit dem Umschalten des backcolorgetHšhe der Spalten
            Me.tabAddFld.MakeHeaderFlat = True

            SetAddFldChange(False)
            SetDocCommentStatusChanged(False)

            InitFullTextControl()
            InitAddFields()
            InitToolsMenu()

            Translate()

            txtPatentInfo.SimpleSearchEnabled = True

            ' The comment button is hidden when the license is not portable and the user has no
            ' network.
            If Not User.Login.ActiveUser.License.IsPortable AndAlso User.Login.ActiveUser.Network Is Nothing Then
                btnDocComment.Visible = False
            End If

            ' The read/not-relevant button appears only in Regular start mode, and UpdateView
            ' likewise writes those marks only in that mode.
            If User.Login.StartMode <> VelneZa.User.InavStartType.Regular Then
                btnReadNotRel.Visible = False
            End If

            If User.Login.ActiveUser.License.IsPremium Then
                btnKeywordsMenu.Visible = True
            End If

            If User.Login.ActiveUser.PlusServiceActive Then
                btnTranslation.Visible = True
                HostLoadingCircle.Visible = False
            End If

            ' Full-text handler events go to the same ViewHandler_ViewEvent as the global view
            ' handler's events.
            AddHandler Me.meFullTextHandler.ViewEvent, AddressOf Me.ViewHandler_ViewEvent
            _noSplitSave = False
            AdaptCommentArea()
            ' Assigning the image control's show-all button to a WithEvents field lets this class
            ' handle that button's events.
            btnShowAllImgBtn = Me.picImage.btnShowAllBtn
            btnShowAllImgBtn.ToolTip = LngSelect.My.Resources.strings.showAll

            _fadingTimer.Interval = 700

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick alternates between two states, so one fade-and-restore cycle takes two ticks, 1400
    ''' ms at the 700 ms interval.
    ''' </summary>
    Private Sub FadingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _fadingTimer.Tick
        Try

            If _taskCmtInfoIsFaded = True Then
                ' Restoring takes the image again from the resources, which replaces the lightened
                ' picture.
                btnTaskCmtInfo.Image = My.Resources.Info
                _taskCmtInfoIsFaded = False
            Else
                Dim img = btnTaskCmtInfo.Image
                Using g = Graphics.FromImage(img)
                    ' The pen is as wide as the image and runs diagonally from just outside the
                    ' top-left corner to the far corner. Its white has alpha 40 of 255, so the
                    ' whole icon is lightly washed over rather than hidden.
                    Using pn As New Pen(Color.FromArgb(40, 255, 255, 255), img.Width)
                        g.DrawLine(pn, -1, -1, img.Width, img.Height)
                    End Using
                    g.Save()
                End Using
                btnTaskCmtInfo.Image = img
                _taskCmtInfoIsFaded = True
            End If
            btnTaskCmtInfo.Invalidate()
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The input needs at least one character, because Substring(0, 1) on an empty string throws
    ''' and a null input throws too.
    ''' </summary>
    Private Function FirstCharUp(ByVal inStr As String) As String
        Return inStr.Substring(0, 1).ToUpper & inStr.Substring(1)
    End Function


    ''' <summary>
    ''' The text box is set up empty with the highlighting box type, and its SomethingChanged event
    ''' is routed to ReShowFullText so the full text is drawn again after changes.
    ''' </summary>
    Private Sub InitFullTextControl()

        txtPatentInfo.Init("", GetType(SIP.TextHighlighting.ShRtfBox), False)

        txtPatentInfo.ScrollBars = SipFlatTextBox.SipScrollBars.Both
        txtPatentInfo.BackColor = Color.White

        'It is released and works!!!!! When set to true the user can only scroll
        'to the beginning of the page which is further than it is supposed to be
        txtPatentInfo.AutomatikScrollManagment = False
        txtPatentInfo.DrawBorder = False

        ' The text box is cast to ShRtfBox because Init was given that type; if the type passed to
        ' Init changed, these casts would throw.
        DirectCast(txtPatentInfo.TextBox, SIP.TextHighlighting.ShRtfBox).TextFormattingEnabled = False
        AddHandler DirectCast(txtPatentInfo.TextBox, SIP.TextHighlighting.ShRtfBox).SomethingChanged, AddressOf ReShowFullText
    End Sub

#End Region

    ''' <summary>
    ''' Split settings are saved for every close reason, but only a user close is turned into
    ''' hiding; other close reasons still close the form.
    ''' </summary>
    Private Sub FormPatentView_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            SaveSplitSettings()
            ' When the user closes the window, closing is cancelled and the window is only hidden,
            ' so the same instance and its event subscriptions stay alive. The split layout is
            ' saved first, and OnVisibleChanged reads it back when the window is shown again.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                HostLoadingCircle.Visible = False
                Me.Visible = False
            End If

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Every AddHandlers call adds another subscription, so two calls without a RemoveHandlers
    ''' between them make each global event reach this form twice.
    ''' </summary>
    Public Sub RemoveHandlers()
        RemoveHandler MeGlob.Glob1.ViewHandler.ViewEvent, AddressOf Me.ViewHandler_ViewEvent
    End Sub

    Public Sub AddHandlers()
        AddHandler MeGlob.Glob1.ViewHandler.ViewEvent, AddressOf Me.ViewHandler_ViewEvent
    End Sub

    ''' <summary>
    ''' Per-document flags, the comment status and the three search buttons are reset before the new
    ''' document's data arrives, so nothing from the previous document stays active.
    ''' </summary>
    Public Sub UpdateView(ByVal vp As ViewParameter)
        Try

            SetTaskItemStatBtnChecked(False)
            SetAddFldChange(False)
            ClearDocCommentStatus()
            SetDocCommentStatusChanged(False)
            SetSearchButtonEnabled(False, btnInvToSearch)
            SetSearchButtonEnabled(False, btnAppToSearch)
            SetSearchButtonEnabled(False, btnIPCToSearch)

            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Normal
            End If

            SetHasLink(New SetHasLinkVal(False))

            ' Locking on the form keeps the id fields, the read marks, the picture reload and the
            ' keyword text consistent for one document.
            SyncLock Me
                meDocId = vp.Patent.DocId
                meMemId = vp.Patent.MemId
                meScrollPos = 0

                ' Read and not-relevant marks are only set in Regular mode, matching the button
                ' that Load hides in other modes.
                If User.Login.StartMode = VelneZa.User.InavStartType.Regular Then
                    SetReadNotRel(vp.Patent.MemId, vp.IsRead, vp.IsNotRelevant)
                End If

                ' Reload pictures
                InitBottomControls()

                ' Reload fulltext
                KeyWords.KeyWords_Itf.SetText(vp.FullTextLG, vp.Title, vp.FullTextLG, vp.Abstract, "", "", "", "")
            End SyncLock

            ' The additional fields load after the lock is released, using the meDocId just
            ' stored.
            tabAddFld.LoadAddFieldValues(meDocId)

        Catch ex As Exception
            ' Any failure in the steps above is reported in a critical message box, and the steps
            ' after the failing one do not run.
            MsgBox("Error in function UpdateView: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub



    ''' <summary>
    ''' The last sorted column is always pushed to the global handler; if no direction is recorded
    ''' for it, the handler keeps its previous direction.
    ''' </summary>
    Public Sub SetSortOrderSettings()
        MeGlob.Glob1.ViewHandler.LastSortCol = Me.meLastSortCol
        If Me.mSortOrder.ContainsKey(Me.meLastSortCol) Then
            MeGlob.Glob1.ViewHandler.LastSortDirection = Me.mSortOrder(Me.meLastSortCol)
        End If
    End Sub

    Private Sub ViewHandler_ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
        Try
            ' Events are ignored only when the form has no window handle and is not visible,
            ' because both tests must fail to return.
            If Not (IsHandleCreated() Or Visible) Then
                Return
            End If

            ' Only senders of type ViewHandler are checked against the global handler id; senders
            ' of other types pass through without this check.
            If TypeOf sender Is ViewHandler Then
                If DirectCast(sender, ViewHandler).ID <> MeGlob.Glob1.ViewHandlerID Then
                    'Wrong one
                    Return
                End If
            End If


            Select Case t

                Case EventType.TextChange
                    SetControlText(CType(v, TextChangeValue))

                Case EventType.RTFChange
                    SetRTF(CType(v, TextChangeValue))

                Case EventType.Clear
                    ClearControl(CType(v, TextChangeValue))

                Case EventType.List
                    AddListItems(CType(v, ListAddValue))

                Case EventType.DocNo
                    SetDocNo(CType(v, DocNoValue))

                Case EventType.FullText
                    SetFullText(CType(v, FullTextChangeValue))

                Case EventType.GetText
                    GetControlText(CType(v, TextChangeValue))

                Case EventType.SetImage
                    ' SetImage and MemStat are run through Invoke on the UI thread, which blocks
                    ' the calling thread until they finish; the other cases run on the thread that
                    ' raised the event.
                    Invoke(
                        Sub()
                            SetPicImagePage(CType(v, ImageChangeValue))
                        End Sub)

                Case EventType.Progress
                    ImageControlHandler.SetProg(prgImg, CType(v, ProgressValue))

                Case EventType.ActImage
                    SetActImage(CType(v, ImageChangeValue))

                Case EventType.SetPDFEnabled
                    ImageControlHandler.SetPDFEnabled(picDownloadPdf, DirectCast(v, SetPDFValue).Action)

                Case EventType.ImageAvailable
                    ImageControlHandler.SetImageAvailable(prgImg, DirectCast(v, ImageAvailableValue).IsAvailable)

                Case EventType.DocNoIco
                    SetDocNoIco(CType(v, DocNoIcoValue))

                Case EventType.SetTransStatus
                    SetTranslationStatus(CType(v, SetTransStatusValue))

                Case EventType.SetHasLink
                    SetHasLink(CType(v, SetHasLinkVal))

                Case EventType.MemStat
                    Invoke(New MethodInvoker(Sub()
                                                 ' The member id comes from the form's current
                                                 ' meMemId, not from the event value; only the two
                                                 ' flags are taken from the value.
                                                 SetMemStat(meMemId, CType(v, MemStatValue).IsRead, CType(v, MemStatValue).IsNotRel)
                                             End Sub))

                Case EventType.SetTaskItemStat
                    SetTaskItemStat(CType(v, SetTaskItemStatVal))

                Case EventType.SetAllImages
                    SetAllImages(CType(v, SetAllImagesValue).value)
                    ' When the view parameter reports no image, the first page of the current
                    ' document is requested from the image server. The first returned page whose
                    ' DocId matches is shown as page 0 with page count -1, so the total image
                    ' count stays unchanged.
                    If Not MeGlob.Glob1.ViewHandler.ViewParameter.IsImageVailable Then
                        Dim newRes As VelneZa.PatDownload.FirstPageQueryResult = VelneZa.SimpleInterface.GetImageServer().GetFirstPages({Me.meDocId})
                        Dim myImage As Byte() = Nothing
                        For Each pageImg As VelneZa.PatDownload.ImagePage In newRes.Pages
                            If pageImg.DocId = Me.meDocId Then
                                myImage = pageImg.ImageData
                                Exit For
                            End If
                        Next

                        If myImage IsNot Nothing AndAlso myImage.Length > 0 Then
                            Invoke(Sub() Me.SetPicImagePage(New ImageChangeValue(myImage, 0, -1, True)))
                        End If

                    End If
            End Select

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ' Paste new picture in image area
    Private Sub SetPicImagePage(ByVal i As ImageChangeValue)
        Try

            If i.PageCount > -1 Then
                picImage.TotalImageCount = i.PageCount
            End If

            picImage.m_bIsPictureNotAvailable = i.bIsPictureNotAvailable


            ' A ready image object is added as the same instance to both views. Raw bytes are
            ' decoded twice instead, each time from its own stream, so each view gets its own
            ' Image.
            If i.ImageObject IsNot Nothing Then
                picImage.Images.Add(i.Page, i.ImageObject)
                picMosaic.Images.Add(i.Page, i.ImageObject)
            Else

                Dim ms As MemoryStream = New MemoryStream(i.Image)
                picImage.Images.Add(i.Page, Image.FromStream(ms))
                picMosaic.Images.Add(i.Page, Image.FromStream(New MemoryStream(i.Image)))
                ' Only the byte path refreshes the bottom bar, and it uses Invoke so the refresh
                ' runs on the UI thread.
                Invoke(New MethodInvoker(Sub() pnlBottomBar.Refresh()))
            End If


            ' For page 0, both views move to position 1 when picImage holds any image; otherwise
            ' they move to 0.
            If i.Page = 0 Then
                Dim actPos As Integer = 0
                If picImage.Images.Count > 0 Then
                    actPos = 1
                End If
                picImage.SetActImagePosition(actPos, False)
                picMosaic.SetActImagePosition(actPos, False)
            End If

        Catch ex As Exception
            MsgBox("Error in thread SetPicImagePage: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Set new task item status button
    Private Sub SetTaskItemStat(ByVal s As SetTaskItemStatVal)
        meLastUsrTaskItem = s.TaskItem
        SetActualTaskItemStatus(s.TaskItem)
    End Sub

End Class
