' A reusable message and prompt dialog: callers pass a message, caption, image, icon and an array
' of action controls, and ShowForm clears the old content, wraps the text into the top bar, stacks
' the controls in the action panel and sizes the client area before showing the form modal or
' modeless. Buttons among those controls, or nested inside them, are wired to Button_Click, which
' records ClickedButton, raises Action and ButtonClick, then hides the form unless
' HideOnButtonClick is off. A user close is also turned into Hide, so one instance and its shared
' Buttons, Items and Images sets are reused across calls. Layout handlers keep label width, top
' bar height and form height in step, and a short-lived thread moves focus to the first input or
' button once the form becomes visible.
Imports System.ComponentModel
Imports Common.Diagnostics.ErrorReporting
Imports Common.Controls
Imports Common.Tools

Namespace Forms
Public Class DialogBox
    Inherits SipSimpleForm

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = Color.FromArgb(255, 240, 240, 240)
        ' The label takes the form's colour so the message area blends into the background.
        Me.lblMainInstruction.BackColor = Me.BackColor
    End Sub

    ''' <summary>
    ''' Action passes only the clicked control; ButtonClick also passes the dialog, so one handler
    ''' can serve several dialogs.
    ''' </summary>
    Public Event Action As ActionEventHandler
    Public Event ButtonClick As ButtonClickEventHandler

    ''' <summary>
    ''' These sets are created once per dialog, and their controls are added again on every show;
    ''' ShowForm clears the panel without creating new controls.
    ''' </summary>
    Public Items As New ControlsClass
    Public Buttons As New ButtonsClass
    Public Images As New ImagesClass

    ''' <summary>
    ''' ShowForm resets this to Buttons.None, so a caller reading it after a modal show sees None
    ''' when the user closed the window without clicking.
    ''' </summary>
    Public ClickedButton As Control

    Public OwnerForm As IWin32Window = Nothing
    ''' <summary>
    ''' Holds the last icon set through the Icon property; SetIcon falls back to it when given
    ''' Nothing, so a null icon keeps the previous one.
    ''' </summary>
    Private meIcon As Icon = Nothing
    Private meHideOnButtonClick As Boolean = True
    ''' <summary>
    ''' The unwrapped message text, kept so that rewrapping after a resize starts from the original
    ''' rather than from label text that already has breaks in it.
    ''' </summary>
    Private orgMessage As String = ""

    ''' <summary>
    ''' Starts as an empty array; controls listed here stay in the panel but are left out of the
    ''' height sum.
    ''' </summary>
    Private hiddenControls(-1) As Control

    ''' <summary>
    ''' Creates the window handle without showing the form, and reports any failure instead of
    ''' throwing.
    ''' </summary>
    Public Sub DoCreateHandle()
        Try
            Me.CreateHandle()
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: old handlers are unhooked before new controls are added, and SetMeHeight
    ''' runs last because it sums the heights of the controls just added. In the modal branches the
    ''' call blocks until the form is hidden.
    ''' </summary>
    Public Overloads Sub ShowForm(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image, ByVal inIcon As Icon, ByVal modal As Boolean)
        Me.ClickedButton = Me.Buttons.None
        Me.RemoveControls()
        Me.orgMessage = inMessage
        Me.SetTitle(inCaption)
        Me.SetMessage()
        Me.SetIcon(inIcon)
        Me.SetImage(inImage)
        Me.AddControls(inControls)
        Me.SetMeHeight()

        If Me.OwnerForm Is Nothing Then
            If modal Then
                MyBase.ShowDialog()
            Else
                MyBase.Show()
            End If
        Else
            If modal Then
                MyBase.ShowDialog(Me.OwnerForm)
            Else
                MyBase.Show(Me.OwnerForm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the current content unchanged, resizing only; unlike ShowForm it does not reset
    ''' ClickedButton.
    ''' </summary>
    Public Overloads Sub ShowDialog()
        SetMeHeight()
        MyBase.ShowDialog()
    End Sub

    Public Overloads Sub ShowDialog(ByVal owner As IWin32Window)
        SetMeHeight()
        MyBase.ShowDialog(owner)
    End Sub

    Public Property Image As Image
        Get
            Return picDialogIcon.BackgroundImage
        End Get
        Set(value As Image)
            picDialogIcon.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the label text, which may contain the line breaks added by WrapText, not
    ''' the string that was set.
    ''' </summary>
    Public Property Message As String
        Get
            Return lblMainInstruction.Text
        End Get
        Set(value As String)
            orgMessage = value
            SetMessage()
        End Set
    End Property

    Public Property Caption As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the label directly, without wrapping or resizing its height; orgMessage is still
    ''' updated, so the next resize wraps it.
    ''' </summary>
    Public Sub SetMessageA(ByVal msg As String)
        Me.orgMessage = msg
        Me.lblMainInstruction.Text = msg
    End Sub

    Public Sub SetMessage(ByVal inMessage As String)
        Me.orgMessage = inMessage
        SetMessage()
    End Sub

    ''' <summary>
    ''' A null message blanks the label and leaves its height as it was.
    ''' </summary>
    Private Sub SetMessage()
        If Me.orgMessage Is Nothing Then
            lblMainInstruction.Text = ""
            Return
        End If
        ' The text is wrapped to the top bar's width, which pnlTopBar_Layout also gives the label,
        ' so the wrapped lines fit the label.
        Dim wrapText As String = Common.Tools.Text.WrapText(Me.orgMessage, lblMainInstruction.Font, Me.pnlTopBar.Width)
        lblMainInstruction.Text = wrapText
        lblMainInstruction.Height = Common.Tools.Text.GetTextSize(lblMainInstruction.Text, lblMainInstruction.Font).Height
        ' Five pixels of padding below the measured text; lblMainInstruction_Layout then grows the
        ' top bar if the label no longer fits.
        lblMainInstruction.Height += 5
    End Sub

    Private Sub pnlTopBar_Layout(sender As Object, e As System.Windows.Forms.LayoutEventArgs) Handles pnlTopBar.Layout
        Me.lblMainInstruction.Width = pnlTopBar.Width
    End Sub

    Private Sub SetTitle(ByVal inCaption As String)
        If inCaption Is Nothing Then
            ' The default caption, the same one that ShowDialog(inMessage) passes explicitly.
            Me.Text = "SIP"
        Else
            Me.Text = inCaption
        End If
    End Sub

    Private Sub SetImage(ByVal inImage As Image)
        If inImage Is Nothing Then
            ' Without an image, the dialog shows the SipStar image.
            Me.picDialogIcon.BackgroundImage = Me.Images.SipStar
        Else
            Me.picDialogIcon.BackgroundImage = inImage
        End If
    End Sub

    Private Sub SetIcon(ByVal inIcon As Icon)
        If inIcon Is Nothing Then
            Me.Icon = meIcon
        Else
            Me.Icon = inIcon
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base Icon so every assignment is also remembered in meIcon, which is the
    ''' fallback for SetIcon.
    ''' </summary>
    Public Shadows Property Icon As Icon
        Get
            Return MyBase.Icon
        End Get
        Set(value As Icon)
            MyBase.Icon = value
            Me.meIcon = value
        End Set
    End Property

    Public Property HideOnButtonClick As Boolean
        Get
            Return meHideOnButtonClick
        End Get
        Set(value As Boolean)
            meHideOnButtonClick = value
        End Set
    End Property

    ''' <summary>
    ''' Handlers are removed before Clear so reused buttons do not keep firing Button_Click while
    ''' sitting in no dialog. Clear detaches the controls without disposing them, so the shared
    ''' Buttons instances stay usable.
    ''' </summary>
    Private Sub RemoveControls()
        For Each ctrl As Control In pnlActionControls.Controls
            RemoveHandler ctrl.Click, AddressOf Button_Click
        Next
        pnlActionControls.Controls.Clear()
    End Sub

    Public Sub AddControls(ByVal inControls() As Control)
        If inControls Is Nothing Then Return
        For Each ctrl As Control In inControls
            pnlActionControls.Controls.Add(ctrl)
            If Me.IsButton(ctrl) Then
                ' Removing before adding keeps exactly one subscription when the same reusable
                ' button is added on several shows, so one click never fires the events twice.
                RemoveHandler ctrl.Click, AddressOf Button_Click
                AddHandler ctrl.Click, AddressOf Button_Click
            End If
            AddChildButtonEvents(ctrl)
        Next
    End Sub

    ''' <summary>
    ''' Recurses to any depth, so buttons inside a user control or panel passed in the array also
    ''' report clicks.
    ''' </summary>
    Private Sub AddChildButtonEvents(ByVal inControl As Control)
        If inControl Is Nothing Then Exit Sub
        ' Is A Button ?
        For Each ctrl As Control In inControl.Controls
            If Me.IsButton(ctrl) Then
                RemoveHandler ctrl.Click, AddressOf Button_Click
                AddHandler ctrl.Click, AddressOf Button_Click
            End If
            ' Add Child Buttons
            AddChildButtonEvents(ctrl)
        Next
    End Sub

    Private Function IsButton(ByVal inObj As Object) As Boolean
        Dim result As Boolean = False
        If TypeOf inObj Is System.Windows.Forms.Button Or 
           TypeOf inObj Is Common.Controls.SipSimpleButton Then

            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Replaces the whole list, then recomputes the form height at once.
    ''' </summary>
    Public Sub SetHidenControls(ByVal inCtrl() As Control)
        Me.hiddenControls = inCtrl
        Me.SetMeHeight()
    End Sub

    Private Function IsHidden(ByVal inCtrl As Control) As Boolean
        If Not hiddenControls Is Nothing Then
            For Each ctrl As Control In hiddenControls
                If ctrl Is inCtrl Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sums the visible panel controls plus the top bar and keeps the current width. For example,
    ''' two buttons 40 high with top and bottom margins of 3 give 46 + 46 = 92, and a top bar of 80
    ''' gives a client height of 172.
    ''' </summary>
    Private Sub SetMeHeight()
        Dim totHeight As Integer = 0
        For Each ctrl As Control In Me.pnlActionControls.Controls
            If IsHidden(ctrl) Then Continue For
            totHeight += ctrl.Height + ctrl.Margin.Top + ctrl.Margin.Bottom
        Next
        totHeight += Me.pnlTopBar.Height
        Me.ClientSize = New Size(Me.ClientSize.Width, totHeight)
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' ClickedButton is set before either event fires, so handlers can read it on the dialog.
        Me.ClickedButton = CType(sender, Control)
        RaiseEvent Action(Me.ClickedButton)
        RaiseEvent ButtonClick(Me, Me.ClickedButton)
        ' Hiding last lets handlers run while the form is still visible; hiding a modal form
        ' returns control to the ShowDialog caller.
        If Me.meHideOnButtonClick Then Me.Hide()
    End Sub

    Private Sub pnlActionControls_Layout(sender As Object, e As System.Windows.Forms.LayoutEventArgs) Handles pnlActionControls.Layout
        For Each ctrl As Control In Me.pnlActionControls.Controls
            ' Stretches every control to the panel width minus its horizontal margins; for
            ' example, a panel 300 wide with margins of 3 and 3 gives 294.
            ctrl.Width = Me.pnlActionControls.Width - (ctrl.Margin.Left + ctrl.Margin.Right)
        Next
    End Sub

    Private Sub lblMainInstruction_Layout(sender As Object, e As EventArgs) Handles lblMainInstruction.Layout
        ' Grows the bar when the label's bottom comes within 10 pixels of the bar's bottom. For
        ' example, label top 20 and height 60 give 80, which is more than 80 - 10, so the bar
        ' becomes 90. The bar only grows here, never shrinks.
        If Me.lblMainInstruction.Height + Me.lblMainInstruction.Top > Me.pnlTopBar.Height - 10 Then
            Me.pnlTopBar.Height = Me.lblMainInstruction.Height + Me.lblMainInstruction.Top + 10
        End If
        SetMeHeight()
    End Sub

    ''' <summary>
    ''' Other close reasons, such as application exit, are not cancelled, so the form really closes.
    ''' </summary>
    Private Sub DialogBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A user close is cancelled and turned into Hide, so the instance survives for reuse.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every VisibleChanged rather than only on the first load, so focus is set again on
    ''' each show; hiding returns early.
    ''' </summary>
    Private Sub DialogBox_Load(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Return
        Me.SetTopLevel(True)
        SetFirstControlFocus()
    End Sub

    Private Sub SetFirstControlFocus()
        ' A new thread is started for each show; it only waits and then hands the work back to the
        ' UI thread.
        Dim thread As New Threading.Thread(AddressOf THREAD_SetFirstControlFocus)
        thread.Name = "DialogBox: SetFirstControlFocus"
        thread.Start()
    End Sub

    Private Sub THREAD_SetFirstControlFocus()
        ' Just give it some time or it seems to get the focus stollen
        Threading.Thread.Sleep(300)
        Try
            ' The call comes from the worker thread, so it is marshalled through Invoke before any
            ' control is touched.
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf INVOKE_SetFirstControlFocus))
            Else
                INVOKE_SetFirstControlFocus()
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub INVOKE_SetFirstControlFocus()
        Try
            For Each ctrl As Control In pnlActionControls.Controls
                ' The first matching control in panel order gets focus; for ShowInput that is
                ' Items.Input, ahead of OK and Cancel.
                If TypeOf ctrl Is MaskedTextBox Or TypeOf ctrl Is TextBox Or TypeOf ctrl Is RichTextBox Or TypeOf ctrl Is System.Windows.Forms.Button Or TypeOf ctrl Is Common.Controls.SipSimpleButton Then
                    ctrl.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub DialogBox_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        SetMessage()
    End Sub

    Public Sub ShowInput(ByVal inMessage As String)
        ShowInput(inMessage, Nothing)
    End Sub

    Public Sub ShowInput(ByVal inMessage As String, ByVal inCaption As String)
        ShowInput(inMessage, inCaption, Nothing)
    End Sub

    Public Sub ShowInput(ByVal inMessage As String, ByVal inCaption As String, ByVal inPicture As Image)
        ' The typed text stays in Items.Input, which is reused and not cleared by ShowForm, so the
        ' caller reads it after the call returns, and it still holds earlier text on the next
        ' show.
        ShowDialog(inMessage, inCaption, New Control() {Items.Input, Buttons.OK, Buttons.Cancel}, inPicture)
    End Sub

    Public Sub ShowError(ByVal inMessage As String)
        ShowError(inMessage, Nothing)
    End Sub

    Public Sub ShowError(ByVal inMessage As String, ByVal inCaption As String)
        ' Uses the standard MessageBox rather than this dialog, so ClickedButton, the events and
        ' OwnerForm play no part.
        MessageBox.Show(inMessage, inCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Sub ShowOk(ByVal inMessage As String)
        ShowOk(inMessage, Nothing)
    End Sub

    Public Sub ShowOk(ByVal inMessage As String, ByVal inCaption As String)
        ' Uses the Info image by default; the overload below takes any image.
        ShowDialog(inMessage, inCaption, New Control() {Me.Buttons.OK}, Me.Images.Info)
    End Sub

    Public Sub ShowOk(ByVal inMessage As String, ByVal inCaption As String, ByVal inPicutre As Image)
        ShowDialog(inMessage, inCaption, New Control() {Me.Buttons.OK}, inPicutre)
    End Sub

    Public Sub ShowYesNo(ByVal inMessage As String)
        ShowYesNo(inMessage, Nothing)
    End Sub

    Public Sub ShowYesNo(ByVal inMessage As String, ByVal inCaption As String)
        ' Uses the Question image by default; the answer is read from ClickedButton or from the
        ' events.
        ShowDialog(inMessage, inCaption, New Control() {Me.Buttons.Yes, Me.Buttons.No}, Me.Images.Question)
    End Sub

    Public Sub ShowYesNo(ByVal inMessage As String, ByVal inCaption As String, ByVal inPicutre As Image)
        ShowDialog(inMessage, inCaption, New Control() {Me.Buttons.Yes, Me.Buttons.No}, inPicutre)
    End Sub

    Public Overloads Sub Show(ByVal inMessage As String)
        Me.Show(inMessage, Nothing)
    End Sub

    Public Overloads Sub Show(ByVal inMessage As String, ByVal inCaption As String)
        Me.Show(inMessage, inCaption, Nothing)
    End Sub

    Public Overloads Sub Show(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control)
        Me.Show(inMessage, inCaption, inControls, Nothing)
    End Sub

    Public Overloads Sub Show(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image)
        Me.Show(inMessage, inCaption, inControls, inImage, Nothing)
    End Sub

    Public Overloads Sub Show(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image, ByVal inIcon As Icon)
        ' Every Show overload ends here as modeless, so it returns at once and the result arrives
        ' only through the events.
        ShowForm(inMessage, inCaption, inControls, inImage, inIcon, False)
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String)
        ShowDialog(inMessage, "SIP")
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String)
        ShowDialog(inMessage, inCaption, Nothing)
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control)
        ShowDialog(inMessage, inCaption, inControls, Nothing)
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image)
        ShowDialog(inMessage, inCaption, inControls, inImage, Nothing)
    End Sub

    Public Overloads Sub ShowDialog(ByVal inMessage As String, ByVal inCaption As String, ByVal inControls() As Control, ByVal inImage As Image, ByVal inIcon As Icon)
        ShowForm(inMessage, inCaption, inControls, inImage, inIcon, True)
    End Sub

    ''' <summary>
    ''' Each dialog gets its own set. None is never added by these helpers and serves only as the
    ''' value of ClickedButton when nothing was clicked.
    ''' </summary>
    Public Class ButtonsClass
        Public OK As New Button("OK")
        Public Yes As New Button("Yes")
        Public No As New Button("No")
        Public Cancel As New Button("Cancel")
        Public Retry As New Button("Retry")
        Public Close As New Button("Close")
        Public None As New Button("")
    End Class

    Public Class ControlsClass
        Public Input As New TextBox
    End Class

    ''' <summary>
    ''' Each field is read from the project resources when an ImagesClass is created, once per
    ''' dialog.
    ''' </summary>
    Public Class ImagesClass
        Public SipStar As Image = My.Resources.SipStar
        Public Critical As Image = My.Resources._Error
        Public Info As Image = My.Resources.Info
        Public Question As Image = My.Resources.Question
        Public Warning As Image = My.Resources.Warning
        Public Shield As Image = My.Resources.Shield
        Public Setting As Image = My.Resources.Gear
        Public Delete As Image = My.Resources.Delete
        Public Asterisk As Image = My.Resources._New
        Public Arrow As Image = My.Resources.Arrow
        Public Download As Image = My.Resources.Download
    End Class

    Public Class Button
        Inherits SipSimpleButton

        Public Sub New()
            Init()
        End Sub

        Public Sub New(ByVal inText As String)
            MyBase.New(inText)
            Init()
        End Sub

        ''' <summary>
        ''' Calls OnClick with a single left-click, so Click handlers, including Button_Click, run
        ''' just as for a real click.
        ''' </summary>
        Public Overloads Sub PerformClick()
            MyBase.OnClick(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        End Sub

        Public Sub Init()
            ' Shared look for every dialog button: a larger font, dark blue text, a transparent
            ' background, left-aligned text and a small arrow image.
            Me.Font = New Font(Me.Font.FontFamily, 9.75F)
            Me.ForeColor = Color.FromArgb(255, 15, 34, 125)
            Me.UseFixedBackColor = True
            Me.TextAlign = SipButtonTextAlign.left
            Me.FixedBackColor = Color.Transparent
            Me.Image = My.Resources.Arrow.GetThumbnailImage(16, 16, Nothing, Nothing)
            ' A fixed height of 40 that SetMeHeight counts, plus margins, for each button.
            Me.Height = 40
        End Sub

        ''' <summary>
        ''' Both border getters return transparent objects, which removes the normal border; a new
        ''' object is built on each read.
        ''' </summary>
        Protected Overrides ReadOnly Property NormalBorderPen(ByVal inStyle As Constants.Colors.ColorStyle) As System.Drawing.Pen
            Get
                Return New Pen(Color.Transparent)
            End Get
        End Property

        Protected Overrides ReadOnly Property NormalBorderBrush(ByVal inStyle As Constants.Colors.ColorStyle) As System.Drawing.Brush
            Get
                Return New SolidBrush(Color.Transparent)
            End Get
        End Property

        ''' <summary>
        ''' The hover colour; MouseLeave restores the same colour Init sets.
        ''' </summary>
        Private Sub Button_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
            Me.ForeColor = Color.FromArgb(255, 0, 91, 183)
        End Sub

        Private Sub Button_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
            Me.ForeColor = Color.FromArgb(255, 15, 34, 125)
        End Sub
    End Class

    ''' <summary>
    ''' The clicked control arrives typed as Object; handlers cast it back, for example by comparing
    ''' it with Buttons.Yes.
    ''' </summary>
    Public Delegate Sub ActionEventHandler(ByVal clickedButton As Object)
    Public Delegate Sub ButtonClickEventHandler(sender As DialogBox, ByVal clickedButton As Object)
End Class
End Namespace
