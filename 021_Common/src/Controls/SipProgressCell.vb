' A grid cell that paints a progress bar whose filled share is its integer Value, treated as a
' percent, with Text centered on top. Paint fills the cell with the row's back color, then draws
' the bar and the caption inside a rectangle inset 3 pixels from the top. Setting Value repaints
' the cell; setting Text does not.
Imports System.Windows.Forms
Imports Common.Controls.Constants
Imports Common.Controls.Constants.Colors
Imports Common.Extensions.Utils
Imports System.Drawing

Namespace Controls
Public Class SipProgressCell
	Inherits DataGridViewTextBoxCell

	Private meWidth As Integer = 0
	Private meHeight As Integer = 0
	Private meLeft As Integer = 0
	Private meTop As Integer = 0
	Private meText As String = ""

	Public Sub Refresh()
		If Me.DataGridView IsNot Nothing Then Me.DataGridView.InvalidateCell(Me)
	End Sub

	Public Property Text() As String
		Get
			Return meText
		End Get
		Set(ByVal value As String)
			meText = value
		End Set
	End Property

	Public Shadows Property Value() As Integer
		Get
			Try
				If IsNumeric(MyBase.Value) Then
					Return Convert.ToInt32(MyBase.Value)
				Else
					Return 0
				End If
			Catch ex As Exception
				Common.Diagnostics.ErrorReporting.ReportError(ex)
				Return 0
			End Try
		End Get
		Set(ByVal value As Integer)
			MyBase.Value = value
			Refresh()
		End Set
	End Property


	Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, _
			ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, _
			ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, _
			ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, _
			ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, _
			ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, _
			ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

		Dim clr As Color = Color.White
		Dim sel As Boolean = Me.OwningRow.Selected

		If TypeOf (Me.DataGridView) Is SipExtendedView Then
			' A SipExtendedView chooses the row color; any other grid uses its selection color or
			' white.
			clr = DirectCast(DataGridView, SipExtendedView).RowBackColor(Me.RowIndex)
		Else
			If DataGridView.Rows(Me.RowIndex).Selected Then
				clr = DataGridView.DefaultCellStyle.SelectionBackColor
			Else
				clr = Color.White
			End If
		End If

		meWidth = cellBounds.Width
		meHeight = cellBounds.Height
		meLeft = cellBounds.Left
		meTop = cellBounds.Top

		Using backBrush As New SolidBrush(clr)
			' The base Paint is never called, so this cell draws its whole area itself regardless
			' of paintParts.
			graphics.FillRectangle(backBrush, cellBounds)
		End Using
		DrawProgress(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))
		DrawText(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))

	End Sub

	Protected Overridable Sub DrawText(ByVal g As Graphics, ByVal inRect As Rectangle)
		If DataGridView Is Nothing Then Exit Sub
		If meText Is Nothing OrElse meText.Length = 0 Then Exit Sub

		Dim sizeText As System.Drawing.SizeF
		Using noWrapFormat As New StringFormat(StringFormatFlags.NoWrap)
			sizeText = g.MeasureString(meText, DataGridView.Font, CType(Size, SizeF), noWrapFormat, meText.Length, 1)
		End Using
		Dim w As Integer = inRect.Width
		Dim h As Integer = inRect.Height
		' For example, a 98-pixel-wide rect and a 40-pixel-wide text give x = left + 49 - 20.
		Dim x As Integer = inRect.Left + CInt(w / 2) - CInt((sizeText.Width / 2))
		Dim y As Integer = inRect.Top + CInt(h / 2) - CInt((sizeText.Height / 2))

		Dim coloredBrush As SolidBrush = New SolidBrush(OwningColumn.DefaultCellStyle.ForeColor)
		' A column ForeColor with zero alpha, as Color.Empty has, falls back to the grid's
		' ForeColor.
		If OwningColumn.DefaultCellStyle.ForeColor.A = 0 Then
			coloredBrush.Dispose()
			coloredBrush = New SolidBrush(DataGridView.ForeColor)
		End If

		g.DrawString(meText, DataGridView.Font, coloredBrush, x, y)
		coloredBrush.Dispose()

	End Sub

	Private Sub DrawProgress(ByVal g As Graphics, ByVal inRect As Rectangle)
		DrawProgressBackground(g, New Rectangle(inRect.X + 1, inRect.Y + 1, inRect.Width, inRect.Height), Me.Value)
		DrawProgressBorder(g, inRect)
	End Sub

	Private Sub DrawProgressBorder(ByVal g As Graphics, ByVal inRect As Rectangle)
		' R and B are the last pixel column and row inside inRect.
		Dim R As Integer = inRect.Width + inRect.X - 1
		Dim B As Integer = inRect.Height + inRect.Y - 1
		Dim L As Integer = inRect.X
		Dim T As Integer = inRect.Y
		Dim borderPenColor As New Pen(Color.Gray)
		Dim borderBrushColor As New SolidBrush(Color.FromArgb(&H91, &H91, &H91))

		' Each line stops one pixel short of the corners, so the four corner pixels stay
		' unpainted.
		g.DrawLine(borderPenColor, L + 1, T, R - 1, T)
		g.DrawLine(borderPenColor, R, T + 1, R, B - 1)
		g.DrawLine(borderPenColor, L, T + 1, L, B - 1)
		g.DrawLine(borderPenColor, L + 1, B, R - 1, B)
		borderPenColor.Dispose()
		borderBrushColor.Dispose()

	End Sub

	Private Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal perCent As Integer)
		Dim green1 As ButtonColor = GetColor(ColorStyle.green, MouseState.down, True)
		Dim green2 As ButtonColor = GetColor(ColorStyle.green, MouseState.down, False)
		Dim gray1 As ButtonColor = GetColor(ColorStyle.progressGray, MouseState.down, True)
		Dim gray2 As ButtonColor = GetColor(ColorStyle.progressGray, MouseState.down, False)

		Dim rectGray As Rectangle = New Rectangle(inRect.X, inRect.Y, inRect.Width - 2, inRect.Height - 1)
		Dim rectGreen As Rectangle
		Dim width As Integer = 0

		If perCent > 100 Then perCent = 100
		' For example, a 100-pixel cell gives a 98-wide rect; at 50% width is 49, so green is 47
		' wide and gray is 96 wide. At 100% green reaches 96 and matches gray.
		width = CInt((Convert.ToDouble(inRect.Width) / Convert.ToDouble(100)) * Convert.ToDouble(perCent))
		If width > inRect.Width Then width = inRect.Width

		rectGreen = New Rectangle(inRect.X, inRect.Y, width - 2, inRect.Height - 1)

		' Gray covers the whole track first, and green is drawn over it.
		DrawProgressBackground(g, rectGray, gray1, gray2)
		' At 0% or below, the green width is zero or negative, and the green part is skipped.
		If rectGreen.Width > 0 Then
			DrawProgressBackground(g, rectGreen, green1, green2)
		End If

	End Sub

	Private Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As System.Drawing.Rectangle, _
		ByVal clr1 As ButtonColor, ByVal clr2 As ButtonColor)

		RectangleFiller.FillRectangle(g, inRect, clr1.Color1, clr1.Color2, clr2.Color1, clr2.Color2)
	End Sub

End Class
End Namespace
