' Draws a row value as left-aligned, vertically centered, single-line text. It switches to a blue
' brush when the row flags the value, and to a light gray brush when the cell is disabled.
Imports ModelInterfaces
Imports System.Drawing
Imports Common.Tools
Public Class HighlightedTextCellDesign
    Inherits CellDesign
    Public Property Font As Drawing.Font
    Public Property Color As Drawing.Color = Drawing.Color.Empty
    Protected m_brush As SolidBrush
    Protected m_brushDisabled As SolidBrush
    Protected m_format As StringFormat

    Public Sub New(ByVal f As Font, ByVal color As Color)
        MyBase.New()
        Font = f
        m_brush = New SolidBrush(color)
        m_brushDisabled = New SolidBrush(System.Drawing.Color.LightGray)
        m_format = CType(StringFormat.GenericDefault.Clone, StringFormat)
        m_format.Alignment = StringAlignment.Near
        m_format.LineAlignment = StringAlignment.Center
        m_format.FormatFlags = StringFormatFlags.NoWrap
    End Sub

    Public Sub SetAlignment(ByVal horizontal As StringAlignment, ByVal vertical As StringAlignment)
        m_format.Alignment = horizontal
        m_format.LineAlignment = vertical
    End Sub

    Public Overrides Sub DrawCellValue(ByVal g As System.Drawing.Graphics, ByVal valueObj As ModelInterfaces.IGetValue, ByVal listCol As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        Dim value As Object = valueObj.GetValue(m_valueIdx)
        ' A missing value is shown as the text No Value instead of being skipped.
        If value Is Nothing Then
            value = "No Value"
        End If
        ' A non-empty Color overrides the constructor color on the normal brush. It is written
        ' into that brush on every draw, whatever the enabled state.
        If Not Color.IsEmpty Then m_brush.Color = Color
        Dim brush As Brush = m_brush
        ' Value slot 16 must hold a Boolean, because DirectCast does no conversion. True picks the
        ' blue brush.
        If DirectCast(valueObj.GetValue(16), Boolean) Then
            brush = Brushes.Blue
        End If
        ' This check runs after the highlight check, so a disabled row is gray even when it is
        ' highlighted.
        If isenabled = False Then
            brush = m_brushDisabled
        End If
        ' The text is inset 6 px on each side. For example, a cell 100 px wide gets an 88 px text
        ' area that starts 6 px in.
        Dim drawingRect As New RectangleF(rectangle.X + 6, rectangle.Y, rectangle.Width - 12, rectangle.Height)
        If Font Is Nothing Then
            Using fallbackFont As Font = SystemFonts.DefaultFont
                g.DrawString(value.ToString, fallbackFont, brush, drawingRect, m_format)
            End Using
        Else
            g.DrawString(value.ToString, Font, brush, drawingRect, m_format)
        End If
    End Sub
End Class
