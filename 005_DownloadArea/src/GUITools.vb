' Provides small UI helpers. CommentTextBox is a pop-up editor that opens over a GreyedTextBox
' when that box gets focus, copies every edit back to it and hides on losing focus.
' TaskItemStatButton and DocCmtStatButton each turn a status model into a toolbar button with text
' or tooltip and a 16-pixel icon.
Imports Common.Controls
Imports LngSelect.LocalisedControls
Imports LngSelect.Language
Public Class CommentTextBox : Inherits Common.Controls.SipFlatTextBox
    Private WithEvents mTarTextBox As GreyedTextBox = Nothing
    Private WithEvents mParForm As Form = Nothing
    ''' <summary>
    ''' Target width captured at construction, restored by CloseTextBox after GotFocus has widened
    ''' the target.
    ''' </summary>
    Private mOrgWidth As Integer = Nothing

    Sub New(ByVal inTarTextBox As GreyedTextBox,
            ByVal inParForm As Form)
        MyBase.New()
        mTarTextBox = inTarTextBox
        mParForm = inParForm
        mOrgWidth = mTarTextBox.Width
    End Sub

    Private Sub TarTextBox_GotFocus(ByVal sender As System.Object,
                                    ByVal e As System.EventArgs) Handles mTarTextBox.GotFocus
        ' The pop-up is brought to the front of the form so it draws over the target, grown to
        ' 300x200 and filled with the target's text, and the target is widened to match.
        Me.Visible = True
        mParForm.Controls.SetChildIndex(Me, 0)
        Me.Size = New Size(300, 200)
        mTarTextBox.Width = Me.Width
        Me.Text = mTarTextBox.Text
        Me.Location = GetLocation()
        Me.Focus()
    End Sub

    Private Sub CommentTextBox_LostFocus(ByVal sender As Object,
                                         ByVal e As System.EventArgs) Handles Me.LostFocus
        CloseTextBox()
    End Sub

    Public Sub CloseTextBox()
        Me.Visible = False
        mTarTextBox.Width = mOrgWidth
    End Sub

    Private Sub CommentTextBox_TextChanged(ByVal sender As Object,
                                           ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Every edit is copied straight to the target, so nothing has to be written back when the
        ' pop-up closes.
        mTarTextBox.Text = Me.Text
    End Sub

    Private Sub mParForm_Resize(ByVal sender As Object,
                                ByVal e As EventArgs) Handles mParForm.Resize
        ' Keeps the pop-up over the target when the form resizes.
        Me.Location = GetLocation()
    End Sub

    Private Function GetLocation() As Point
        ' Converts the target's position to form coordinates by adding each ancestor's Location up
        ' to the form, e.g. a target at (10,50) in a panel at (100,200) gives (110,250).
        GetLocation = New Point(mTarTextBox.Location.X, mTarTextBox.Location.Y)
        Dim sampleControl As Control = mTarTextBox.Parent
        Do Until sampleControl Is mParForm Or sampleControl Is Nothing
            GetLocation.X += sampleControl.Location.X
            GetLocation.Y += sampleControl.Location.Y
            sampleControl = sampleControl.Parent
        Loop
        ' Shifts up by the height difference so the pop-up's bottom edge lines up with the
        ' target's; with heights 200 and 20 the Y above becomes 250 - 180 = 70.
        GetLocation.Y -= Me.Height - mTarTextBox.Height
    End Function
End Class

Public Class TaskItemStatButton : Inherits LngSelect.LocalisedControls.SipToolStripButtonControl
    Public TaskItemStat As VelneZa.Tasks.TaskStat = Nothing

    Public Sub New(ByVal s As VelneZa.Tasks.TaskStat,
                   ByVal ButtonFont As Font)
        MyBase.New()
        TaskItemStat = s
        Me.Name = "btnTaskItemStat_" + s.ID.ToString
        Me.Dock = DockStyle.Right
        Me.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.normal
        Me.BackGroundStyle = Common.Controls.SipToolStripButtonControl.SipToolButtonBGStyle.style
        Me.Font = New Font(ButtonFont, ButtonFont.Style)
        Dim s_Width As Single
        Using g As System.Drawing.Graphics = Me.CreateGraphics()
            s_Width = g.MeasureString(s.Text, Me.Font).Width
        End Using
        ' Width is twice the measured text width, e.g. 40 px of text gives 80, at a fixed height
        ' of 22.
        Me.Size = New Size(System.Convert.ToInt32(2 * s_Width), 22)
        Me.TextAlign = Common.Controls.SipSimpleButton.SipButtonTextAlign.rigthOfImage
        ' An empty or Nothing status text makes SetFirstCharUp throw, so construction fails; e.g.
        ' "open" becomes "Open".
        Me.Text = SetFirstCharUp(s.Text)
        Me.ToolTip = "Status setzen: " + s.Text
        Me.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.left
        Me.Image = Common.Imaging.Graphics.CreateThumbnail(Common.Imaging.Graphics.ImageFromByte(s.Icon), 16, 16)
        ' Only Regular statuses get the green colour style.
        If s.Type = VelneZa.Tasks.TaskStatType.Regular Then
            Me.ColorStyle = Common.Controls.Constants.Colors.ColorStyle.green
        End If
    End Sub
    Private Function SetFirstCharUp(ByVal strIn As String) As String
        If String.IsNullOrEmpty(strIn) Then
            Throw New ArgumentException()
        End If
        Dim Chars() As Char = strIn.ToCharArray()
        Chars(0) = [Char].ToUpper(Chars(0))
        SetFirstCharUp = New [String](Chars)
    End Function
End Class
Public Class DocCmtStatButton : Inherits LngSelect.LocalisedControls.SipToolStripButtonControl
    Property DocCmtStatus As VelneZa.Evaluation.Status.Model = Nothing

    Public Sub New(ByVal stat As VelneZa.Evaluation.Status.Model)
        MyBase.New()
        DocCmtStatus = stat
        Me.Name = "docCmtStat_" + stat.Id.ToString
        Me.Dock = DockStyle.Right
        Me.Size = New Size(22, 22)
        Me.ButtonStyle = Common.Controls.SipSimpleButton.SipSimpleButtonStyle.image
        Me.BackGroundStyle = Common.Controls.SipToolStripButtonControl.SipToolButtonBGStyle.style
        Me.ToolTip = stat.Text
        If stat.IconImage IsNot Nothing Then
            ' Icons larger than 16 px in either dimension are scaled to exactly 16x16, so a 32x16
            ' icon loses its aspect ratio; smaller icons are used as they are, and a missing icon
            ' leaves the button without an image.
            If stat.IconImage.Height > 16 Or stat.IconImage.Width > 16 Then
                Me.Image = stat.IconImage.GetThumbnailImage(16, 16, Nothing, Nothing)
            Else
                Me.Image = stat.IconImage
            End If
        End If
    End Sub
End Class
