' Draws a row value as left-aligned, vertically centered, single-line text. Enabled cells use the
' constructor color, or Color when it is set; disabled cells use light gray.
Imports ModelInterfaces
Imports System.Drawing
Imports Common.Tools
Public Class TextCellDesign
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

    ''' <summary>
    ''' SetAlignment changes the design's shared format, so it affects every later draw of this
    ''' design.
    ''' </summary>
    Public Sub SetAlignment(ByVal horizontal As StringAlignment, ByVal vertical As StringAlignment)
        m_format.Alignment = horizontal
        m_format.LineAlignment = vertical
    End Sub

    Public Overrides Sub DrawCellValue(ByVal g As System.Drawing.Graphics, ByVal valueObj As ModelInterfaces.IGetValue, ByVal listCol As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        Dim value As Object = valueObj.GetValue(m_valueIdx)
        ' Nothing is shown as the text No Value instead of leaving the cell blank.
        If value Is Nothing Then
            value = "No Value"
        End If
        ' The text is inset 6 px on each side. For example, a cell 100 px wide gets an 88 px text
        ' area.
        Dim drawingRect As New RectangleF(rectangle.X + 6, rectangle.Y, rectangle.Width - 12, rectangle.Height)
        Dim brush As SolidBrush
        If isenabled Then
            ' A non-empty Color replaces the constructor color on the shared brush and stays there
            ' for later draws. Disabled cells ignore it.
            If Not Color.IsEmpty Then m_brush.Color = Color
            brush = m_brush
        Else
            brush = m_brushDisabled
        End If
        ' Without a Font, SystemFonts.DefaultFont is used.
        If Font Is Nothing Then
            Using fallbackFont As Drawing.Font = SystemFonts.DefaultFont
                g.DrawString(value.ToString, fallbackFont, brush, drawingRect, m_format)
            End Using
        Else
            g.DrawString(value.ToString, Font, brush, drawingRect, m_format)
        End If
    End Sub
End Class
