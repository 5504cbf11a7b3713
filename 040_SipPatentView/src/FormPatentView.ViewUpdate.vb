' Partial form class that shows one patent at a time and keeps its controls in step with events
' from a view handler. UpdateView resets the per-patent state, and ViewHandler_ViewEvent then
' dispatches each incoming event by type to a setter. Most setters hand the real work to an
' INVOKE_ or THREAD_ method run through Invoke, BeginInvoke or DoInvoke, so events raised on
' worker threads touch controls only on the UI thread. Full-text rendering is serialised by
' locking meFullTextHandler. Split settings are loaded whenever the form becomes visible and saved
' on closing, and a user close only hides the form.
Imports VelneZa
Imports VelneZa.SipPatentMember
Imports IxsaLix.Types
Imports SipImageDownload
Imports IxsaLix.Controls.Rendering
Imports System.Threading.Thread
Imports SIPCitationTree
Imports KeyNameType = IxsaLix.Types.KeyNameType
Imports IxsaLix.Controls

Partial Public Class FormPatentView
    Inherits IxsaLix.Forms.SipSimpleForm



#Region "Properties"

    ''' <summary>
    ''' Declared WithEvents so the family chart's events can be handled with Handles clauses in this
    ''' class.
    ''' </summary>
    Private WithEvents _familyChart As SIPFamilyChart.Itf

    ''' <summary>
    ''' Exposes the multipage image control so other code can work with the page images that
    ''' SetPicImagePage fills.
    ''' </summary>
    ReadOnly Property MultipageImage() As IxsaLix.Controls.MultipageImage
        Get
            Return picImage
        End Get
    End Property


    ReadOnly Property MosaicView() As IxsaLix.Controls.MosaicView
        Get
            Return picMosaic
        End Get
    End Property


    ReadOnly Property FullText() As FullTextInfo
        Get
            Return meFullText
        End Get
    End Property


    ''' <summary>
    ''' Family members keyed by a Long ID; the property hands out the dictionary itself, so callers
    ''' share it with the form.
    ''' </summary>
    ReadOnly Property Family() As Dictionary(Of Long, VelneZa.SipPatentMember)
        Get
            Return meFamily
        End Get
    End Property


    ReadOnly Property ClickHandler() As IxsaLix.Threading.MultipleCallHandler
        Get
            Return meClickHandler
        End Get
    End Property


    ReadOnly Property MemId() As Long
        Get
            Return meMemId
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Split settings are reloaded each time the form becomes visible, which pairs with the save in
    ''' FormClosing because a closed form is only hidden. The designer is skipped so no settings are
    ''' read at design time.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Not DesignMode AndAlso Visible Then
            LoadSplitSettings()
        End If
    End Sub

    ''' <summary>
    ''' Builds the controls and wires the handlers once per form instance, since later closes only
    ''' hide the form.
    ''' </summary>
    Private Sub FormPatentView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' _noSplitSave stays raised for the whole setup and is cleared only after all controls and
        ' handlers are in place.
        _noSplitSave = True

        Icon = Drawing.Icon.FromHandle(My.Resources.patentView.GetHicon)

        Text = LngSelect.ExtendedInterface.DetailsView

        meFullTextHandler = New FullTextHandler

        tabAddFld.MakeHeaderFlat = True
        tabAddFld.InitServer(DirectCast(Glob.User, KeyNameType).Id)

        SetDocCmtAddFldChange(False, True)

        InitControlText()

        InitFullTextControl()
        InitViewMenu()
        InitToolsMenu()

        txtPatentInfo.SimpleSearchEnabled = True


        ' Tests a single licence bit. If it is not set, the select button is shown, and the
        ' doc-comment button is also hidden when the user has no tree (TreeId 0).
        If (Glob.User.License And 1024) <> 1024 Then
            btnCheck.Visible = True
            If Glob.User.TreeId = 0 Then btnDocComment.Visible = False
        End If
        btnShowDocCmt.Visible = True
        If IxsaLix.LicenceInfo.IsPremium Then
            btnKeywordsMenu.Visible = True
        Else
            btnKeywordsMenu.Visible = False
        End If

        ' The loading circle ends up hidden in both branches; only the translation button depends
        ' on the plus service.
        If Glob.User.IsPlusServiceActive Then
            btnTranslation.Visible = True
            HostLoadingCircle.Visible = False
        Else
            btnTranslation.Visible = False
            HostLoadingCircle.Visible = False
        End If

        ' The full-text handler reports through the same ViewHandler_ViewEvent as the global view
        ' handler. It is not a ViewHandler, so it passes the sender ID check there.
        AddHandler meFullTextHandler.ViewEvent, AddressOf ViewHandler_ViewEvent
        AddHandler Glob.DocLinkBrowser.LinkListChanged, AddressOf DocLinkBrowser_LinkListChanged

        _noSplitSave = False

        'MultiPage picImage 
        btnShowAllImgBtn = picImage.btnShowAllBtn
        btnShowAllImgBtn.ToolTip = Glob.GetText(2561)
    End Sub

    Private Sub InitControlText()

        ViewToolStripMenuItem.Text = Glob.GetText(994)
        ToolsToolStripMenuItem.Text = Glob.GetText(1001)
        lblPub.Text = FirstCharUp(LngSelect.ExtendedInterface.Published) & ":"
        lblFiled.Text = LngSelect.ExtendedInterface.Filed & ":"
        lblApplicant.Text = LngSelect.ExtendedInterface.Applicant & ":"
        lblInventor.Text = LngSelect.ExtendedInterface.Inventor & ":"
        lblOpposition.Text = LngSelect.ExtendedInterface.Opposition & ":"
        btnCheck.Text = LngSelect.ExtendedInterface.Select
        btnRead.Text = LngSelect.ExtendedInterface.Read
        btnNotRel.Text = LngSelect.ExtendedInterface.NotRelevant
        btnUp.Text = LngSelect.ExtendedInterface.Previous
        btnDown.Text = LngSelect.ExtendedInterface.Next
    End Sub

    ''' <summary>
    ''' Upper-cases only the first character, so "published" becomes "Published". An empty string
    ''' throws, because Substring(0, 1) needs at least one character.
    ''' </summary>
    Private Function FirstCharUp(ByVal inStr As String) As String
        Return inStr.Substring(0, 1).ToUpper + inStr.Substring(1)
    End Function

    ''' <summary>
    ''' Sets up the patent text box with a highlighting RTF box as its inner control.
    ''' SomethingChanged on that box re-renders the full text through ReShowFullText.
    ''' </summary>
    Private Sub InitFullTextControl()

        txtPatentInfo.Init(String.Empty, GetType(SIP.TextHighlighting.ShRtfBox), False)

        txtPatentInfo.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        txtPatentInfo.BackColor = Drawing.Color.White
        txtPatentInfo.AutomatikScrollManagment = False
        txtPatentInfo.DrawBorder = False

        DirectCast(txtPatentInfo.TextBox, SIP.TextHighlighting.ShRtfBox).TextFormattingEnabled = False

        AddHandler DirectCast(txtPatentInfo.TextBox, SIP.TextHighlighting.ShRtfBox).SomethingChanged, AddressOf ReShowFullText
    End Sub


    Private Sub FormPatentView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSplitSettings()
        ' A close by the user is cancelled and the form is only hidden, so this instance and its
        ' handlers stay alive for the next patent. Split settings are saved first because a hidden
        ' form gets no later close event.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            HostLoadingCircle.Visible = False
            Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Paired with AddHandlers. Calling AddHandlers twice without a removal in between attaches the
    ''' handler twice, so every event would then be handled twice.
    ''' </summary>
    Public Sub RemoveHandlers()

        RemoveHandler Glob.ViewHandler.ViewEvent, AddressOf ViewHandler_ViewEvent

    End Sub


    Public Sub AddHandlers()

        AddHandler Glob.ViewHandler.ViewEvent, AddressOf ViewHandler_ViewEvent
    End Sub


    ''' <summary>
    ''' Resets the form for a newly chosen patent. Additional fields, comment text and search
    ''' buttons are cleared before the new IDs are stored, so nothing from the previous patent
    ''' remains.
    ''' </summary>
    Public Sub UpdateView(ByVal vp As ViewParameter)

        Try
            tabAddFld.Clear()
            txtDocCmt.Text = ""
            SetDocCmtBtnChecked(False)

            ' Both values of the second flag are reset, so both states handled by
            ' SetDocCmtAddFldChange start unchanged for the new document.
            SetDocCmtAddFldChange(False, True)
            SetDocCmtAddFldChange(False, False)

            btnCheck.SetChecked(vp.IsSelected, False)
            SetSearchButtonEnabled(False, Me.btnInvToSarch)
            SetSearchButtonEnabled(False, Me.btnAppToSarch)
            SetSearchButtonEnabled(False, Me.btnIPCToSarch)

            ' A minimized window is restored so the newly chosen patent is actually seen.
            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Normal
            End If

            SetHasLink(New SetHasLinkVal(False))

            ' The doc and member IDs, the reset scroll position and the read, not-relevant and
            ' comment status are set together under the form's lock. Other code that also locks Me
            ' therefore never sees IDs from two different patents.
            SyncLock Me
                meDocId = vp.Patent.DocId
                meMemId = vp.Patent.MemId
                meScrollPos = 0
                SetReadNotRel(vp.Patent.MemId, vp.IsRead, vp.IsNotRelevant)
                LoadDocCmtStat()
                KeyWords.Itf.SetText(vp.FullTextLG, vp.Title, vp.FullTextLG, vp.Abstract, "", "", "", "")
            End SyncLock

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Copies the last sort column to the global view handler. The direction is copied only if one
    ''' was recorded for that column, otherwise the handler's previous direction stays.
    ''' </summary>
    Public Sub SetSortOrderSettings()
        Glob.ViewHandler.LastSortCol = meLastSortCol
        If mSortOrder.ContainsKey(meLastSortCol) Then
            Glob.ViewHandler.LastSortDirection = mSortOrder(meLastSortCol)
        End If
    End Sub

    ''' <summary>
    ''' Central dispatcher for view events, which can arrive on worker threads. Each case casts v to
    ''' the value type that belongs to its event type, so a mismatched pair throws and is reported
    ''' by the Catch.
    ''' </summary>
    Private Sub ViewHandler_ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)

        Try
            ' Events are dropped only when the form has neither a handle nor visibility. A hidden
            ' form whose handle exists still receives updates.
            If Not (Me.IsHandleCreated Or Visible) Then
                Return
            End If

            Dim vh As ViewHandler = TryCast(sender, ViewHandler)

            ' Only events from the global view handler (ID Glob.ViewHandlerID) are processed, and
            ' other ViewHandlers are ignored. Senders that are not a ViewHandler at all, such as
            ' the full-text handler, are let through.
            If vh IsNot Nothing Then
                Select Case DirectCast(sender, ViewHandler).ID
                    Case Glob.ViewHandlerID

                    Case Else
                        Exit Sub
                End Select
            End If

            Select Case t
                Case EventType.TextChange
                    SetControlText(DirectCast(v, TextChangeValue))

                Case EventType.RTFChange
                    SetRTF(DirectCast(v, TextChangeValue))

                Case EventType.Clear
                    ClearControl(DirectCast(v, TextChangeValue))

                Case EventType.List
                    AddListItems(DirectCast(v, ListAddValue))

                Case EventType.DocNo
                    SetDocNo(DirectCast(v, DocNoValue))

                Case EventType.FullText
                    SetFullText(DirectCast(v, FullTextChangeValue))

                Case EventType.GetText
                    GetControlText(DirectCast(v, TextChangeValue))

                Case EventType.SetImage
                    ' The multipage control is filled synchronously on the UI thread. The mosaic
                    ' is updated afterwards from the caller's thread through ImageControlHandler.
                    Invoke(New System.Windows.Forms.MethodInvoker(Sub() SetPicImagePage(DirectCast(v, ImageChangeValue))))
                    ImageControlHandler.SetImagePage(picMosaic, DirectCast(v, ImageChangeValue), DirectCast(sender, ViewHandler))

                Case EventType.Progress
                    ImageControlHandler.SetProg(prgImg, DirectCast(v, ProgressValue))

                Case EventType.ActImage
                    SetActImage(DirectCast(v, ImageChangeValue))

                Case EventType.SetPDFEnabled
                    ImageControlHandler.SetPDFEnabled(picDownloadPdf, DirectCast(v, SetPDFValue).Action)

                Case EventType.ImageAvailable
                    ImageControlHandler.SetImageAvailable(prgImg, DirectCast(v, ImageAvailableValue).IsAvailable)

                Case EventType.DocNoIco
                    SetDocNoIco(DirectCast(v, DocNoIcoValue))

                Case EventType.SetTransStatus
                    SetTranslationStatus(DirectCast(v, SetTransStatusValue))

                ' Comment status events are accepted but trigger nothing here.
                Case EventType.SetDocCmtStat

                Case EventType.SetHasLink
                    SetHasLink(DirectCast(v, SetHasLinkVal))

                Case EventType.MemStat
                    ' The cast is done on the calling thread before the synchronous Invoke, so a
                    ' wrong value type fails there and is reported by the Catch.
                    Dim mv As MemStatValue = DirectCast(v, MemStatValue)
                    Invoke(New System.Windows.Forms.MethodInvoker(Sub() SetMemStat(mv)))

            End Select

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Adds one downloaded page to the multipage control. A PageCount of -1 leaves the total page
    ''' count unchanged. An already decoded image is preferred, and otherwise the raw bytes are
    ''' decoded from a memory stream.
    ''' </summary>
    Private Sub SetPicImagePage(ByVal i As ImageChangeValue)

        Try

            If i.PageCount > -1 Then
                picImage.TotalImageCount = CInt(i.PageCount)
            End If

            If i.ImageObject IsNot Nothing Then
                picImage.Images.Add(CInt(i.Page), i.ImageObject)
            Else
                picImage.Images.Add(CInt(i.Page), System.Drawing.Image.FromStream(New System.IO.MemoryStream(i.Image)))
            End If

            ' Arrival of page 1 makes it the shown page. Later pages are only added, so the view
            ' does not jump while they load.
            If i.Page = 1 Then
                picImage.SetActImagePosition(1, False)
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetFullText(ByVal f As FullTextChangeValue)
        UpdateFulltext(f.FullText)
    End Sub


    ''' <summary>
    ''' Runs when the text box reports a change. It records the current scroll position in
    ''' meScrollPos before rendering the stored full text again.
    ''' </summary>
    Sub ReShowFullText()
        meScrollPos = txtPatentInfo.ScrollPosition
        UpdateFulltext(meFullText)
    End Sub

    ''' <summary>
    ''' Locking the handler serialises updates, so renders from different threads cannot interleave.
    ''' An exception is reported and the lock is still released.
    ''' </summary>
    Private Sub UpdateFulltext(ByVal inFt As FullTextInfo)
        SyncLock meFullTextHandler
            Try
                meFullTextHandler.Update(inFt)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' With loadFromServer the global handler reloads family data from the server. Otherwise the
    ''' table is rebuilt from the data already held, using the remembered sort column.
    ''' </summary>
    Public Sub UpdateFamilyTable(ByVal loadFromServer As Boolean)
        If loadFromServer Then
            meScrollPos = txtPatentInfo.ScrollPosition
            Glob.ViewHandler.LoadFamilyFromServer()
        Else
            UpdateFamilyTable()
        End If
    End Sub


    Private Sub UpdateFamilyTable()
        meScrollPos = txtPatentInfo.ScrollPosition
        If Glob.ViewHandler IsNot Nothing Then
            ' The sort direction is passed only if one was recorded for the last sort column.
            ' Otherwise the overload without a direction is used.
            If mSortOrder.ContainsKey(meLastSortCol) Then
                Glob.ViewHandler.UpdateFamilyTable(meLastSortCol, mSortOrder(meLastSortCol))
            Else
                Glob.ViewHandler.UpdateFamilyTable(meLastSortCol)
            End If
        End If
    End Sub

    Public Sub UpdateDocCmtStat()
        Glob.ViewHandler.LoadDocCmtStatus()
    End Sub

    ''' <summary>
    ''' The new comment is always stored in the full text, but it is rendered only if the comment
    ''' section is expanded. A collapsed section shows it the next time it is expanded.
    ''' </summary>
    Public Sub UpdateComment(ByVal newCmt As String)
        meScrollPos = txtPatentInfo.ScrollPosition
        meFullText.SetText(newCmt, FullTextType.Comment)
        If meFullText.GetExpanded(FullTextType.Comment) Then
            UpdateFulltext(meFullText)
        End If
    End Sub

    Private Sub SetDocNoIco(ByVal d As DocNoIcoValue)
        SetDocNoIco(d.Icon, d.Text)
    End Sub


    Private Sub SetDocNoIco(ByVal ico As Drawing.Image, ByVal txt As String)
        DoInvoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_SetDocNoIco(ico, txt)))
    End Sub


    ''' <summary>
    ''' The panel is sized to the icon plus 3 pixels, so a 16-pixel icon gives a 19-pixel panel. A
    ''' missing icon collapses the panel to zero width.
    ''' </summary>
    Private Sub INVOKE_SetDocNoIco(ByVal ico As Drawing.Image, ByVal txt As String)
        If ico IsNot Nothing Then
            pnlDocNoIco.Width = ico.Width + 3
            pnlDocNoIco.Image = ico
            _toolTipLs.SetToolTip(pnlDocNoIco, txt)
        Else
            pnlDocNoIco.Width = 0
            pnlDocNoIco.Image = Nothing
        End If
    End Sub

   
    Private Sub SetDocNo(ByVal d As DocNoValue)
        SetDocNoText(d)
        SetLsButton(d)
    End Sub

    Private Sub SetLsButton(ByVal d As DocNoValue)
        ' A synchronous Invoke on the legal-status picture, so the caller waits until both status
        ' images are updated.
        picLegStat.Invoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_SetLSButton(d)))
    End Sub

    Private Sub INVOKE_SetLSButton(ByVal d As DocNoValue)
        ' The same legal-status image goes to the itmLS menu entry and to the picture box. The
        ' cast requires the tools menu item to be a SipDropDownButton.
        DirectCast(ToolsToolStripMenuItem, IxsaLix.Controls.SipDropDownButton).Items("itmLS").Image = Glob.GetLSImage(d.Ls)

        picLegStat.Image = Glob.GetLSImage(d.Ls)
        _toolTipLs.SetToolTip(picLegStat, GetLsName(d.Ls))
    End Sub


    Private Sub SetDocNoText(ByVal d As DocNoValue)
        txtDocNo.Invoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_SetDocNoText(d)))
    End Sub

    Private Sub INVOKE_SetDocNoText(ByVal d As DocNoValue)
        ' The text is measured in Verdana 9 inside an effectively unbounded box, so it does not
        ' wrap, and 10 pixels are added. A number measuring 84.3 pixels gives CInt(94.3) = 94.
        Using g As Graphics = txtDocNo.CreateGraphics(), f As New Font("Verdana", 9)
            txtDocNo.Width = CInt(g.MeasureString(d.FullDocNo, f, New SizeF(1000000.0F, 1000000.0F)).Width + 10)
        End Using
        txtDocNo.Text = d.FullDocNo
    End Sub

    Private Sub AddListItems(ByVal l As ListAddValue)
        DoInvoke(New System.Windows.Forms.MethodInvoker(Sub() THREAD_AddListItems(l)))
    End Sub

    ''' <summary>
    ''' Fills the drop-down named by l.Control. Each item's Name is its key as text, which lets
    ''' l.Selected be found by key. Items are appended to whatever the drop-down already holds.
    ''' </summary>
    Private Sub THREAD_AddListItems(ByVal l As ListAddValue)

        Try
            Dim c As System.Windows.Forms.Control = Nothing
            Dim showSearchButton As Boolean = False

            If GetControl(l.Control, c) Then
                Dim dd As IxsaLix.Controls.SipDropDownButton = DirectCast(c, IxsaLix.Controls.SipDropDownButton)
                dd.Enabled = True
                For Each ent As KeyValuePair(Of Long, String) In l.List
                    dd.Items.Add(ent.Value).Name = ent.Key.ToString()
                    ' A search button is enabled only if at least one entry has a positive key.
                    ' Entries with key 0 or less alone leave it disabled.
                    If ent.Key > 0 Then
                        showSearchButton = True
                    End If
                Next
                If dd.Items.ContainsKey(l.Selected.ToString()) Then
                    dd.SelectItem(dd.Items.Item(l.Selected.ToString), False)
                End If

                ' Search buttons are enabled only for licences higher than PremiumUser, and only
                ' for the button that belongs to the applicant, inventor or IPC list being filled.
                If Glob.User.LicenseIsHigher(LicenseType.PremiumUser) Then
                    If showSearchButton Then
                        If dd Is lstApplicant Then SetSearchButtonEnabled(True, btnAppToSarch)
                        If dd Is lstInventor Then SetSearchButtonEnabled(True, btnInvToSarch)
                        If dd Is lstIpc Then SetSearchButtonEnabled(True, btnIPCToSarch)
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub SetControlText(ByVal t As TextChangeValue)
        DoInvoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_SetControlText(t)))
    End Sub


    ''' <summary>
    ''' Rich text controls get the new text in one colour. All text is selected, coloured, and the
    ''' selection is then collapsed at the start, so no highlight remains and the caret sits at
    ''' position 0. Other controls only get the text.
    ''' </summary>
    Private Sub INVOKE_SetControlText(ByVal t As TextChangeValue)
        Try
            Dim c As System.Windows.Forms.Control = Nothing
            If GetControl(t.Control, c) Then
                If TypeOf c Is IxsaLix.Controls.SipFlatTextBox Then
                    With DirectCast(c, IxsaLix.Controls.SipFlatTextBox)
                        .Text = t.Text
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .SelectionColor = t.Color
                        .SelectionStart = 0
                        .SelectionLength = 0
                    End With
                ElseIf TypeOf c Is System.Windows.Forms.RichTextBox Then
                    With DirectCast(c, System.Windows.Forms.RichTextBox)
                        .Text = t.Text
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .SelectionColor = t.Color
                        .SelectionStart = 0
                        .SelectionLength = 0
                    End With
                Else
                    c.Text = t.Text
                End If
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub


    Private Sub SetRTF(ByVal t As TextChangeValue)
        ' The caller's thread returns at once. The update is queued on the UI thread in the order
        ' the events arrive.
        BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_SetRTF(t)))
    End Sub


    ''' <summary>
    ''' Routes the RTF update through DoInvoke and reports any exception. SetRTF itself queues
    ''' INVOKE_SetRTF directly with BeginInvoke.
    ''' </summary>
    Private Sub THREAD_SetRTF(ByVal t As TextChangeValue)
        Try
            DoInvoke(New System.Windows.Forms.MethodInvoker(Sub() INVOKE_SetRTF(t)))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

End Class
