' Extends SipDropDownButton with a flat, menu-like look and the same tool-strip border used by
' SipToolStripButtonControl. The background choice and the border both treat the fixed mouse state
' like a real mouse state, so a fixed down or hover state paints as pressed or hovered. When an
' image is set, it is drawn at the left and vertically centred, and the text is offset to its
' right.
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Drawing

Namespace Controls
Public Class SipToolStripDropDownButtonControl
    Inherits SipDropDownButton

    ''' <summary>
    ''' Numbers must match SipToolStripDropDownButton's enum of the same name, which is cast to this
    ''' one.
    ''' </summary>
    Public Enum SipToolButtonBGStyle
        flat = 1
        style
    End Enum
    Private meBGStyle As SipToolButtonBGStyle = SipToolButtonBGStyle.style

    ''' <summary>
    ''' Repaints on mouse leave so hover colours and outline are removed.
    ''' </summary>
    Protected Overrides Sub MouseLeft()
        MyBase.Refresh()
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub


    Private meIsForToolStrip As Boolean = True
    Public Property IsForToolStrip() As Boolean
        Get
            Return meIsForToolStrip
        End Get
        Set(ByVal value As Boolean)
            meIsForToolStrip = value
        End Set
    End Property

    Public Property BackGroundStyle() As SipToolButtonBGStyle
        Get
            Return meBGStyle
        End Get
        Set(ByVal value As SipToolButtonBGStyle)
            meBGStyle = value
            MyBase.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Image so that setting it stores the image and repaints right away.
    ''' </summary>
    Public Shadows Property Image() As Image
        Get
            Return Me.meImage
        End Get
        Set(ByVal value As Image)
            Me.meImage = value
            MyBase.Refresh()
        End Set
    End Property


    Protected Overrides Sub DrawBackGround(ByVal g As Graphics, Optional ByVal border As Integer = 1)
        ' The style look uses the base painter with border 0, since DrawBorder draws the outline.
        If meBGStyle = SipToolButtonBGStyle.style Then
            MyBase.DrawBackGround(g, 0)
        Else
            Dim bdown As Boolean = mDown Or MyBase.FixedMStat = Constants.MouseState.down
            Dim bhover As Boolean = mHover Or MyBase.FixedMStat = Constants.MouseState.hover

            ' Pressed is checked before hover, so a pressed and hovered button uses the down
            ' colour.
            If bdown Then
                Using br As New SolidBrush(Constants.Colors.Menu.MDOWN)
                    g.FillRectangle(br, MyBase.ClientRectangle)
                End Using
            ElseIf bhover Then
                Using br As New SolidBrush(Constants.Colors.Menu.MHOVER)
                    g.FillRectangle(br, MyBase.ClientRectangle)
                End Using

            Else
                Dim tmpbrush As Color = Color.Transparent
                If MyBase.Parent IsNot Nothing Then tmpbrush = MyBase.Parent.BackColor

                ' A fixed back colour other than Transparent wins over the parent's colour, which
                ' itself stays Transparent when there is no parent.
                If FixedBackColor <> Color.Transparent Then tmpbrush = FixedBackColor
                If Not MyBase.DesignMode Then
                    Using br As New SolidBrush(tmpbrush)
                        g.FillRectangle(br, MyBase.ClientRectangle)
                    End Using
                End If

            End If
        End If
    End Sub


    Protected Overrides Sub DrawBorder(ByVal g As System.Drawing.Graphics)
        Dim bdown As Boolean = mDown Or MyBase.FixedMStat = Constants.MouseState.down
        Dim bhover As Boolean = mHover Or MyBase.FixedMStat = Constants.MouseState.hover
        ' Fixed states are folded into the flags here, since the shared routine only sees the two
        ' Booleans.
        SipToolStripButtonControl.DrawToolStripBorder(Me, g, bdown, bhover, meIsForToolStrip)
    End Sub

    Protected Overrides Sub DrawForeground(ByVal g As Graphics)
        If meImage IsNot Nothing Then
            ' Centres the image vertically; for a 24-pixel-high control and a 16-pixel image, top
            ' is 12 - 8 = 4.
            Dim top As Integer = (MyBase.Height / 2) - (Image.Height / 2)
            ' Text starts 2 pixels past the image width and is drawn before the image, so the
            ' image paints over any overlap.
            DrawText(g, meImage.Width + 2)
            g.DrawImage(meImage, 2, top, meImage.Width, meImage.Height)
        Else
            MyBase.DrawForeground(g)
        End If
    End Sub

End Class
End Namespace
