' Builds a scroll bar from three child controls: two arrow buttons docked at the ends, and a thumb
' button inside a fill panel that forms the track. Maximum, Value and WindowSize share one unit,
' and their setters call UpdateScrollButton, which sizes the thumb from WindowSize relative to
' Maximum and places it in proportion to Value. Dragging the thumb works the other way and turns
' its pixel offset back into Value. An arrow click steps by SmallChange once, while holding the
' track starts a ScrollHandler thread that repeats LargeChange steps through Invoke until the
' mouse is released. Every user-driven change raises ValueChanged.
Namespace Controls
Public Class SipScrollBar
    Inherits System.Windows.Forms.UserControl

    Private Class ScrollButton
        Inherits SipSimpleButton

        Sub New(ByVal inImage As Image)
            MyBase.New()

            Me.Image = inImage
        End Sub

        Protected Overrides Sub DrawImage(ByVal g As Graphics)
            ' Center the image
            If IsNothing(Me.Image) = False Then
                ' The / operator yields a Double that is rounded on assignment. For example, a 15
                ' px button with a 9 px image gives 7.5 - 4.5 = 3.
                Dim imageLeft As Integer = ((Me.Width) / 2) - (Me.Image.Width / 2)
                Dim imageTop As Integer = ((Me.Height) / 2) - (Me.Image.Height / 2)
                g.DrawImage(Me.Image, imageLeft, imageTop)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Raises a fixed step every 100 ms on its own thread while the track is held. Each instance
    ''' owns one thread, which Start starts, so every press needs a new instance.
    ''' </summary>
    Private Class ScrollHandler
        Public Event Scroll(ByVal plusValue As Integer)

        Private mThread As New System.Threading.Thread(AddressOf TH_Scroll)
        Private mCancelled As Boolean = False
        Private mPlusValue As Integer = 0

        Public Sub New(ByVal inPlusValue As Integer)

            mPlusValue = inPlusValue
        End Sub

        Public Sub Start()
            mThread.Start()
        End Sub

        Public Sub Cancel()
            mCancelled = True
        End Sub

        Private Sub TH_Scroll()
            Try
                ' The loop raises before it sleeps, so a press steps once right away. After
                ' Cancel, the loop ends once the current sleep finishes. Scroll fires on this
                ' worker thread, not on the UI thread.
                Do While mCancelled = False
                    RaiseEvent Scroll(mPlusValue)
                    System.Threading.Thread.Sleep(100)
                Loop
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

    End Class

    Public Enum ScrollDirection
        Vertical = 1
        Horizontal = 2
    End Enum

    Private WithEvents mUp As New ScrollButton(Nothing)
    Private WithEvents mDown As New ScrollButton(Nothing)
    Private WithEvents mScroll As New SipSimpleButton
    Protected WithEvents mScrollPanel As New Panel

    Private mDirection As ScrollDirection = ScrollDirection.Vertical
    Private mWindowSize As Integer = 0
    Private mMaximum As Integer = 100
    Private mValue As Integer = 0
    ''' <summary>
    ''' SmallChange is applied once per arrow click and LargeChange once per repeat while the track
    ''' is held. Both are in Value units, not pixels.
    ''' </summary>
    Private mSmallChange As Integer = 40
    Private mLargeChange As Integer = 200

    Private mMouseDown As Boolean = False
    ''' <summary>
    ''' Holds the pointer position inside the thumb at press time, along the scroll axis, so later
    ''' mouse moves can be turned into a drag distance.
    ''' </summary>
    Private mMouseP As Integer = 0
    Private WithEvents mScrollHandler As ScrollHandler = Nothing

    Public Event ValueChanged(ByVal sender As SipScrollBar)

    Public Sub New(ByVal inDirection As ScrollDirection)
        MyBase.New()

        mDirection = inDirection
        InitGui(inDirection)
        Me.UpdateScrollButton()
    End Sub

    Public Property Direction() As ScrollDirection
        Get
            Return mDirection
        End Get

        Set(ByVal value As ScrollDirection)
            mDirection = value
            Me.InitGui(value)
        End Set
    End Property

    Private Sub InitGui(ByVal inDirection As ScrollDirection)

        mScroll.BackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal
        mScrollPanel.Dock = DockStyle.Fill

        If inDirection = ScrollDirection.Vertical Then
            mUp.Image = Nothing
            mDown.Image = Nothing

            mUp.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.arrowUp
            mDown.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.arrowDown

            mUp.Dock = DockStyle.Top
            mDown.Dock = DockStyle.Bottom
            mUp.BackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal
            mDown.BackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal

            mUp.Height = 15
            mDown.Height = 15

            Me.Width = 15
        Else
            mUp.Image = Nothing
            mDown.Image = Nothing

            mUp.Dock = DockStyle.Left
            mDown.Dock = DockStyle.Right
            mUp.Width = 15
            mDown.Width = 15

            Me.Height = 15
        End If

        ' The arrows are added after the Fill panel, so they are docked first and claim their
        ' edges, and the panel takes only the space between them. Clearing first keeps a direction
        ' change from adding the children twice.
        mScrollPanel.Controls.Clear()
        Me.Controls.Clear()
        mScrollPanel.Controls.Add(mScroll)
        Me.Controls.Add(mScrollPanel)
        Me.Controls.Add(mUp)
        Me.Controls.Add(mDown)
    End Sub

    Private Sub UpdateScrollButton()
        ' height is the thumb's length along the scroll axis and top is its offset along that axis
        ' (Left when horizontal). 15 px is the minimum length.
        Dim height As Integer = 15
        Dim top As Integer = 0

        If Me.Direction = ScrollDirection.Vertical Then
            ' Calculate height
            If mMaximum > 0 Then
                If mWindowSize > 0 Then
                    If mMaximum < mWindowSize Then
                        ' Example: a 100 px track, Maximum 300 and WindowSize 100 give 100 *
                        ' 100/300 = 33 px, and Value 100 then gives top = 100/300 * (100 - 33) =
                        ' 22. When WindowSize exceeds Maximum, the ratio uses their sum, so the
                        ' thumb stays shorter than the track.
                        height = mScrollPanel.Height * (mWindowSize / (mMaximum + mWindowSize))
                    Else
                        height = mScrollPanel.Height * (mWindowSize / mMaximum)
                    End If
                End If
                ' Position is Value / Maximum of the free travel, measured with the thumb's
                ' new length. With Maximum 0 or less, the thumb stays 15 px long at the start.
                If height < 15 Then height = 15

                ' Calculate top
                top = (mValue / (mMaximum)) * (mScrollPanel.Height - height)
            End If

            ' These clamps keep the thumb inside the track: it is never longer than the track, and
            ' its end never passes the far edge, for example when Value exceeds Maximum.
            If height > mScrollPanel.Height Then
                height = mScrollPanel.Height
                top = 0
            End If
            If top + height > mScrollPanel.Height Then
                top = mScrollPanel.Height - height
            End If

            ' Set the scroll button
            mScroll.Width = mScrollPanel.Width
            mScroll.Height = height
            mScroll.Top = top
            mScroll.Left = 0
        Else
            ' Calculate height
            If mMaximum > 0 Then
                If mWindowSize > 0 Then
                    ' Unlike the vertical branch, this uses WindowSize / Maximum with no sum case.
                    ' A window wider than Maximum therefore becomes a thumb that fills the track
                    ' through the clamp below.
                    height = mScrollPanel.Width * (mWindowSize / (mMaximum))
                End If
                If height < 15 Then height = 15

                ' Calculate top
                top = (mValue / (mMaximum)) * (mScrollPanel.Width - height)
            End If

            If height > mScrollPanel.Width Then
                height = mScrollPanel.Width
                top = 0
            End If
            If top + height > mScrollPanel.Width Then
                top = mScrollPanel.Width - height
            End If

            ' Set the scroll button
            mScroll.Height = mScrollPanel.Height
            mScroll.Width = height
            mScroll.Left = top
            mScroll.Top = 0
        End If
    End Sub

    Public Property Maximum() As Integer
        Get
            Return mMaximum
        End Get
        Set(ByVal value As Integer)
            mMaximum = value
            Me.UpdateScrollButton()
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return mValue
        End Get
        Set(ByVal value As Integer)
            ' The value is stored as given and is not clamped to 0..Maximum. UpdateScrollButton
            ' only keeps the thumb on the track, and no ValueChanged is raised for values set from
            ' code.
            mValue = value
            Me.UpdateScrollButton()
        End Set
    End Property

    Public Property WindowSize() As Integer
        Get
            Return mWindowSize
        End Get
        Set(ByVal value As Integer)
            mWindowSize = value
            Me.UpdateScrollButton()
        End Set
    End Property

    Public Property SmallChange() As Integer
        Get
            Return mSmallChange
        End Get

        Set(ByVal value As Integer)
            ' The value is only stored here and is read on the next arrow click or track press.
            mSmallChange = value
        End Set
    End Property

    Public Property LargeChange() As Integer
        Get
            Return mLargeChange
        End Get
        Set(ByVal value As Integer)
            mLargeChange = value
        End Set
    End Property

#Region "Private methods"

    Private Sub ScrollBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.UpdateScrollButton()
    End Sub

    Private Sub mScroll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScroll.MouseDown
        mMouseDown = True

        If Me.Direction = ScrollDirection.Vertical Then
            mMouseP = e.Y
        Else
            mMouseP = e.X
        End If
    End Sub

    Private Sub mScroll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScroll.MouseUp
        mMouseDown = False
    End Sub

    Private Sub mScroll_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScroll.MouseMove

        If mMouseDown Then
            If Me.Direction = ScrollDirection.Vertical Then
                ' e.Y is relative to the thumb, which moves with the pointer, so e.Y - mMouseP is
                ' the distance dragged since the last move.
                Dim newTop As Integer = mScroll.Top + e.Y - mMouseP

                If newTop < 0 Then
                    newTop = 0
                End If

                If newTop + mScroll.Height > mScrollPanel.Height Then
                    newTop = mScrollPanel.Height - mScroll.Height
                End If
                mScroll.Top = newTop

                ' Reaching the far end sets exactly Maximum instead of a rounded value. This
                ' branch also covers a thumb that fills the track, where the free travel is 0 and
                ' the division below would have a zero divisor. Example: 67 px of travel, Maximum
                ' 300 and newTop 33 give 33/67 * 300 = 148.
                If newTop = mScrollPanel.Height - mScroll.Height Then
                    mValue = mMaximum
                Else
                    mValue = (newTop / (mScrollPanel.Height - mScroll.Height)) * mMaximum
                End If
            Else
                Dim newleft As Integer = mScroll.Left + e.X - mMouseP

                If newleft < 0 Then
                    newleft = 0
                End If

                If newleft + mScroll.Width > mScrollPanel.Width Then
                    newleft = mScrollPanel.Width - mScroll.Width
                End If
                mScroll.Left = newleft

                If newleft = mScrollPanel.Width - mScroll.Width Then
                    mValue = mMaximum
                Else
                    mValue = (newleft / (mScrollPanel.Width - mScroll.Width)) * mMaximum
                End If
            End If
            ' This is raised on every move while the button is held, even when the value did not
            ' change.
            RaiseEvent ValueChanged(Me)
        End If
    End Sub

    Private Sub mScrollPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScrollPanel.MouseDown
        ' A press on the track before the thumb steps backward, and a press anywhere else steps
        ' forward. Presses on the thumb itself go to the thumb's handlers, not here. The stepping
        ' repeats until the mouse button is released.
        If IIf(Me.Direction = ScrollDirection.Vertical, mScroll.Top, mScroll.Left) > _
            IIf(Me.Direction = ScrollDirection.Vertical, e.Y, e.X) Then
            ' Scroll up
            Me.StartScroll(mLargeChange * -1)
        Else
            'Scroll down
            Me.StartScroll(mLargeChange)
        End If
    End Sub

    Private Sub mScrollPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScrollPanel.MouseUp
        Me.CancelScroll()
    End Sub

    Private Sub mUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mUp.Click, mUp.DoubleClick
        Me.DoScroll(mSmallChange * -1)
    End Sub

    Private Sub mDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDown.Click, mDown.DoubleClick
        Me.DoScroll(mSmallChange)
    End Sub

    ''' <summary>
    ''' The old handler is cancelled first, so two threads never step at once. Assigning the
    ''' WithEvents field hooks Scroll on the new handler.
    ''' </summary>
    Private Sub StartScroll(ByVal plusValue As Integer)

        ' Cancel any existing scrolling
        Me.CancelScroll()

        ' Create a new scroll handler
        mScrollHandler = New SipScrollBar.ScrollHandler(plusValue)
        mScrollHandler.Start()
    End Sub

    Private Sub CancelScroll()
        If Not (mScrollHandler Is Nothing) Then
            mScrollHandler.Cancel()
            ' Clearing the WithEvents field also detaches its Scroll handler, so a step raised by
            ' the old thread after this point no longer reaches DoScroll.
            mScrollHandler = Nothing
        End If
    End Sub

    Private Sub mScrollHandler_Scroll(ByVal plusValue As Integer) Handles mScrollHandler.Scroll
        ' Scroll arrives on the worker thread. Invoke runs DoScroll on the UI thread and blocks
        ' the worker until it finishes, so the thumb update and the ValueChanged handlers run on
        ' the UI thread.
        Me.Invoke(New MethodInvoker(Sub() Me.DoScroll(plusValue)))
    End Sub

    Private Sub DoScroll(ByVal plusValue As Integer)

        ' Adds the step, then clamps the result to 0..Maximum. For example, Value 280 plus
        ' SmallChange 40 with Maximum 300 gives 300.
        mValue += plusValue

        If mValue < 0 Then
            mValue = 0
        End If

        If mValue > mMaximum Then
            mValue = mMaximum
        End If

        Me.UpdateScrollButton()

        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub mScrollPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mScrollPanel.Paint
        Me.OnScrollPanelPaint(sender, e)
    End Sub

    ''' <summary>
    ''' Empty by default. Subclasses override it to draw on the track, and it receives every Paint
    ''' of the panel.
    ''' </summary>
    Protected Overridable Sub OnScrollPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Custom designed Scroll bars can override this
    End Sub

#End Region

End Class
End Namespace
