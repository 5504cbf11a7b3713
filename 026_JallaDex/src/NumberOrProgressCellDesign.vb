' Draws a row value in one of two ways. If the value is a ProgressBarValue, it draws a progress
' bar with a current/max label; otherwise it draws right-aligned text, as NumberCellDesign does.
' The bar is filled to a rounded percentage, and the label is laid out around a centered slash.
Imports ModelInterfaces
Imports System.Drawing
Imports Common.Tools
Public Class NumberOrProgressCellDesign
    Inherits CellDesign

    Public Sub New(ByVal f As Drawing.Font, ByVal color As Drawing.Color)
        Font = f
        m_brush = New SolidBrush(color)
        m_brushDisabled = New SolidBrush(Drawing.Color.LightGray)
        m_format = CType(Drawing.StringFormat.GenericDefault.Clone, Drawing.StringFormat)
        m_format.Alignment = Drawing.StringAlignment.Far
        m_format.LineAlignment = Drawing.StringAlignment.Center
        m_format.FormatFlags = Drawing.StringFormatFlags.NoWrap
    End Sub

#Region "text design"
    Public Property Font As Drawing.Font
    Protected m_format As Drawing.StringFormat
    Protected m_brush As SolidBrush
    Protected m_brushDisabled As SolidBrush

    Public Sub SetAlignment(ByVal horizontal As Drawing.StringAlignment, ByVal vertical As Drawing.StringAlignment)
        m_format.Alignment = horizontal
        m_format.LineAlignment = vertical
    End Sub

    ''' <summary>
    ''' Both values are typed Object. Each must be non-null and numeric, because the bar divides
    ''' them and the label calls ToString on both.
    ''' </summary>
    Public Class ProgressBarValue
        Property MaxValue() As Object
        Property CurrentValue() As Object
    End Class

    Public Overrides Sub DrawCellValue(ByVal g As System.Drawing.Graphics, ByVal valueObj As ModelInterfaces.IGetValue, ByVal listCol As Column, ByVal rectangle As System.Drawing.Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        Dim value As Object = valueObj.GetValue(m_valueIdx)
        If value Is Nothing Then
            ' Unlike the other text designs, a missing value leaves the cell empty.
            Exit Sub
        End If
        Dim progr As ProgressBarValue = TryCast(value, ProgressBarValue)
        If progr IsNot Nothing Then
            Dim s2 As String = progr.CurrentValue.ToString
            Dim s3 As String = progr.MaxValue.ToString
            Dim s As String = "/"
            ' The fill percent is current times 100 divided by max, rounded. For example, current
            ' 30 and max 120 give 25.
            Common.Controls.SipProgressBarDesigner.Draw(g, rectangle, CInt(Math.Round((progr.CurrentValue * 100) / progr.MaxValue)), 0, 0)

            ' The label is drawn only when the current value produces non-empty text.
            If s2.Length > 0 Then
                ' Without a font the label takes the system default font, as the text branch does.
                Dim labelFont As Drawing.Font = If(Font, SystemFonts.DefaultFont)
                Dim ds2 As Drawing.Size = Common.Tools.Text.GetTextSize(s2, labelFont)
                Dim ds3 As Drawing.Size = Common.Tools.Text.GetTextSize(s3, labelFont)
                Dim ds As Drawing.Size = Common.Tools.Text.GetTextSize(s, labelFont)
                Dim cy As Int32 = CType(rectangle.Top + (rectangle.Height / 2 - ds2.Height / 2), Int32)
                ' The slash is centered in the cell, the current value ends at the slash's left
                ' edge, and the max starts at its right edge. For example, with Left 0, width 100,
                ' a slash 6 px wide and a current value 20 px wide, the slash is at 47, the
                ' current value at 27 and the max at 53.
                Dim cxs As Int32 = CType(rectangle.Left + (rectangle.Width / 2 - ds.Width / 2), Int32)
                Dim cx2 As Int32 = cxs - ds2.Width
                Dim cx3 As Int32 = cxs + ds.Width
                g.DrawString(s2, labelFont, Brushes.Black, cx2, cy)
                g.DrawString(s, labelFont, Brushes.Black, cxs, cy)
                g.DrawString(s3, labelFont, Brushes.Black, cx3, cy)
                If Font Is Nothing Then labelFont.Dispose()
            End If
        Else
            ' Values that are not progress values use the constructor color only, because this
            ' design has no Color property.
            Dim drawingRect As New RectangleF(rectangle.X + 6, rectangle.Y, rectangle.Width - 12, rectangle.Height)
            Dim brush As SolidBrush
            If isenabled Then
                brush = m_brush
            Else
                brush = m_brushDisabled
            End If
            If Font Is Nothing Then
                Using fallbackFont As Drawing.Font = SystemFonts.DefaultFont
                    g.DrawString(value.ToString, fallbackFont, brush, drawingRect, m_format)
                End Using
            Else
                g.DrawString(value.ToString, Font, brush, drawingRect, m_format)
            End If
        End If
    End Sub
#End Region
End Class
