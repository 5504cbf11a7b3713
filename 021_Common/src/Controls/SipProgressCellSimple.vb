' Draws a grid cell as a horizontal progress bar with an optional caption on top. The cell's
' numeric Value is the percentage, while the caption comes from the separate Text property and is
' not the grid value. Paint fills the row background, DrawProgress passes an inset rectangle and
' Value to DrawProgressBackground, and DrawText then centres or right-aligns the caption over the
' bar. Setting Value or calling Refresh invalidates only this cell so the grid repaints it.
Imports System.Windows.Forms
Imports System.Drawing
Imports Common.Diagnostics

Namespace Controls
Public Class SipProgressCellSimple
    Inherits DataGridViewTextBoxCell
#Region "Private Member Variables"

    ''' <summary>
    ''' Cell bounds from the latest Paint, copied there before either drawing helper reads them.
    ''' </summary>
    Private meWidth As Int32 = 0
    Private meHeight As Int32 = 0
    Private meLeft As Int32 = 0
    Private meTop As Int32 = 0
    ''' <summary>
    ''' Bar fill colour, light gray unless the colour constructor supplies another.
    ''' </summary>
    Private prgrClr As Color = Color.LightGray
    Private meTextAlignment As ContentAlignment
    Private meText As String = ""

#End Region

#Region "Contructors"

    Public Sub New()
    End Sub

    Public Sub New(ByVal c As Color)
        prgrClr = c
    End Sub

#End Region

#Region "Local Methods"

    ''' <summary>
    ''' Asks the grid to repaint just this cell; does nothing while the cell is not attached to a
    ''' grid.
    ''' </summary>
    Public Sub Refresh()
        If DataGridView IsNot Nothing Then DataGridView.InvalidateCell(Me)
    End Sub

#End Region

#Region "Public Methods"

    Public Property TextAlignment() As ContentAlignment
        Get
            Return Me.meTextAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            Me.meTextAlignment = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return meText
        End Get
        Set(ByVal value As String)
            meText = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the base Value to expose it as an integer percentage. Anything non-numeric, including
    ''' Nothing, reads as 0, and a failed conversion is reported and also reads as 0.
    ''' </summary>
    Public Shadows Property Value() As Int32
        Get
            Try
                If IsNumeric(MyBase.Value) Then
                    Return Convert.ToInt32(MyBase.Value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return 0
            End Try

        End Get
        Set(ByVal value As Int32)
            'overridden value
            MyBase.Value = value
            ' Without this the bar keeps showing the old percentage until the grid repaints for
            ' another reason.
            Refresh()
        End Set
    End Property

#End Region

#Region "Protected Members"

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Int32, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Dim backClr As Color = Color.White

        Dim isSel As Boolean = OwningRow.Selected

        ' Row colour comes from SipExtendedView when the grid is one; otherwise selected rows use
        ' the grid's selection colour and all others white.
        If TypeOf DataGridView Is SipExtendedView Then
            backClr = CType(DataGridView, SipExtendedView).RowBackColor(Me.RowIndex)
        Else
            If DataGridView.Rows(Me.RowIndex).Selected = True Then
                backClr = DataGridView.DefaultCellStyle.SelectionBackColor
            Else
                backClr = Color.White
            End If

        End If

        meWidth = cellBounds.Width
        meHeight = cellBounds.Height
        meLeft = cellBounds.Left
        meTop = cellBounds.Top

        Using bg As New SolidBrush(backClr)
            graphics.FillRectangle(bg, cellBounds)
        End Using

        ' Bar and caption share one rectangle, 3 pixels down from the top, 2 short at the bottom
        ' and 2 short at the right; a 100x20 cell at (0,0) gives (0,3,98,15).
        DrawProgress(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))

        DrawText(graphics, New Rectangle(meLeft, meTop + 3, meWidth - 2, meHeight - 5))
    End Sub

    Protected Overridable Sub DrawText(ByVal g As Graphics, ByVal inRect As Rectangle)

        ' The grid's font is needed, so a detached cell draws no caption; an empty or missing
        ' caption draws nothing either.
        If DataGridView Is Nothing Then Exit Sub

        If meText Is Nothing OrElse meText.Length = 0 Then Exit Sub

        Dim s As SizeF
        Using sf As New StringFormat(StringFormatFlags.NoWrap)
            s = g.MeasureString(meText, DataGridView.Font, CType(Size, SizeF), sf, meText.Length, 1)
        End Using
        Dim w As Int32 = inRect.Width
        Dim h As Int32 = inRect.Height
        ' Centring: with a 98-wide rectangle and 40-wide text, x = left + 49 - 20 = left + 29.
        Dim x As Int32 = inRect.Left + CInt((w / 2)) - CInt(s.Width / 2)
        Dim y As Int32 = inRect.Top + CInt((h / 2)) - CInt(s.Height / 2)

        Dim b As New SolidBrush(OwningColumn.DefaultCellStyle.ForeColor)

        ' A column fore colour with zero alpha, such as an unset Color.Empty, would draw
        ' invisibly, so the grid's fore colour is used instead.
        If OwningColumn.DefaultCellStyle.ForeColor.A = 0 Then
            b.Dispose()
            b = New SolidBrush(DataGridView.ForeColor)
        End If

        ' Only MiddleRight is handled specially, ending the text 10 pixels from the right edge;
        ' every other alignment stays centred.
        If Me.meTextAlignment = ContentAlignment.MiddleRight Then
            x = CInt(inRect.Left + inRect.Width - s.Width - 10)
        End If

        g.DrawString(meText, DataGridView.Font, b, x, y)
        b.Dispose()

    End Sub

#End Region

#Region "Private Methods"

    Private Sub DrawProgress(ByVal g As Graphics, ByVal inRect As Rectangle)
        DrawProgressBackground(g, New Rectangle(inRect.X + 1, inRect.Y + 1, inRect.Width, inRect.Height), Me.Value)
    End Sub

    ''' <summary>
    ''' Turns a percentage into a filled width; values above 100 are clamped. A 98-wide rectangle at
    ''' 50 gives w = 49, drawn 47 wide and one pixel shorter. Zero or negative percentages give a
    ''' width of at most -2, which the Width check skips.
    ''' </summary>
    Private Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal perCent As Integer)
        Dim r As Rectangle
        Dim w As Int32 = 0
        If perCent > 100 Then perCent = 100
        w = CInt(inRect.Width / 100 * perCent)
        If w > inRect.Width Then w = inRect.Width

        r = New Rectangle(inRect.X, inRect.Y, w - 2, inRect.Height - 1)
        Using b As New SolidBrush(prgrClr)
            If r.Width > 0 Then g.FillRectangle(b, r)
        End Using

    End Sub

#End Region

End Class
End Namespace
