' A grid cell that paints an image centered horizontally in place of text, and records where the
' image was drawn. While the mouse is over the cell, the grid's cursor becomes the owning
' SipImageColumn's cursor.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D


Namespace Controls
Public Class SipImageCell
	Inherits DataGridViewTextBoxCell

	Private meImage As Image = Nothing
	Private meImageBounds As Rectangle = Rectangle.Empty
	Private prevCursor As Cursor = Cursors.Arrow

	Public ReadOnly Property ImageBounds() As Rectangle
		Get
			Return meImageBounds
		End Get
	End Property

	Public Property Image() As Image
		Get
			Return meImage
		End Get
		Set(ByVal value As Image)
			meImage = value
			Refresh()
		End Set
	End Property

	Public Shadows Property Value() As Integer
		Get
			Try
				' Returns 0 for any non-numeric content, so "abc" reads as 0 and "12" as 12.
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
		End Set
	End Property

	Public Sub Refresh()
		If DataGridView IsNot Nothing Then DataGridView.InvalidateCell(Me)
	End Sub

	Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
		' Removing ContentForeground lets the base draw background, borders and selection but no
		' text.
		If (paintParts And DataGridViewPaintParts.ContentForeground) = DataGridViewPaintParts.ContentForeground Then
			' Suppress cell text painting.
			paintParts = paintParts And Not DataGridViewPaintParts.ContentForeground
		End If

		MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

		If meImage Is Nothing Then Exit Sub

		Try
			' For example, a 100-pixel cell and a 16-pixel image give an offset of 42; y sits 2
			' pixels below the top, both shifted by the padding.
			Dim x As Integer = CInt(cellBounds.Width / 2 - meImage.Width / 2)
			Dim y As Integer = 2

			x += cellBounds.Left
			y += cellBounds.Top
			x += Style.Padding.Left
			y += Style.Padding.Top

			' Updated on every paint, so it holds the last drawn position and is empty before the
			' first paint.
			meImageBounds = New Rectangle(x, y, meImage.Width, meImage.Height)
			graphics.InterpolationMode = InterpolationMode.NearestNeighbor
			graphics.DrawImage(meImage, x, y, meImage.Width, meImage.Height)
			' The grid must be a SipExtendedView; otherwise the cast fails after drawing and the
			' error is reported.
			DirectCast(DataGridView, SipExtendedView).AdaptSubTextostionAndHeight(meImage.Height)
		Catch ex As Exception
			Common.Diagnostics.ErrorReporting.ReportError(ex)
		End Try

	End Sub

	Public Shadows ReadOnly Property OwningColumn() As SipImageColumn
		Get
			Return DirectCast(MyBase.OwningColumn, SipImageColumn)
		End Get
	End Property


	Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
		' prevCursor is set to Arrow rather than the grid's current cursor, so leaving always
		' restores Arrow.
		prevCursor = Cursors.Arrow
		Me.DataGridView.Cursor = OwningColumn.Cursor
		MyBase.OnMouseEnter(rowIndex)
	End Sub


	Protected Overrides Function MouseLeaveUnsharesRow(ByVal rowIndex As Integer) As Boolean
		' Serves as the mouse-leave hook: it restores the cursor, then lets the base decide the
		' return value.
		Me.DataGridView.Cursor = prevCursor
		Return MyBase.MouseLeaveUnsharesRow(rowIndex)
	End Function

End Class
End Namespace
