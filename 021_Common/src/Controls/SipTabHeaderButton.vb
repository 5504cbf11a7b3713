' Implements one tab header as a panel that swaps between two child layouts. Inactive, it shows a
' 20-pixel button docked to the bottom of the 24-pixel panel, with the close button placed inside
' it. Active, it shows a filled panel holding a label that paints its own gray border, with the
' close button on top and a white background. Clicks on the button raise Activated, and clicks on
' the close button raise Closing; the owner is expected to answer by calling SetActive or Active.
' Resizes keep the close button pinned to the right edge of whichever layout is showing.
Namespace Controls
Public Class SipTabHeaderButton
    Inherits Panel


    ''' <summary>
    ''' Raised when the inactive button is clicked and on every assignment to Active, even when the
    ''' state does not change.
    ''' </summary>
    Public Event Activated(ByVal sender As SipTabHeaderButton)
    Public Event Closing(ByVal sender As SipTabHeaderButton)

    ''' <summary>
    ''' When True, neither layout gets a close button.
    ''' </summary>
    Public IsPlusButton As Boolean = False

    Private WithEvents mButton As New SipToolStripButtonControl
    Private WithEvents mCloseButton As New SipToolStripButtonControl
    Private WithEvents mActPanel As New Panel
    Private WithEvents mLabel As New Label
    Private mActive As Boolean = False

    Sub New(ByVal inText As String, ByVal inWidth As Integer, ByVal inCloseIcon As Image, ByVal isPlus As Boolean)
        MyBase.new()
        IsPlusButton = isPlus
        Me.Height = 24
        Me.Width = inWidth
        Me.Dock = DockStyle.Left
        mButton.Height = 20
        mButton.Text = inText
        mButton.Dock = DockStyle.Bottom
        mButton.IsForToolStrip = False

        mLabel.Text = inText
        mLabel.Dock = DockStyle.Fill
        mLabel.AutoSize = False
        mLabel.TextAlign = ContentAlignment.MiddleCenter
        mActPanel.Dock = DockStyle.Fill
        mActPanel.Controls.Add(mLabel)
        mCloseButton.Width = 17
        mCloseButton.Image = inCloseIcon
        mCloseButton.ColorStyle = Constants.Colors.ColorStyle.red
        ' DoSetActive is called directly because SetActive would skip the call while mActive is
        ' already False, which would leave the panel with no children.
        DoSetActive(False)
    End Sub

    Public Property CloseIcon() As Image
        Get
            Return mCloseButton.Image
        End Get
        Set(value As Image)
            mCloseButton.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Position of this header among its parent's controls, or 0 when it has no parent.
    ''' </summary>
    Public ReadOnly Property ZIndex() As Integer
        Get
            If Me.Parent IsNot Nothing Then Return Me.Parent.Controls.GetChildIndex(Me)
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Only MiddleCenter and MiddleLeft are passed on to the button; any other alignment changes
    ''' the label only.
    ''' </summary>
    Public Sub SetTextAlign(ByVal a As ContentAlignment)
        mLabel.TextAlign = a

        If a = ContentAlignment.MiddleCenter Then
            mButton.TextAlign = SipSimpleButton.SipButtonTextAlign.center
        ElseIf a = ContentAlignment.MiddleLeft Then
            mButton.TextAlign = SipSimpleButton.SipButtonTextAlign.left
        End If
    End Sub

    Public Sub SetActive(ByVal inIsActive As Boolean)
        If inIsActive <> mActive Then
            DoSetActive(inIsActive)
        End If
    End Sub

    Private Sub DoSetActive(ByVal inIsActive As Boolean)
        mActive = inIsActive
        ' The children are cleared and re-added on every switch, so only one of the button or the
        ' active panel is ever hosted at a time, and the close button moves between them.
        Me.Controls.Clear()

        If mActive Then
            Me.Controls.Add(mActPanel)
            If IsPlusButton = False Then
                mActPanel.Controls.Add(mCloseButton)
                ' Index 0 puts the close button in front of the filled label so it is not hidden
                ' behind it.
                mActPanel.Controls.SetChildIndex(mCloseButton, 0)
            End If
            mCloseButton.FixedBackColor = Color.White
            mCloseButton.UseFixedBackColor = True
            Me.BackColor = Color.White
        Else
            Me.Controls.Add(mButton)
            ' The plus button gets no close button in the inactive look, nor in the active look.
            If IsPlusButton = False Then
                mButton.Controls.Add(mCloseButton)
                mCloseButton.UseFixedBackColor = False
            End If
            Me.BackColor = Color.Transparent
        End If

        UpdateCloseButtonSize()
    End Sub

    Public Property Active() As Boolean
        Get
            Return mActive
        End Get
        Set(ByVal value As Boolean)
            ' Activated is raised after SetActive even when the value is unchanged.
            SetActive(value)
            RaiseEvent Activated(Me)
        End Set
    End Property

    Private Sub mButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mButton.Click
        RaiseEvent Activated(Me)
    End Sub

    ''' <summary>
    ''' Draws left, top and right borders only, leaving the bottom open so the active tab appears
    ''' joined to the content below it.
    ''' </summary>
    Private Sub mLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mLabel.Paint
        e.Graphics.DrawLine(Pens.Gray, 0, 0, 0, mLabel.Height)
        e.Graphics.DrawLine(Pens.Gray, 0, 0, mLabel.Width, 0)
        e.Graphics.DrawLine(Pens.Gray, mLabel.Width - 1, 0, mLabel.Width - 1, mLabel.Height)
    End Sub

    ''' <summary>
    ''' Docking changes the widths of the button and the label, so the close button is moved again
    ''' whenever either one is resized.
    ''' </summary>
    Private Sub mButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mButton.Resize, mLabel.Resize
        UpdateCloseButtonSize()
    End Sub

    ''' <summary>
    ''' Keeps the 17-pixel close button flush with the right edge. For example, an active header 100
    ''' wide puts it at x = 100 - 17 - 1 = 82 with a height of 23. Inactive, it sits at
    ''' mButton.Width - 17 with a height of 18.
    ''' </summary>
    Private Sub UpdateCloseButtonSize()
        If mActive Then
            mCloseButton.Location = New Point(Me.Width - mCloseButton.Width - 1, 1)
            mCloseButton.Height = Me.Height - 1
        Else
            mCloseButton.Location = New Point(mButton.Width - mCloseButton.Width, 1)
            mCloseButton.Height = mButton.Height - 2
        End If
    End Sub

    Private Sub mCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mCloseButton.Click
        RaiseEvent Closing(Me)
    End Sub

    Public Property Text() As String
        Get
            Return mLabel.Text
        End Get
        Set(ByVal value As String)
            mLabel.Text = value
            mButton.Text = value
        End Set
    End Property

End Class
End Namespace
