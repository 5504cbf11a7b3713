' A button built on a Panel that draws everything itself: a two-part gradient or solid background,
' a border with optional corner pixels, and a foreground chosen by ButtonStyle. The foreground is
' either a drawn glyph (plus, close, play, arrows and others), a checkbox bitmap, a radio circle,
' or an image with text. Mouse and keyboard handlers keep two flags, mDown and mHover, which
' MState turns into a normal, hover or down state that picks the colours and border pens. Most
' setters and input events call PaintNow, which draws at once through CreateGraphics, while
' OnPaint goes through the same PaintButton path with calledFromPaint set. Check, radio and toggle
' styles flip Checked on click through a cancellable CheckedChanged event. A press followed by
' enough movement asks PreDragDrop handlers for data before starting a drag.
Imports System.ComponentModel
Imports Common.Controls.Constants

Namespace Controls
''' <summary>
''' Panel supplies the container behaviour, and all visuals come from PaintButton.
''' ISupportInitialize is implemented with empty bodies, so designer setup gets no batching and each
''' setter still repaints at once.
''' </summary>
Public Class SipSimpleButton
    Inherits Panel
    Implements ISupportInitialize

    ''' <summary>
    ''' Only this constructor turns on user painting and double buffering, so the parameterless
    ''' constructor leaves the Panel's default styles in place.
    ''' </summary>
    Public Sub New(ByVal inButtonText As String)

        MyBase.New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Me.DoubleBuffered = True

        ' This goes through the overridden Text property, so the caption lands in meText and a
        ' repaint is attempted before Init sets the font.
        Me.Text = inButtonText
        Init()
    End Sub

    Public Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' Selects which glyph or layout DrawForeground produces; normal means image plus text.
    ''' </summary>
    Protected meButtonStyle As SipSimpleButtonStyle = SipSimpleButtonStyle.normal
    ''' <summary>
    ''' Passed to Constants.Colors.GetColor and to the border pen and brush properties to pick the
    ''' colour family.
    ''' </summary>
    Protected meColorStyle As Constants.Colors.ColorStyle = Constants.Colors.ColorStyle.blue
    Protected meTextAlign As SipButtonTextAlign = SipButtonTextAlign.center
    Protected meImageAlign As SipButtonImageAlign = SipButtonImageAlign.left
    ''' <summary>
    ''' A state value that DrawGradientBackGround uses in place of the live state while the mouse is
    ''' neither over nor pressing the button.
    ''' </summary>
    Protected meFixedMState As MouseState = MouseState.none

    ' drawstuff
    Protected meText As String = ""
    Protected meImage As Image
    ''' <summary>
    ''' Written by DrawRadio on each paint with the circle's bounds.
    ''' </summary>
    Protected meCheckRectangle As Rectangle = Nothing

    ' drag/click-stuff
    Protected mDownPos As Point
    ''' <summary>
    ''' True between press and release; DrawBackGround also forces it to match Checked for the
    ''' toggle style, and it takes priority over mHover in MState.
    ''' </summary>
    Protected mDown As Boolean
    Protected mHover As Boolean

    ' backgroundstyle
    Private meBackgroundGradientStyle As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
    Private meAllowDrag As Boolean = False
    Private meDrawEdge As Boolean = True
    Private meDrawBorder As Boolean = True
    Private meUseFixedBackColor As Boolean = False
    Private meShowFocus As Boolean = True
    Private meChecked As Boolean = False
    Private meGlowEnabled As Boolean = False

    ' tooltip
    Private meToolTip As String = ""

    Private meAllowUncheck As Boolean = True

    ''' <summary>
    ''' Created on the first non-blank ToolTip value and reused after that.
    ''' </summary>
    Private meToolTipHandler As ToolTip = Nothing

    ''' <summary>
    ''' Raised before Checked changes; a handler sets cancel to True to keep the old value.
    ''' </summary>
    Public Event CheckedChanged(ByVal sender As Object, ByVal newCheckState As Boolean, ByRef cancel As Boolean)

    ''' <summary>
    ''' Raised once the drag threshold is passed. Data starts as Nothing and no drag starts unless a
    ''' handler supplies a DataObject; allowedEffects starts as All and may be narrowed.
    ''' </summary>
    Public Event PreDragDrop(ByRef data As DataObject, ByRef allowedEffects As DragDropEffects)

    Private doNoGlowPaint As Boolean = False 'needed to make a hoverbackground without an glow to get the color at a certain point

    ''' <summary>
    ''' When False, PaintButton draws nothing, including from OnPaint.
    ''' </summary>
    Private mRepaintEnabled As Boolean = True

    ''' <summary>
    ''' Shared by both constructors. Nothing for a Color is Color.Empty, which lets the control take
    ''' its back colour from its parent.
    ''' </summary>
    Private Sub Init()

        Me.BackColor = Nothing
        Me.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' When False, a click on an already checked check, radio or toggle button leaves it checked,
    ''' which is how radio-like groups keep one item on.
    ''' </summary>
    Public Property AllowUncheck() As Boolean
        Get
            Return Me.meAllowUncheck
        End Get
        Set(ByVal value As Boolean)
            meAllowUncheck = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return Me.meChecked
        End Get
        Set(ByVal value As Boolean)
            SetChecked(value, True)
        End Set
    End Property
    ''' <summary>
    ''' Raises the event first so a handler can veto the change. The repaint happens even when the
    ''' change is cancelled or doRaiseEvent is False. Passing False lets code set the state without
    ''' notifying listeners.
    ''' </summary>
    Public Sub SetChecked(inChecked As Boolean, doRaiseEvent As Boolean)
        Dim cancel As Boolean = False
        If doRaiseEvent Then
            RaiseEvent CheckedChanged(Me, inChecked, cancel)
        End If
        If Not cancel Then
            Me.meChecked = inChecked
        End If
        PaintNow()
    End Sub

    Public Property AllowDrag() As Boolean
        Get
            Return Me.meAllowDrag
        End Get
        Set(ByVal value As Boolean)
            Me.meAllowDrag = value
        End Set
    End Property

    Public Property ShowFocus() As Boolean
        Get
            Return Me.meShowFocus
        End Get
        Set(ByVal value As Boolean)
            Me.meShowFocus = value
        End Set
    End Property

    Public Property GlowEnabled() As Boolean
        Get
            Return Me.meGlowEnabled
        End Get
        Set(ByVal value As Boolean)
            Me.meGlowEnabled = value
        End Set
    End Property

    Public Property DrawEdge() As Boolean
        Get
            Return Me.meDrawEdge
        End Get
        Set(ByVal value As Boolean)
            Me.meDrawEdge = value
        End Set
    End Property

    Public Property PaintBorder() As Boolean
        Get
            Return Me.meDrawBorder
        End Get
        Set(ByVal value As Boolean)
            Me.meDrawBorder = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the fallback state for the gradient; see DrawGradientBackGround.
    ''' </summary>
    Public Property FixedMStat() As MouseState
        Get
            Return meFixedMState
        End Get
        Set(ByVal value As MouseState)
            meFixedMState = value
            PaintNow()
        End Set
    End Property

    ''' <summary>
    ''' When True and the button is in the normal state, the background is a flat fill in BackColor
    ''' instead of the gradient. Hover and down still use the gradient.
    ''' </summary>
    Public Property UseFixedBackColor() As Boolean
        Get
            Return Me.meUseFixedBackColor
        End Get
        Set(ByVal value As Boolean)
            Me.meUseFixedBackColor = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True)> Public Property BackgroundGradientStyle() As Drawing2D.LinearGradientMode
        Get
            Return Me.meBackgroundGradientStyle
        End Get
        Set(ByVal value As Drawing2D.LinearGradientMode)
            Me.meBackgroundGradientStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Another name for the base BackColor, which is the colour used by DrawSimpleBackGround.
    ''' </summary>
    Public Property FixedBackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return Me.meImage
        End Get
        Set(ByVal value As Image)
            Me.meImage = value
        End Set
    End Property

    ''' <summary>
    ''' Choosing close also switches ColorStyle to red through the property, so the colour repaint
    ''' and this setter's own PaintNow both run.
    ''' </summary>
    Public Property ButtonStyle() As SipSimpleButtonStyle
        Get
            Return meButtonStyle
        End Get
        Set(ByVal value As SipSimpleButtonStyle)
            meButtonStyle = value
            If value = SipSimpleButtonStyle.close Then
                ColorStyle = Constants.Colors.ColorStyle.red
            End If
            PaintNow()
        End Set
    End Property

    Public Property TextAlign() As SipButtonTextAlign
        Get
            Return meTextAlign
        End Get
        Set(ByVal value As SipButtonTextAlign)
            meTextAlign = value
            PaintNow()
        End Set
    End Property

    Public Property ImageAlign() As SipButtonImageAlign
        Get
            Return meImageAlign
        End Get
        Set(ByVal value As SipButtonImageAlign)
            meImageAlign = value
            PaintNow()
        End Set
    End Property

    Public Property ColorStyle() As Constants.Colors.ColorStyle
        Get
            Return meColorStyle
        End Get
        Set(ByVal value As Constants.Colors.ColorStyle)
            meColorStyle = value
            PaintNow()
        End Set
    End Property


    ''' <summary>
    ''' Reads and writes the base Text, which the overridden Text property below never touches. The
    ''' two therefore hold separate strings, and only meText is drawn.
    ''' </summary>
    Public Overridable Property ButtonText() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' A blank or whitespace value only clears the displayed tip on an existing handler; meToolTip
    ''' is left as it was. Any other value creates the handler if needed and registers the text for
    ''' this control.
    ''' </summary>
    Public Property ToolTip() As String
        Get
            Return meToolTip
        End Get
        Set(ByVal value As String)
            If value.Trim.Length = 0 Then
                If Not meToolTipHandler Is Nothing Then
                    meToolTipHandler.SetToolTip(Me, "")
                End If
            Else
                If meToolTipHandler Is Nothing Then
                    meToolTipHandler = New ToolTip()
                End If

                meToolTip = value

                meToolTipHandler.SetToolTip(Me, meToolTip)
            End If
        End Set
    End Property

    ' drawstuff
    <EditorBrowsable(EditorBrowsableState.Always), Browsable(True)> Public Overrides Property Text() As String
        Get
            Return meText
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as an empty string so DrawText and its "#rbrckt#" comparison
            ' always have a string to work with.
            If value Is Nothing Then value = ""
            meText = value

            PaintNow()
        End Set
    End Property

    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            ' A Nothing font is ignored, but a repaint is still attempted.
            If Not value Is Nothing Then
                MyBase.Font = value
            End If
            PaintNow()
        End Set
    End Property

    ''' <summary>
    ''' Pressed wins over hover. A button that is pressed while the pointer has left it still
    ''' reports down.
    ''' </summary>
    Protected ReadOnly Property MState() As MouseState
        Get
            If mDown Then
                Return MouseState.down
            Else
                If mHover Then
                    Return MouseState.hover
                Else
                    Return MouseState.normal
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Once a drag is under way the pressed look is dropped, because the release that ends the drag
    ''' goes to the drag operation rather than producing a MouseUp here.
    ''' </summary>
    Private Sub Me_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback
        mDown = False
    End Sub

    Private Sub Me_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.Click
        ' For these three styles each click flips Checked through the property, so CheckedChanged
        ' is raised and may cancel. Other styles only get the standard Click event.
        If ButtonStyle = SipSimpleButtonStyle.check Or Me.ButtonStyle = SipSimpleButtonStyle.radio Or ButtonStyle = SipSimpleButtonStyle.toggle Then

            If Checked Then
                If AllowUncheck Then
                    Checked = False
                End If
            Else
                Checked = True
            End If
        End If

    End Sub

    Private Sub Me_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        mDown = True
        mDownPos = New Point(e.X, e.Y)
        PaintNow()
    End Sub
    ''' <summary>
    ''' While pressed, no repaint happens, so the pressed look stays until release. MouseLeft is
    ''' then called as an override hook.
    ''' </summary>
    Private Sub Me_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        mHover = False
        If Not mDown Then
            PaintNow()
        End If
        Me.MouseLeft()
    End Sub
    ''' <summary>
    ''' Same rule as on leave: a pressed button is not repainted on re-entry.
    ''' </summary>
    Private Sub Me_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        mHover = True
        If Not mDown Then
            PaintNow()
        End If
    End Sub
    Private Sub Me_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        mDown = False
        PaintNow()
    End Sub
    ''' <summary>
    ''' Distance is measured per axis as an absolute value. For example, a press at (10,10) and a
    ''' move to (19,12) gives dx 9 and dy 2, and since 9 exceeds 7 the drag is offered. A move to
    ''' (16,16) gives 6 and 6, so nothing happens yet.
    ''' </summary>
    Private Sub SipSimpleButton_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            If mDown And meAllowDrag Then
                Dim dx As Integer = e.X - mDownPos.X
                Dim dy As Integer = e.Y - mDownPos.Y
                If dx < 0 Then dx = 0 - dx
                If dy < 0 Then dy = 0 - dy
                If (dx > 7) Or (dy > 7) Then
                    Dim mData As DataObject = Nothing
                    Dim allowedEffects As DragDropEffects = DragDropEffects.All
                    RaiseEvent PreDragDrop(mData, allowedEffects)
                    If Not mData Is Nothing Then
                        Me.DoDragDrop(mData, allowedEffects)
                    End If
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        PaintNow()
    End Sub
    ''' <summary>
    ''' The paint path passes calledFromPaint so the transparent-background shortcut in PaintButton
    ''' is not taken here.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        PaintButton(pevent.Graphics, True)
    End Sub
    Private Sub Me_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        PaintNow()
    End Sub
    Private Sub Me_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        PaintNow()
    End Sub
    ''' <summary>
    ''' Space is mapped to a left-button MouseDown through the base method, which raises MouseDown
    ''' and so runs the press handler that sets mDown and paints the pressed look.
    ''' </summary>
    Private Sub SipSimpleButton_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Space Then
            MyBase.OnMouseDown(New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        End If
    End Sub
    ''' <summary>
    ''' A fast second click is raised as an ordinary Click instead of a double click, so check and
    ''' toggle styles flip again and callers see every click.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub
    ''' <summary>
    ''' Space releases the pressed state and raises Click; Return raises Click without touching
    ''' mDown. Both go through the base OnClick, so the Click handler above toggles checkable
    ''' styles.
    ''' </summary>
    Private Sub SipSimpleButton_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Space Then
            mDown = False
            MyBase.OnClick(New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        ElseIf e.KeyCode = Keys.Return Then
            MyBase.OnClick(New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        End If
        PaintNow()
    End Sub

    ''' <summary>
    ''' Empty hook called at the end of MouseLeave for derived classes.
    ''' </summary>
    Protected Overridable Sub MouseLeft()
    End Sub

    Protected Overridable Sub MousePickedUp()
    End Sub

    ''' <summary>
    ''' Returns Nothing after reporting if the graphics object cannot be created. PaintButton checks
    ''' for Nothing, and a Using block with Nothing skips disposal.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Function GetGraphicsObject() As Graphics
        Try
            Return Me.CreateGraphics
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Draws straight onto the control, outside the normal paint cycle, so visual changes show at
    ''' once without waiting for an invalidation.
    ''' </summary>
    Private Sub PaintNow()
        Using g As Graphics = Me.GetGraphicsObject()
            PaintButton(g)
        End Using
    End Sub

    Public Sub SetRepaintEnabled(ByVal isEnabled As Boolean)
        mRepaintEnabled = isEnabled
    End Sub


    ''' <summary>
    ''' Order matters: the background is painted first, then the border over its edge pixels, then
    ''' the foreground on top.
    ''' </summary>
    Protected Overridable Sub PaintButton(ByVal g As Graphics, Optional calledFromPaint As Boolean = False)
        If mRepaintEnabled Then
            Dim doPaint As Boolean = True
            If Not g Is Nothing Then

                ' For a transparent fixed background in the normal state, an immediate draw cannot
                ' show what lies behind. This case invalidates the button and the matching area of
                ' the parent so both repaint through OnPaint, and skips its own background and
                ' border.
                If Not calledFromPaint AndAlso Me.UseFixedBackColor AndAlso Me.BackColor = Color.Transparent AndAlso Me.MState = MouseState.normal Then
                    If Me.Parent IsNot Nothing AndAlso Not Me.DesignMode Then
                        Me.Invalidate(Me.Bounds, True)
                        Me.Parent.Invalidate(Me.Bounds, True)
                    End If
                    doPaint = False
                End If
                ' In design mode the background and border are always drawn, so the control stays
                ' visible in the designer.
                If Me.DesignMode Then doPaint = True
                If doPaint Then
                    DrawBackGround(g, 1)
                    ' end background
                    DrawBorder(g)
                End If

                ' foreground
                DrawForeground(g)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exactly one branch runs per style. The clear style matches none, so it shows only background
    ''' and border. Save and edit also set the tooltip text on every paint.
    ''' </summary>
    Protected Overridable Sub DrawForeground(ByVal g As Graphics)
        If meButtonStyle = SipSimpleButtonStyle.plus Then
            DrawPlusImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.minus Then
            DrawMinusImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.drag Then
            DrawDragImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.close Then
            DrawCloseImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.save Then
            DrawSaveImg(g)
            ToolTip = "save"
        ElseIf meButtonStyle = SipSimpleButtonStyle.copy Then
            DrawCopyImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.image Then
            DrawSaveImg(g, True)
        ElseIf meButtonStyle = SipSimpleButtonStyle.separator Then
            DrawSepImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.edit Then
            DrawEditImg(g)
            ToolTip = "edit"
        ElseIf meButtonStyle = SipSimpleButtonStyle.check Then
            DrawCheck(g)
            ' Check and radio styles start their text 24 pixels from the left to clear the
            ' indicator drawn at the left edge.
            DrawText(g, 24)
        ElseIf meButtonStyle = SipSimpleButtonStyle.radio Then
            DrawRadio(g)
            DrawText(g, 24)
        ElseIf meButtonStyle = SipSimpleButtonStyle.play Then
            DrawPlayImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.pause Then
            DrawPauseImg(g, False)
        ElseIf meButtonStyle = SipSimpleButtonStyle.stop Then
            DrawPauseImg(g, True)
        ElseIf meButtonStyle = SipSimpleButtonStyle.arrowUp Then
            DrawArrow(g, True)
        ElseIf meButtonStyle = SipSimpleButtonStyle.arrowDown Then
            DrawArrow(g, False)
        ElseIf meButtonStyle = SipSimpleButtonStyle.normal Or meButtonStyle = SipSimpleButtonStyle.toggle Then
            ' draw image
            Me.DrawImage(g)

            ' draw text
            If Not Image Is Nothing Then
                ' With an image on the left, text starts 4 pixels past the image width; for
                ' example, a 16-pixel image puts text at x 20. frontOfImage, centred or
                ' right-aligned images keep the text centred over the control.
                If Me.TextAlign = SipButtonTextAlign.frontOfImage Then
                    DrawText(g)
                ElseIf ImageAlign = SipButtonImageAlign.left Then
                    DrawText(g, Image.Width + 4)
                Else
                    DrawText(g)
                End If
            Else
                DrawText(g)

            End If
        End If
    End Sub

    ''' <summary>
    ''' For the toggle style, mDown is overwritten from meChecked on every background paint. A
    ''' checked toggle therefore renders and reports MState as down, and an unchecked one loses any
    ''' live press.
    ''' </summary>
    Protected Overridable Sub DrawBackGround(ByVal g As Graphics, Optional ByVal border As Integer = 1)
        If meButtonStyle = SipSimpleButtonStyle.toggle Then
            If meChecked Then
                mDown = True
            Else
                mDown = False
            End If
        End If
        ' A flat fill is used only in the normal state; hover and down always get the gradient,
        ' even with UseFixedBackColor set.
        If Me.UseFixedBackColor And Me.MState = MouseState.normal Then
            DrawSimpleBackGround(g, border)
        Else
            DrawGradientBackGround(g, border)
        End If
    End Sub
    Protected Overridable Sub DrawSimpleBackGround(ByVal g As Graphics, Optional ByVal border As Integer = 1)
        ' The fill leaves a border-wide margin on every side so the border lines drawn afterwards
        ' are not covered.
        Dim back As Rectangle = New Rectangle(border, border, Me.Width - border * 2, Me.Height - border * 2)
        Using br As New SolidBrush(Me.BackColor)
            g.FillRectangle(br, back)
        End Using
    End Sub

    ''' <summary>
    ''' Paints two halves with separate colour pairs from Constants.Colors.GetColor: the lower or
    ''' right half first with the last argument False, then the upper or left half with True. The
    ''' halves overlap by a few pixels so no seam shows.
    ''' </summary>
    Protected Overridable Sub DrawGradientBackGround(ByVal g As Graphics, Optional ByVal border As Integer = 1)
        ' calculate gradient0
        Dim back As Rectangle
        If Me.meBackgroundGradientStyle = Drawing2D.LinearGradientMode.Vertical Then
            ' With Height 24 and border 1, the lower part starts at y 11 and is 14 high, reaching
            ' the bottom edge. CType rounds halves to even, so Height 25 also gives a midpoint of
            ' 12.
            back = New Rectangle(border, CType(Me.Height / 2, Integer) - 1, Me.Width - border * 2, CType(Me.Height / 2, Integer) + 1 + border)
        ElseIf Me.meBackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal Then
            ' With Width 40 and border 1, the right part starts at x 18 and is 21 wide.
            back = New Rectangle(CType((Me.Width / 2), Integer) - 1 - border, border, CType(Me.Width / 2, Integer) + 1, Me.Height - border * 2)
        End If

        Dim meState As MouseState = MState
        ' The fixed state only replaces the live state when the button is in the normal state and
        ' the stored value is above zero. Hover and press still show their own colours.
        If meFixedMState > 0 AndAlso meState = MouseState.normal Then
            meState = meFixedMState
        End If

        Dim color1 As Color = Constants.Colors.GetColor(meColorStyle, meState, False).Color1
        Dim color2 As Color = Constants.Colors.GetColor(meColorStyle, meState, False).Color2

        Dim gBrush As Brush
        ' A control too small for a positive rectangle skips the fill, because LinearGradientBrush
        ' rejects empty rectangles.
        If back.Width > 0 And back.Height > 0 Then
            gBrush = New Drawing2D.LinearGradientBrush(back, color1, color2, Me.meBackgroundGradientStyle)
            g.FillRectangle(gBrush, back)
            gBrush.Dispose()
        End If
        ' calculate gradient1
        If Me.meBackgroundGradientStyle = Drawing2D.LinearGradientMode.Vertical Then
            ' With Height 24 and border 1, the upper part runs from y 1 and is 11 high, meeting
            ' the lower part that began at y 11.
            back = New Rectangle(border, border, Me.Width - border * 2, CType(Me.Height / 2, Integer) - border)
        Else
            back = New Rectangle(border, border, CType(Me.Width / 2, Integer) - border, Me.Height - border * 2)
        End If

        color1 = Constants.Colors.GetColor(meColorStyle, meState, True).Color1
        color2 = Constants.Colors.GetColor(meColorStyle, meState, True).Color2

        If back.Width > 0 And back.Height > 0 Then
            gBrush = New Drawing2D.LinearGradientBrush(back, color1, color2, Me.meBackgroundGradientStyle)
            g.FillRectangle(gBrush, back)
            gBrush.Dispose()
        End If
        ' draw bottomglow
        If Me.MState = MouseState.hover And Not doNoGlowPaint AndAlso Me.GlowEnabled Then
            DrawBottomGlow(g, border)
        End If



    End Sub

    ''' <summary>
    ''' Builds a small filled triangle around the centre. The Double results are rounded into
    ''' Integer. For a 20 by 20 button: up gives (6,12), (15,12), (10,7); down gives (7,8), (14,8),
    ''' (10,12).
    ''' </summary>
    Protected Overridable Sub DrawArrow(ByVal g As Graphics, ByVal isUp As Boolean)
        ' calculate boundaries
        Dim left As Integer = Me.Width / 2 - 3
        Dim top As Integer = Me.Height / 2 - 2
        Dim points(2) As Point
        If isUp Then
            top += 4
            left -= 1
            points(0) = New Point(left, top)
            points(1) = New Point(left + 9, top)
            points(2) = New Point(left + 4, top - 5)
        Else
            points(0) = New Point(left, top)
            points(1) = New Point(left + 7, top)
            points(2) = New Point(left + 3, top + 4)
        End If
        g.FillPolygon(Brushes.Black, points)
    End Sub

    ''' <summary>
    ''' Fades from transparent at the top to translucent white at the bottom across the lowest
    ''' quarter. With Height 24 and border 1, the band is 6 high starting at y 17.
    ''' </summary>
    Protected Overridable Sub DrawBottomGlow(ByVal g As Graphics, ByVal border As Integer)
        Dim heigth As Integer = Me.Height / 4
        Dim back As New Rectangle(border, Me.Height - heigth - border, Me.Width - border * 2, heigth)

        Dim color1 As Color = Color.Transparent
        Dim color2 As Color = Color.Transparent
        ' When reached from DrawGradientBackGround the state is always hover, so alpha 170 applies
        ' there; 160 is only used if an override calls this in another state.
        If MState = MouseState.hover Then
            color2 = Color.FromArgb(170, 255, 255, 255)
        Else
            color2 = Color.FromArgb(160, 255, 255, 255)
        End If
        Dim gBrush As Brush = New Drawing2D.LinearGradientBrush(back, color1, color2, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(gBrush, back)
        gBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the whole control into an off-screen bitmap with the glow suppressed and reads one
    ''' pixel. x and y must lie inside the control size, or GetPixel throws.
    ''' </summary>
    Private Function GetColorFromPoint(ByVal x As Integer, ByVal y As Integer) As Color
        'get the backgroundcolor of the control underneath this one, which makes transparrent backcolors possible
        Dim buff As New Bitmap(Me.Size.Width, Me.Size.Height)
        Dim colorToReturn As Color = Color.Transparent
        doNoGlowPaint = True
        Me.DrawToBitmap(buff, Me.ClientRectangle)
        colorToReturn = buff.GetPixel(x, y)
        doNoGlowPaint = False
        Return colorToReturn
    End Function

    ''' <summary>
    ''' Centres the image vertically. An image taller than the control gives a negative top, which
    ''' is reset to 2 so the top stays visible. For example, a 16-pixel image in a 24-pixel button
    ''' gets top 4.
    ''' </summary>
    Protected Overridable Sub DrawImage(ByVal g As Graphics)
        If Not Me.Image Is Nothing Then
            Dim top As Integer = Me.Height / 2 - Me.Image.Height / 2
            Dim left As Integer = 2

            If top < 0 Then top = 2

            If meImageAlign = SipButtonImageAlign.left Then
                left = 2
            ElseIf meImageAlign = SipButtonImageAlign.right Then
                ' Right alignment keeps a 2-pixel margin from the right edge, matching the left
                ' case.
                left = Me.Width - 2 - Me.Image.Width
            ElseIf meImageAlign = SipButtonImageAlign.center Then
                left = Me.Width / 2 - Me.Image.Width / 2
            End If

            g.DrawImage(Me.Image, left, top, Me.Image.Width, Me.Image.Height)

        End If
    End Sub

    ''' <summary>
    ''' Measures the caption on one line to centre it. For example, with Width 100 and text 40 wide,
    ''' sX is 50 minus 20, which is 30. A positive textPosition replaces that x; otherwise the left
    ''' alignment pins it to 2. rigthOfImage has no branch, so it keeps the centred x. A disabled
    ''' button draws in gray.
    ''' </summary>
    Protected Overridable Sub DrawText(ByVal g As Graphics, Optional ByVal textPosition As Integer = 0)
        If Not meText Is Nothing Then
            Dim noWrap As New StringFormat(StringFormatFlags.NoWrap)
            Dim textSize As SizeF = g.MeasureString(meText, Me.Font, CType(Me.Size, SizeF), noWrap)
            Dim width As Integer = Me.Width, height As Integer = Me.Height
            Dim sX As Integer = CType(width / 2, Integer) - (CType(textSize.Width / 2, Integer))
            Dim sY As Integer = CType(height / 2, Integer) - (CType(textSize.Height / 2, Integer))

            Dim textBrush As SolidBrush = New SolidBrush(Me.ForeColor)
            If Not Me.Enabled Then
                textBrush.Dispose()
                textBrush = New SolidBrush(Color.Gray)
            End If

            If textPosition > 0 Then
                sX = textPosition
            Else
                If meTextAlign = SipButtonTextAlign.left Then
                    sX = 2
                End If
                If meTextAlign = SipButtonTextAlign.center Or meTextAlign = SipButtonTextAlign.frontOfImage Then
                    sX = sX
                End If
            End If
            ' The sentinel text is never printed. Instead a ")" is drawn and five short lines form
            ' a hooked shape just right of it, always in black whatever Enabled is.
            If meText.Equals("#rbrckt#") Then
                'relevant for the opened right aligned folderitem: 
                Dim bracket = ")"
                textSize = g.MeasureString(bracket, Me.Font, CType(Me.Size, SizeF), noWrap)
                sY = CType(height / 2, Integer) - (CType(textSize.Height / 2, Integer))
                g.DrawString(bracket, Me.Font, Brushes.Black, New Point(sX, sY - 1))
                g.DrawLine(Pens.Black, sX + textSize.Width - 3, sY + 1 + textSize.Height / 3, sX + textSize.Width, sY + 1 + textSize.Height / 3)
                g.DrawLine(Pens.Black, sX + textSize.Width, sY + 1 + textSize.Height / 3, sX + textSize.Width, sY + 10 + textSize.Height / 3)
                g.DrawLine(Pens.Black, sX + textSize.Width - 6, sY + 10 + textSize.Height / 3, sX + textSize.Width, sY + 10 + textSize.Height / 3)
                g.DrawLine(Pens.Black, sX + textSize.Width - 6, sY + 10 + textSize.Height / 3, sX + textSize.Width - 4, sY + 8 + textSize.Height / 3)
                g.DrawLine(Pens.Black, sX + textSize.Width - 6, sY + 10 + textSize.Height / 3, sX + textSize.Width - 4, sY + 12 + textSize.Height / 3)
            Else
                g.DrawString(meText, Me.Font, textBrush, sX, sY)
            End If
            textBrush.Dispose()
            noWrap.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Uses a square of side Height minus 12 starting at (6,6). With Height 24 the side is 12. Stop
    ''' fills the whole square; pause draws two bars 4 wide, at x 6 and at x 14, because 6 plus 7.8
    ''' is rounded into the Integer rectangle.
    ''' </summary>
    Private Sub DrawPauseImg(g As Graphics, isStop As Boolean)
        Dim startX As Integer = 6
        Dim starty As Integer = 6
        Dim height As Integer = Me.Height - starty * 2
        Dim width As Integer = height

        Dim paintBrush As New SolidBrush(Color.FromArgb(68, 68, 68))
        If isStop Then
            g.FillRectangle(paintBrush, New Rectangle(startX, starty, width, height))
        Else
            g.FillRectangle(paintBrush, New Rectangle(startX, starty, width / 3, height))
            g.FillRectangle(paintBrush, New Rectangle(startX + width * 0.65, starty, width / 3, height))
        End If
    End Sub

    ''' <summary>
    ''' A right-pointing triangle whose width is 65 percent of its height. With Height 24 the points
    ''' are (6,6), (6,18) and (14,12). The brush chosen by Enabled replaces the gray one built above
    ''' it.
    ''' </summary>
    Private Sub DrawPlayImg(g As Graphics)
        Dim startX As Integer = 6
        Dim starty As Integer = 6
        Dim height As Integer = Me.Height - starty * 2
        Dim widthPoint As Integer = height * 0.65
        Dim paintBrush As Brush = New SolidBrush(Color.FromArgb(68, 68, 68))


        ' The caller's smoothing mode is saved and restored after the anti-aliased fill, so later
        ' drawing on the same Graphics is unaffected.
        Dim method As System.Drawing.Drawing2D.SmoothingMode = g.SmoothingMode
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        If Me.Enabled Then
            paintBrush = Brushes.Black
        Else
            paintBrush = Brushes.Gray
        End If

        Dim points(2) As Point
        points(0) = New Point(startX, starty)
        points(1) = New Point(startX, starty + height)
        points(2) = New Point(startX + widthPoint, starty + height / 2)

        g.FillPolygon(paintBrush, points)
        g.SmoothingMode = method
    End Sub

    ''' <summary>
    ''' A pencil outline drawn from fixed offsets at the top left plus positions scaled to a third
    ''' of the width. Its tip sits 8 and 5 pixels above the bottom edge.
    ''' </summary>
    Private Sub DrawEditImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width, height As Integer = Me.Height
        Dim paintPen As New Pen(Color.FromArgb(68, 68, 68))
        g.DrawLine(paintPen, 3, 5, 6, 3)
        g.DrawLine(paintPen, 3, 5, width \ 3, height - 8)
        g.DrawLine(paintPen, 6, 3, width \ 3 + 3, height - 8)
        g.DrawLine(paintPen, width \ 3 + 3, height - 8, width \ 3 + 3, height - 6)
        g.DrawLine(paintPen, width \ 3, height - 8, width \ 3 + 3, height - 6)
        g.DrawLine(paintPen, width \ 3 + 4, height - 5, width \ 3 + 8, height - 5)
    End Sub

    ''' <summary>
    ''' Both strokes span the middle of the control, inset by size divided by 3.5 on each end. For
    ''' 21 by 21 that is 6, so the strokes run from 6 to 15.
    ''' </summary>
    Private Sub DrawPlusImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width, height As Integer = Me.Height
        Dim pen As New Pen(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then
            pen = New Pen(Color.Gray)
        End If
        Dim y1 As Integer = CType(height / 3.5, Integer), y2 As Integer = height - CType(height / 3.5, Integer)
        Dim x1 As Integer = CType(width / 3.5, Integer), x2 As Integer = width - CType(width / 3.5, Integer)

        g.DrawLine(pen, CType(width / 2, Integer), y1, CType(width / 2, Integer), y2)
        g.DrawLine(pen, x1, CType(height / 2, Integer), x2, CType(height / 2, Integer))
    End Sub

    ''' <summary>
    ''' Buttons under 21 pixels in either direction use a fixed 4-pixel inset instead, so the line
    ''' keeps a visible length. For a 20-pixel height it runs from y 4 to 16.
    ''' </summary>
    Private Sub DrawSepImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width, height As Integer = Me.Height
        Dim pen As New Pen(Color.Gray)

        Dim y1 As Integer = CType(height / 3.5, Integer), y2 As Integer = height - CType(height / 3.5, Integer)

        If Me.Width < 21 Or Me.Height < 21 Then
            y2 = height - 4
            y1 = 4
        End If

        g.DrawLine(pen, CType(width / 2, Integer), y1, CType(width / 2, Integer), y2)
    End Sub
    ''' <summary>
    ''' A single horizontal stroke across the middle third. y1 and y2 are computed but not used by
    ''' the drawing.
    ''' </summary>
    Private Sub DrawMinusImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width, height As Integer = Me.Height
        Dim pen As New Pen(Color.FromArgb(68, 68, 68))

        If Not Me.Enabled Then
            pen = New Pen(Color.Gray)
        End If

        Dim y1 As Integer = CType(height / 3, Integer), y2 As Integer = height - CType(height / 3, Integer)
        Dim x1 As Integer = CType(width / 3, Integer), x2 As Integer = width - CType(width / 3, Integer)
        g.DrawLine(pen, x1, CType(height / 2, Integer), x2, CType(height / 2, Integer))
    End Sub

    ''' <summary>
    ''' Height is taken from Width, so the cross assumes a square button. Each diagonal is drawn
    ''' twice, one pixel apart, to make it two pixels thick. For Width 21 the ends are 6 and 14.
    ''' </summary>
    Private Sub DrawCloseImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width, height As Integer = width
        Dim pen As New Pen(Color.FromArgb(68, 68, 68))

        If Not Me.Enabled Then
            pen = New Pen(Color.Gray)
        End If

        Dim y1 As Integer = CType(height / 3.5, Integer), y2 As Integer = height - CType(height / 3.5, Integer) - 1
        Dim x1 As Integer = CType(width / 3.5, Integer), x2 As Integer = width - CType(width / 3.5, Integer) - 1
        g.DrawLine(pen, x1 - 1, y1, x2 - 1, y2)
        g.DrawLine(pen, x1, y1, x2, y2)
        g.DrawLine(pen, x2 - 1, y1, x1 - 1, y2)
        g.DrawLine(pen, x2, y1, x1, y2)
    End Sub

    ''' <summary>
    ''' Draws 1-pixel dots every 3 pixels over the central half of the button. For 20 by 20, x and y
    ''' take 5, 8, 11 and 14, giving a 4 by 4 grid that ends when the next row would pass y2. The
    ''' loop also stops once six dots have been drawn in one row or after six row advances.
    ''' </summary>
    Private Sub DrawDragImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width, height As Integer = Me.Height
        Dim pen As New Pen(Color.FromArgb(68, 68, 68))
        Dim counter1 As Integer = 0, counter2 As Integer = 0
        If Not Me.Enabled Then
            pen = New Pen(Color.Gray)
        End If

        Dim y1 As Integer = CType(height / 4, Integer), y2 As Integer = height - CType(height / 4, Integer) - 1
        Dim x1 As Integer = CType(width / 4, Integer), x2 As Integer = width - CType(width / 4, Integer) - 1

        Dim x As Integer = x1
        Dim y As Integer = y1
        Do
            If x <= x2 Then
                g.DrawRectangle(pen, x, y, 1, 1)
                x += 3
                counter1 = counter1 + 1
            Else
                If y + 3 > y2 Then Exit Do
                counter1 = 0
                x = x1
                counter2 = counter2 + 1 ' rows
                y = y + 3
            End If
        Loop Until counter1 = 6 Or counter2 = 6

    End Sub
    ' end low prio draw vector images

    Private Sub DrawRadio(ByVal g As Graphics)
        ' Normally a 14-pixel circle 6 pixels from the left, vertically centred. Under 22 pixels
        ' in either direction, it is placed at (4,4) with a diameter of Height minus 8, so a
        ' 20-pixel high button gets a 12-pixel circle.
        Dim left As Integer = 6, top As Integer = Me.Height / 2 - 7
        Dim width As Integer = 14, height As Integer = 14
        Dim paintColor As Color = Color.Black

        ' if button is small set some smaller size for the rectangle
        If Me.Width < 22 Or Me.Height < 22 Then
            left = 4
            top = 4
            width = Me.Height - top * 2
            height = width
        End If

        If Me.Enabled Then
            paintColor = Color.Black
        Else
            paintColor = Color.Gray
        End If

        meCheckRectangle = New Rectangle(left, top, width, height)
        g.DrawEllipse(New Pen(paintColor), meCheckRectangle)

        ' draw check if checked
        If meChecked Then
            ' The filled dot is inset 2 pixels on every side of the outline.
            Dim rec As Rectangle = New Rectangle(left + 2, top + 2, width - 4, height - 4)
            g.FillEllipse(New SolidBrush(paintColor), rec)
        End If
    End Sub

    Private Sub DrawCheck(ByVal g As Graphics)
        ' Picks one of four bitmaps from hover or press combined with the checked state. The image
        ' is placed at x 5, with its top 8 pixels above the vertical centre.
        Dim left As Integer = 5, top As Integer = Me.Height / 2 - 8
        Dim bmp As Bitmap = Nothing

        If (Me.mHover Or Me.mDown) And meChecked Then
            bmp = GlobMain.Glob2.Image.CheckBoxCheckedAct

        ElseIf Me.mHover Or Me.mDown Then
            bmp = GlobMain.Glob2.Image.CheckBoxUncheckedAct

        ElseIf meChecked Then
            bmp = GlobMain.Glob2.Image.CheckBoxCheckedNorm

        Else
            bmp = GlobMain.Glob2.Image.CheckBoxUncheckedNorm

        End If

        g.DrawImage(bmp, left, top, bmp.Width, bmp.Height)

    End Sub

    ''' <summary>
    ''' Two 8 by 10 outlined pages, the second shifted 3 pixels right and down. Each is filled white
    ''' before its outline, so the second hides the overlapped part of the first.
    ''' </summary>
    Private Sub DrawCopyImg(ByVal g As Graphics)
        Dim width As Integer = Me.Width
        Dim pen As New Pen(Color.FromArgb(68, 68, 68))
        Dim top As Integer = 4
        Dim bottom As Integer = top + 10
        Dim left As Integer = 4
        Dim right As Integer = left + 8
        For i1 = 0 To 1
            If i1 = 1 Then
                right += 3
                left += 3
                top += 3
                bottom += 3
            End If

            g.FillRectangle(Brushes.White, New Rectangle(left, top, right - left, bottom - top))
            g.DrawLine(pen, left, top, right, top)
            g.DrawLine(pen, left, top, left, bottom)
            g.DrawLine(pen, left, top, left, bottom)
            g.DrawLine(pen, right, top, right, bottom)
            g.DrawLine(pen, left, bottom, right, bottom)
        Next
    End Sub

    Private Sub DrawSaveImg(ByVal g As Graphics)
        DrawSaveImg(g, False)
    End Sub

    ''' <summary>
    ''' Works on a square of side Width with a quarter inset. For Width 20: x1 and y1 are 5, x2 and
    ''' y2 are 14. The save glyph is a frame with a cut top-right corner from (11,5) to (14,8), a
    ''' label box from y 11 to 12, and a small square near the top. isImage draws a plain frame with
    ''' a small circle and a line near the bottom.
    ''' </summary>
    Private Sub DrawSaveImg(ByVal g As Graphics, ByVal isImage As Boolean)
        Dim width As Integer = Me.Width, height As Integer = width
        Dim pen As New Pen(Color.FromArgb(68, 68, 68))

        If Not Me.Enabled Then
            pen = New Pen(Color.Gray)
        End If

        Dim y1 As Integer = CType(height / 4, Integer), y2 As Integer = height - CType(height / 4, Integer) - 1
        Dim x1 As Integer = CType(width / 4, Integer), x2 As Integer = width - CType(width / 4, Integer) - 1

        If Not isImage Then
            g.DrawLine(pen, x1, y1, x2 - x1 + 1, y1)
            g.DrawLine(pen, x1, y1, x1, y2)
            g.DrawLine(pen, x2, (y1 + x1) - 1, x2, y2)
            g.DrawLine(pen, x1, y2, x2, y2)
            g.DrawLine(pen, (x2 - x1) + 2, y1, x2, (y1 + x1) - 2)

            g.DrawLine(pen, x1 + 2, CType(height / 2, Integer) + 1, x1 + 2, y2 - 2)
            g.DrawLine(pen, x1 + 2, CType(height / 2, Integer) + 1, x2 - 2, CType(height / 2, Integer) + 1)
            g.DrawLine(pen, x2 - 2, CType(height / 2, Integer) + 1, x2 - 2, y2 - 2)
            g.DrawLine(pen, x1 + 2, y2 - 2, x2 - 2, y2 - 2)
            g.DrawRectangle(pen, (x2 - x1) + 2 - CType(x1 / 2, Integer), y1 + 2, CType(x1 / 2, Integer), CType(x1 / 2, Integer))

        Else
            g.DrawLine(pen, x1, y1, x2, y1)
            g.DrawLine(pen, x1, y1, x1, y2)
            g.DrawLine(pen, x2, y1, x2, y2)
            g.DrawLine(pen, x1, y2, x2, y2)

            g.DrawEllipse(pen, (x2 - x1) + 2 - CType(x1 / 2, Integer), y1 + 2, CType(x1 / 2, Integer), CType(x1 / 2, Integer))
            g.DrawLine(pen, x1, y2 - 2, x2, y2 - 2)
        End If
    End Sub
    ''' <summary>
    ''' Declared Default, so it can also be read by indexing the button with a colour style. Each
    ''' read returns a new Pen, which the caller must dispose.
    ''' </summary>
    Protected Default Overridable ReadOnly Property NormalBorderPen(ByVal inStyle As Constants.Colors.ColorStyle) As Pen
        Get
            Return New System.Drawing.Pen(System.Drawing.Color.Gray)
        End Get
    End Property
    Protected Overridable ReadOnly Property NormalBorderBrush(ByVal inStyle As Constants.Colors.ColorStyle) As Brush
        Get
            Return New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(145, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(145, Byte), Integer)))
        End Get
    End Property

    ''' <summary>
    ''' Returns a new pen for blue, red and green and Nothing for any other style. DrawBorder
    ''' replaces Nothing with a transparent pen.
    ''' </summary>
    Protected Overridable ReadOnly Property MDownBorderPen(ByVal inStyle As Constants.Colors.ColorStyle) As Pen
        Get
            Dim p As Pen = Nothing
            If inStyle = Constants.Colors.ColorStyle.blue Then
                p = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(72, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(251, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                p = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(80, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                p = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(20, Byte), Integer)))
            End If
            Return p
        End Get
    End Property


    Protected Overridable ReadOnly Property MDownBorderBrush(ByVal inStyle As Constants.Colors.ColorStyle) As Brush
        Get
            Dim p As Brush = Nothing
            If inStyle = Constants.Colors.ColorStyle.blue Then
                p = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(251, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                p = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(90, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                p = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(40, Byte), Integer)))
            End If
            Return p
        End Get
    End Property


    ''' <summary>
    ''' Same colours as the pressed pen, so a focused button's border matches its pressed border.
    ''' </summary>
    Protected Overridable ReadOnly Property FocusBorderPen(ByVal inStyle As Constants.Colors.ColorStyle) As Pen
        Get
            Dim p As Pen = Nothing
            If inStyle = Constants.Colors.ColorStyle.blue Then
                p = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(72, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(251, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                p = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(80, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                p = New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(20, Byte), Integer)))
            End If
            Return p
        End Get
    End Property

    Protected Overridable ReadOnly Property FocusBorderBrush(ByVal inStyle As Constants.Colors.ColorStyle) As Brush
        Get
            Dim p As Brush = Nothing
            If inStyle = Constants.Colors.ColorStyle.blue Then
                p = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(251, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                p = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(90, Byte), Integer)))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                p = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(40, Byte), Integer)))
            End If
            Return p
        End Get
    End Property
    Protected Overridable ReadOnly Property MHoverBorderPen(ByVal inStyle As Constants.Colors.ColorStyle) As Pen
        Get
            Return New System.Drawing.Pen(System.Drawing.Color.Gray)
        End Get
    End Property
    Protected Overridable ReadOnly Property MHoverBorderBrush(ByVal inStyle As Constants.Colors.ColorStyle) As Brush
        Get
            Return New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CType(CType(145, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(145, Byte), Integer)))
        End Get
    End Property


    ''' <summary>
    ''' Chooses pen and brush by pressed, then hover, then normal; focus with ShowFocus overrides
    ''' all three. The four lines stop one pixel short of each corner, and DrawEdge fills three
    ''' pixels per corner to give a rounded look. Borders appear when PaintBorder is set, in design
    ''' mode, or while focused.
    ''' </summary>
    Protected Overridable Sub DrawBorder(ByVal g As Graphics)
        Dim width As Integer = Me.Width - 1, height As Integer = Me.Height - 1
        Dim borderPen As Pen = Pens.Transparent
        Dim borderBrush As SolidBrush = Brushes.Transparent
        If Me.mDown Then
            borderPen = Me.MDownBorderPen(Me.meColorStyle)
            borderBrush = Me.MDownBorderBrush(Me.meColorStyle)
        ElseIf Me.mHover Then
            borderPen = MHoverBorderPen(Me.meColorStyle)
            borderBrush = Me.MHoverBorderBrush(Me.meColorStyle)
        Else
            borderPen = Me.NormalBorderPen(Me.meColorStyle)
            borderBrush = Me.NormalBorderBrush(Me.meColorStyle)
        End If

        If Me.Focused And meShowFocus Then
            ' The pair chosen by state is disposed before being replaced, since each property read
            ' created new objects.
            If borderPen IsNot Nothing Then borderPen.Dispose()
            If borderBrush IsNot Nothing Then borderBrush.Dispose()
            borderPen = Me.FocusBorderPen(Me.meColorStyle)
            borderBrush = Me.FocusBorderBrush(Me.meColorStyle)
        End If
        If borderPen Is Nothing Then borderPen = Pens.Transparent
        If borderBrush Is Nothing Then borderBrush = Brushes.Transparent
        If meDrawBorder Or Me.DesignMode Or Me.Focused Then
            ' draw raw-lines
            g.DrawLine(borderPen, 1, 0, width - 1, 0)
            g.DrawLine(borderPen, width, height - 1, width, 1)
            g.DrawLine(borderPen, 0, 1, 0, height - 1)
            g.DrawLine(borderPen, 1, height, width - 1, height)
            ' draw edges and fill rectangles or connect
            If Me.meDrawEdge Then
                g.FillRectangle(borderBrush, 1, 0, 1, 1)
                g.FillRectangle(borderBrush, 0, 1, 1, 1)
                g.FillRectangle(borderBrush, 1, 1, 1, 1)

                g.FillRectangle(borderBrush, width - 1, 0, 1, 1)
                g.FillRectangle(borderBrush, width, 1, 1, 1)
                g.FillRectangle(borderBrush, width - 1, 1, 1, 1)

                g.FillRectangle(borderBrush, width, height - 1, 1, 1)
                g.FillRectangle(borderBrush, width - 1, height, 1, 1)
                g.FillRectangle(borderBrush, width - 1, height - 1, 1, 1)


                g.FillRectangle(borderBrush, 0, height - 1, 1, 1)
                g.FillRectangle(borderBrush, 1, height, 1, 1)
                g.FillRectangle(borderBrush, 1, height - 1, 1, 1)
            End If
        End If
        ' Only objects created by the border properties are disposed; the shared transparent stock
        ' pen and brush are left alone.
        If borderPen IsNot Pens.Transparent Then borderPen.Dispose()
        If borderBrush IsNot Brushes.Transparent Then borderBrush.Dispose()
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    ''' <summary>
    ''' rigthOfImage has no branch in DrawText and behaves like center.
    ''' </summary>
    Public Enum SipButtonTextAlign
        center = 1
        left = 2
        rigthOfImage = 3
        frontOfImage = 4
    End Enum

    Public Enum SipButtonImageAlign
        center = 1
        left = 2
        right = 3
    End Enum

    ''' <summary>
    ''' Each value except clear selects a branch in DrawForeground. normal and toggle share the
    ''' image-and-text layout, and close also forces the red colour style.
    ''' </summary>
    Public Enum SipSimpleButtonStyle
        plus = 1
        minus = 2
        drag = 3
        close = 4
        save = 5
        check = 6
        separator = 7
        image = 8
        toggle = 9
        edit = 10
        play = 11
        pause = 12
        [stop] = 13
        copy = 14
        arrowUp = 15
        arrowDown = 16
        radio = 17
        clear = 18
        normal = 1024
    End Enum

End Class
End Namespace
