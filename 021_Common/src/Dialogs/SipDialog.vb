Imports System.Drawing
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Resources

Namespace Dialogs
''' <summary>
''' Simpler version of msgbox.
''' </summary>
Public Class SipDialog

#Region "STATIC METHODS"

    ''' <summary>
    ''' Shows a message box with the specified text.
    ''' </summary>
    ''' <param name="text">The message box's text.</param>
    ''' <returns>The <see cref="DialogResult"/> corresponding to the pressed button.</returns>

    Public Shared Function Show(ByVal text As String) As DialogResult

        ' Every Show overload passes through to the private constructor. Omitted arguments default
        ' to no icon, no form icon (which gives a FixedDialog border) and Button1 as the default.
        Return ShowAndDispose(New SipDialog(text, Nothing, MessageBoxButtons.OK, MessageBoxIcon.None, Nothing, MessageBoxDefaultButton.Button1))

    End Function

    ''' <summary>
    ''' Shows a message box with the specified text and form heading.
    ''' </summary>
    ''' <param name="text">The message box's text.</param>
    ''' <param name="heading">The form caption.</param>
    ''' <returns>The <see cref="DialogResult"/> corresponding to the pressed button.</returns>

    Public Shared Function Show(ByVal text As String, ByVal heading As String) As DialogResult

        Return ShowAndDispose(New SipDialog(text, heading, MessageBoxButtons.OK, MessageBoxIcon.None, Nothing, MessageBoxDefaultButton.Button1))

    End Function

    ''' <summary>
    ''' Shows a message box with the specified text, form heading, and buttons.
    ''' </summary>
    ''' <param name="text">The message box's text.</param>
    ''' <param name="heading">The form caption.</param>
    ''' <param name="buttons">A <see cref="MessageBoxButtons"/> value specifying the message box buttons to display.</param>
    ''' <returns>The <see cref="DialogResult"/> corresponding to the pressed button.</returns>

    Public Shared Function Show(ByVal text As String, ByVal heading As String, ByVal buttons As MessageBoxButtons) As DialogResult

        Return ShowAndDispose(New SipDialog(text, heading, buttons, MessageBoxIcon.None, Nothing, MessageBoxDefaultButton.Button1))

    End Function

    ''' <summary>
    ''' Shows a message box with the specified text, form heading, buttons, and icon.
    ''' </summary>
    ''' <param name="text">The message box's text.</param>
    ''' <param name="heading">The form caption.</param>
    ''' <param name="buttons">A <see cref="MessageBoxButtons"/> value specifying the message box buttons to display.</param>
    ''' <param name="icon">A <see cref="MessageBoxIcon"/> value specifying the icon to be displayed.</param>
    ''' <returns>The <see cref="DialogResult"/> corresponding to the pressed button.</returns>


    Public Shared Function Show(ByVal text As String, ByVal heading As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult

        Return ShowAndDispose(New SipDialog(text, heading, buttons, icon, Nothing, MessageBoxDefaultButton.Button1))

    End Function

    ''' <summary>
    ''' Shows a message box with the specified text, form heading, buttons, icon and form icon.
    ''' </summary>
    ''' <param name="text">The message box's text.</param>
    ''' <param name="heading">The form caption.</param>
    ''' <param name="buttons">A <see cref="MessageBoxButtons"/> value specifying the message box buttons to display.</param>
    ''' <param name="icon">A <see cref="MessageBoxIcon"/> value specifying the main icon to be displayed.</param>
    ''' <param name="formIcon">The icon to be shown as the form icon/title bar icon.</param>
    ''' <returns>The <see cref="DialogResult"/> corresponding to the pressed button.</returns>

    Public Shared Function Show(ByVal text As String, ByVal heading As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal formIcon As Image) As DialogResult

        Return ShowAndDispose(New SipDialog(text, heading, buttons, icon, formIcon, MessageBoxDefaultButton.Button1))

    End Function

    ''' <summary>
    ''' Shows a message box with the specified text, form heading, buttons, icon, form icon, and specifying the default button on the message box.
    ''' </summary>
    ''' <param name="text">The message box's text.</param>
    ''' <param name="heading">The form caption.</param>
    ''' <param name="buttons">A <see cref="MessageBoxButtons"/> value specifying the message box buttons to display.</param>
    ''' <param name="icon">A <see cref="MessageBoxIcon"/> value specifying the main icon to be displayed.</param>
    ''' <param name="formIcon">The icon to be shown as the form icon/title bar icon.</param>
    ''' <param name="defaultButton">A <see cref="MessageBoxDefaultButton"/> value representing the button that will be selected when the dialog opens.</param>
    ''' <returns>The <see cref="DialogResult"/> corresponding to the pressed button.</returns>

    Public Shared Function Show(ByVal text As String, ByVal heading As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal formIcon As Image, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult

        Return ShowAndDispose(New SipDialog(text, heading, buttons, icon, formIcon, defaultButton))

    End Function

    Private Shared Function ShowAndDispose(ByVal dialog As SipDialog) As DialogResult
        Using dialog
            Return dialog.ShowDialog()
        End Using
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

#End Region


    ''' <summary>
    ''' Saved so ButtonClick can map the clicked button to a DialogResult. This must match the texts
    ''' assigned in the constructor.
    ''' </summary>
    Private _buttons As MessageBoxButtons

    ''' <summary>
    ''' Buttons fill the layout from right to left: button1 is always the rightmost, button3 the
    ''' leftmost. So button1 carries the last choice, such as Cancel or Ignore.
    ''' </summary>
    Private Sub New(ByVal text As String, ByVal heading As String, ByVal buttons As MessageBoxButtons, ByVal boxIcon As MessageBoxIcon, ByVal formIcon As Image, ByVal defaultButton As MessageBoxDefaultButton)
        InitializeComponent()

        ' Remember which buttons are shown
        _buttons = buttons

        textLabel.Text = text
        Me.Text = heading

        ' Add click handlers to the buttons
        AddHandler button1.Click, AddressOf ButtonClick
        AddHandler button2.Click, AddressOf ButtonClick
        AddHandler button3.Click, AddressOf ButtonClick

        ' Any failure while building the form icon is reported rather than thrown, so the dialog
        ' still opens.
        Try
            ' If formIcon is not a Bitmap, TryCast returns Nothing. GetHicon then throws, and the
            ' Catch below falls back to FixedDialog.
            If formIcon IsNot Nothing Then
                ' Create the form icon from the bitmap's handle
                Dim hIcon As IntPtr = TryCast(formIcon, Bitmap).GetHicon()
                Try
                    Using handleIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
                        Me.Icon = CType(handleIcon.Clone(), System.Drawing.Icon)
                    End Using
                Finally
                    DestroyIcon(hIcon)
                End Try
            Else
                ' Without a form icon, use a dialog border so no default icon is shown
                Me.FormBorderStyle = FormBorderStyle.FixedDialog
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)

            ' Instead of crashing, report the error and change the border style
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
        End Try

        ' Set buttons texts and form size
        Select Case buttons
            Case MessageBoxButtons.OK
                Me.button3.Visible = False
                Me.button2.Visible = False
                Me.button1.Text = "&OK"
                ' Minimum widths grow by 100 per visible button (160, 260, 360), matching the
                ' 100-pixel button width. The height stays 161.
                Me.MinimumSize = New Size(160, 161)
            Case MessageBoxButtons.OKCancel
                Me.button3.Visible = False
                Me.button2.Text = "&OK"
                Me.button1.Text = "&Cancel"
                Me.MinimumSize = New Size(260, 161)
            Case MessageBoxButtons.RetryCancel
                Me.button3.Visible = False
                Me.button2.Text = "&Retry"
                Me.button1.Text = "&Cancel"
                Me.MinimumSize = New Size(260, 161)
            Case MessageBoxButtons.YesNo
                Me.button3.Visible = False
                Me.button2.Text = "&Yes"
                Me.button1.Text = "&No"
                Me.MinimumSize = New Size(260, 161)
            Case MessageBoxButtons.YesNoCancel
                Me.button3.Text = "&Yes"
                Me.button2.Text = "&No"
                Me.button1.Text = "&Cancel"
                Me.MinimumSize = New Size(360, 161)
            Case MessageBoxButtons.AbortRetryIgnore
                Me.button3.Text = "&Abort"
                Me.button2.Text = "&Retry"
                Me.button1.Text = "&Ignore"
                Me.MinimumSize = New Size(360, 161)
        End Select


        Dim manager As New ResourceManager("ZalrotraDialog.Resources", Assembly.GetExecutingAssembly)
        ' MessageBoxIcon.Hand and Stop share Error's value, Warning shares Exclamation's, and
        ' Asterisk shares Information's. So these cases also cover those names.
        Select Case boxIcon
            Case MessageBoxIcon.Error
                iconPictureBox.Image = CType(My.Resources.cross_circle, Image)
            Case MessageBoxIcon.Exclamation
                iconPictureBox.Image = CType(My.Resources.exclamation, Image)
            Case MessageBoxIcon.Information
                iconPictureBox.Image = CType(My.Resources.information, Image)
            Case MessageBoxIcon.Question
                iconPictureBox.Image = CType(My.Resources.Question, Image)
            Case MessageBoxIcon.None
                ' With no icon the picture box is hidden, and its layout column collapses.
                iconPictureBox.Visible = False
        End Select

        ' Set default button
        Dim selectedDefault As MessageBoxDefaultButton = defaultButton
        ' Select gives the button focus, so Enter activates it. Button1 means button1, the
        ' rightmost button, not the leftmost.
        Select Case selectedDefault
            Case MessageBoxDefaultButton.Button1
                Me.button1.Select()
            Case MessageBoxDefaultButton.Button2
                Me.button2.Select()
            Case MessageBoxDefaultButton.Button3
                Me.button3.Select()
        End Select
    End Sub

    ' Handles a button click
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Return a value depending on what button which was clicked
        ' Note that all the buttons is not available for all the
        ' message box types, they will just be set to hidden
        Select Case _buttons
            ' Setting DialogResult on a dialog shown with ShowDialog closes it and becomes the
            ' return value of Show.
            Case MessageBoxButtons.AbortRetryIgnore
                ' In each layout the final Else catches the remaining visible button, so the
                ' checks only need to identify the others.
                If sender.Equals(Me.button1) Then
                    Me.DialogResult = DialogResult.Ignore
                ElseIf sender.Equals(Me.button2) Then
                    Me.DialogResult = DialogResult.Retry
                Else
                    Me.DialogResult = DialogResult.Abort
                End If

            Case MessageBoxButtons.OK
                ' Only button1 is visible in the OK layout.
                If sender.Equals(Me.button1) Then
                    Me.DialogResult = DialogResult.OK
                Else
                    Me.DialogResult = DialogResult.Cancel
                End If

            Case MessageBoxButtons.OKCancel
                If sender.Equals(Me.button2) Then
                    Me.DialogResult = DialogResult.OK
                Else
                    Me.DialogResult = DialogResult.Cancel
                End If

            Case MessageBoxButtons.RetryCancel
                If sender.Equals(Me.button2) Then
                    Me.DialogResult = DialogResult.Retry
                Else
                    Me.DialogResult = DialogResult.Cancel
                End If

            Case MessageBoxButtons.YesNo
                If sender.Equals(Me.button2) Then
                    Me.DialogResult = DialogResult.Yes
                Else
                    Me.DialogResult = DialogResult.No
                End If

            Case MessageBoxButtons.YesNoCancel
                If sender.Equals(Me.button3) Then
                    Me.DialogResult = DialogResult.Yes
                ElseIf sender.Equals(Me.button2) Then
                    Me.DialogResult = DialogResult.No
                Else
                    Me.DialogResult = DialogResult.Cancel
                End If
        End Select
    End Sub
End Class
End Namespace
