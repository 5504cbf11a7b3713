' Paints a tool-strip button on top of SipSimpleButton by overriding its background, border and
' foreground drawing steps. In the flat style an idle button's background is a plain fill with the
' parent's or the fixed back colour. Any pressed or hovered state goes to the base painter with no
' border. The shared border routine picks outline colours from the control's colour style and
' mouse state, and SipToolStripDropDownButtonControl calls it too. Setters that change appearance
' call Refresh so the new look is painted at once.
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Drawing

Namespace Controls
Public Class SipToolStripButtonControl
    Inherits SipSimpleButton

    ''' <summary>
    ''' When False, an idle button gets a gray outline from DrawToolStripBorder; the default True
    ''' leaves idle buttons with no border.
    ''' </summary>
    Private meIsForToolStrip As Boolean = True
    Public Enum SipToolButtonBGStyle
        flat = 1
        style
    End Enum
    ''' <summary>
    ''' The default style hands all background painting to the base class.
    ''' </summary>
    Private meBGStyle As SipToolButtonBGStyle = SipToolButtonBGStyle.style

    ''' <summary>
    ''' Repaints on mouse leave so the hover outline and hover background are cleared.
    ''' </summary>
    Protected Overrides Sub MouseLeft()
        MyBase.Refresh()
    End Sub

    Public Property BackGroundStyle() As SipToolButtonBGStyle
        Get
            Return meBGStyle
        End Get
        Set(ByVal value As SipToolButtonBGStyle)
            meBGStyle = value
            MyBase.Refresh()
        End Set
    End Property

    Protected Overrides Sub DrawBackGround(ByVal g As Graphics, Optional ByVal border As Integer = 1)
        ' For toggle buttons mDown follows Checked, so a checked button stays painted as pressed.
        ' This also keeps the flat plain fill off and gives it the pressed outline in DrawBorder.
        If meButtonStyle = SipSimpleButtonStyle.toggle Then
            If Checked() Then
                mDown = True
            Else
                mDown = False
            End If

        End If
        ' The plain fill is used only for the flat style when the button is not pressed, not
        ' hovered and has no fixed down or hover state; every other case falls to the base
        ' painter.
        If meBGStyle = SipToolButtonBGStyle.flat And _
            Not (mDown Or mHover Or _
           (meFixedMState = Constants.MouseState.down Or meFixedMState = Constants.MouseState.hover)) Then
            Dim tmpbrush As Color = Color.Transparent
            ' With no parent the fill colour stays Transparent.
            If MyBase.Parent IsNot Nothing Then tmpbrush = MyBase.Parent.BackColor

            ' A fixed back colour other than Transparent wins over the parent's colour.
            If FixedBackColor <> Color.Transparent Then tmpbrush = FixedBackColor
            ' In design mode nothing is filled here.
            If Not MyBase.DesignMode Then
                Using b As New SolidBrush(tmpbrush)
                    g.FillRectangle(b, MyBase.ClientRectangle)
                End Using
            End If

        Else

            ' Border width 0 is passed because this class draws its own outline in DrawBorder.
            MyBase.DrawBackGround(g, 0)
        End If
    End Sub


    Public Property IsForToolStrip() As Boolean
        Get
            Return meIsForToolStrip
        End Get
        Set(ByVal value As Boolean)
            meIsForToolStrip = value
        End Set
    End Property

    Protected Overrides Sub DrawBorder(ByVal g As System.Drawing.Graphics)
        DrawToolStripBorder(Me, g, mDown, mHover, meIsForToolStrip)
    End Sub

    ''' <summary>
    ''' Pressed wins over hover. For blue, red and green it draws an outer rectangle and, when
    ''' pressed, an inner one. Any other colour style draws nothing while pressed or hovered. The
    ''' gray outline appears only when idle and not for a tool strip. Example: a blue 20x10 pressed
    ''' button gets an outline at 0,0,19,9 and an inner one at 1,1,17,7.
    ''' </summary>
    Public Shared Sub DrawToolStripBorder(ByVal ctrl As SipSimpleButton, ByVal g As System.Drawing.Graphics, _
                                 ByVal isDown As Boolean, ByVal isHover As Boolean, ByVal isForToolStrip As Boolean)
        If isDown Then
            If ctrl.ColorStyle = Constants.Colors.ColorStyle.blue Then
                ' Width - 1 and Height - 1 keep the right and bottom edges inside the control,
                ' since DrawRectangle spans x to x + w.
                DrawOutline(g, Color.FromArgb(132, 163, 187), 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                DrawOutline(g, Color.FromArgb(170, 206, 225), 1, 1, ctrl.Width - 3, ctrl.Height - 3)
                Return
            ElseIf ctrl.ColorStyle = Constants.Colors.ColorStyle.red Then
                DrawOutline(g, Color.FromArgb(255, 140, 80), 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                DrawOutline(g, Color.FromArgb(255, 157, 120), 1, 1, ctrl.Width - 3, ctrl.Height - 3)
                Return
            ElseIf ctrl.ColorStyle = Constants.Colors.ColorStyle.green Then
                DrawOutline(g, Color.FromArgb(0, 191, 20), 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                DrawOutline(g, Color.FromArgb(0, 255, 60), 1, 1, ctrl.Width - 3, ctrl.Height - 3)
                Return
            End If
        ElseIf isHover Then
            If ctrl.ColorStyle = Constants.Colors.ColorStyle.blue Then
                DrawOutline(g, Color.FromArgb(72, 215, 251), 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                Return
            ElseIf ctrl.ColorStyle = Constants.Colors.ColorStyle.red Then
                DrawOutline(g, Color.FromArgb(255, 140, 80), 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                Return
            ElseIf ctrl.ColorStyle = Constants.Colors.ColorStyle.green Then
                DrawOutline(g, Color.FromArgb(0, 191, 20), 0, 0, ctrl.Width - 1, ctrl.Height - 1)
                Return
            End If
        ElseIf Not isForToolStrip Then
            DrawOutline(g, Color.Gray, 0, 0, ctrl.Width - 1, ctrl.Height - 1)
        End If
    End Sub

    Private Shared Sub DrawOutline(ByVal g As System.Drawing.Graphics, ByVal c As Color, ByVal x As Integer, _
                                   ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        ' The pen is disposed after each outline.
        Using p As New Pen(c)
            g.DrawRectangle(p, x, y, w, h)
        End Using
    End Sub

    ''' <summary>
    ''' The image is drawn first. With left alignment the text is shifted by the image width plus 2
    ''' pixels, so a 16-pixel image starts the text at 18. Without an image the base foreground is
    ''' used.
    ''' </summary>
    Protected Overrides Sub DrawForeground(ByVal g As Graphics)
        If meImage IsNot Nothing Then
            DrawImage(g)
            If ImageAlign = SipButtonImageAlign.left Then
                DrawText(g, meImage.Width + 2)
            Else
                DrawText(g, 0)
            End If

        Else
            MyBase.DrawForeground(g)
        End If
    End Sub

End Class
End Namespace
