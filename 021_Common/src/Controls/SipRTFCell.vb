' Grid cell that keeps rich-text markup and paints it as formatted words. SetValue stores the raw
' markup in the cell, flags it for parsing and gives the grid only the extracted plain text. Paint
' gathers the row colour and a cached font, then DrawText parses any flagged markup into a
' Common.Data.RTF document, walks its elements in Index order and hands each run to the nested
' RTFCellPainter, which lays words out left to right with optional wrapping. The cell expects a
' SipRTFColumn as its column and a SipExtendedView as its grid.
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Diagnostics

Namespace Controls
Public Class SipRTFCell
    Inherits DataGridViewTextBoxCell
    ''' <summary>
    ''' Cell bounds from the latest Paint; DrawText hands them to the painter as the layout area.
    ''' </summary>
    Private meWidth As Int32 = 0
    Private meHeight As Int32 = 0
    Private meLeft As Int32 = 0
    Private meTop As Int32 = 0
    ''' <summary>
    ''' Raw markup as last set through RTF or SetValue; the grid value holds only its plain text.
    ''' </summary>
    Private meRTF As String = ""
    Private meMultiline As Boolean = False
    ''' <summary>
    ''' Font cached on the first paint together with the three column colours; later changes to
    ''' those column settings are not reread by this cell.
    ''' </summary>
    Private meFont As Font = Nothing
    Private meReadOnlyForeColor As System.Drawing.Color = Drawing.Color.Gray

    Private meForeColor As System.Drawing.Color
    Private meSelForeColor As System.Drawing.Color

    ''' <summary>
    ''' Parsed form of meRTF, rebuilt only when meMustInitRtf is set, so repaints do not reparse
    ''' unchanged markup.
    ''' </summary>
    Private meRTFDoc As New Common.Data.RTF.Document
    Private meDesignModeTester As New DesignModeTester
    Private meRTFPainter As New RTFCellPainter
    ''' <summary>
    ''' When False, Paint defers entirely to ordinary text-cell painting of the grid value.
    ''' </summary>
    Private meDrawRtf As Boolean = True

    Public Property DrawRtf() As Boolean
        Get
            Return meDrawRtf
        End Get
        Set(ByVal value As Boolean)
            meDrawRtf = value
        End Set
    End Property
    Public Property RTF() As String
        Get
            Return meRTF
        End Get
        Set(ByVal value As String)
            ' Only stores and flags the markup; unlike SetValue it leaves the grid value alone
            ' until the next paint rewrites it.
            SetRTF(value)
        End Set
    End Property

    Private meMustInitRtf As Boolean = False
    Sub New()
        MyBase.New()

        'Set simple initial
        Style.Format = "s"
    End Sub

    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        Dim o As Object = MyBase.GetValue(rowIndex)

        If o Is Nothing Then
            o = New String(CType("", Char()))
        End If

        Return o
    End Function

    ''' <summary>
    ''' The incoming value must be a String or Nothing, and Nothing becomes empty. The markup is
    ''' kept for drawing, while the base value receives the plain text produced by GetTextFromRtf.
    ''' </summary>
    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal inVal As Object) As Boolean
        If inVal Is Nothing Then
            inVal = New String(CType("", Char()))
        End If

        SetRTF(CType(inVal, String))
        Return MyBase.SetValue(rowIndex, GetTextFromRtf(CType(inVal, String)))
    End Function

    Private Sub SetRTF(ByVal inVal As String)
        meRTF = inVal
        meMustInitRtf = True 'set the RTF -Document to be instantiated when drawing the cell
    End Sub

    Public Property Multiline() As Boolean
        Get
            Return meMultiline
        End Get
        Set(ByVal value As Boolean)
            meMultiline = value
        End Set
    End Property

    Public Sub Refresh()
        If DataGridView IsNot Nothing Then DataGridView.InvalidateCell(Me)
    End Sub

    ''' <summary>
    ''' Repaints at once so the new read-only state shows without waiting for another invalidation.
    ''' </summary>
    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MyBase.ReadOnly = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Direct cast of the base column, so reading it from a cell in any other column type throws.
    ''' </summary>
    Public Shadows ReadOnly Property OwningColumn() As SipRTFColumn
        Get
            Return DirectCast(MyBase.OwningColumn, SipRTFColumn)
        End Get
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Int32, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        If meDrawRtf = False Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Exit Sub
        End If

        If DesignMode Then
            Exit Sub
        End If

        ' The cast requires a SipExtendedView grid and throws for any other grid type.
        Dim backClr As Color = CType(DataGridView, SipExtendedView).RowBackColor(Me.RowIndex)
        Dim isSel As Boolean = OwningRow.Selected
        Dim s As String = CType(Me.Value, String)

        meWidth = cellBounds.Width
        meHeight = cellBounds.Height
        meLeft = cellBounds.Left
        meTop = cellBounds.Top

        If meFont Is Nothing Then
            meFont = GetFont()
            meSelForeColor = OwningColumn.SelectionForeColor
            meForeColor = OwningColumn.ForeColor
            meReadOnlyForeColor = OwningColumn.ReadOnlyForeColor
        End If

        ' Selected rows get no fill here, leaving whatever the grid painted beneath.
        If isSel = False Then
            Using br As New SolidBrush(backClr)
                graphics.FillRectangle(br, cellBounds)
            End Using
        End If

        DrawText(graphics, isSel)
    End Sub

    Private Function GetFont() As Font
        ' Fixed Verdana 9 regular; neither grid nor column font is consulted.
        Return New Font("Verdana", 9, FontStyle.Regular)
    End Function

    Private Sub DrawText(ByVal g As Graphics, ByVal isSel As Boolean)
        Dim t As Common.Data.RTF.Text
        Dim c As Color = Color.White
        Dim f As Font = meFont
        Dim s As New System.Text.StringBuilder
        Dim tt As String = ""
        Dim wholeTextBold As Boolean = OwningColumn.WholeTextBold

        'Populate RTF -Document
        If meMustInitRtf Then
            ' Reparses only after SetRTF has flagged new markup.
            meRTFDoc.RTF = meRTF
            meMustInitRtf = False
        End If

        If Not DesignMode Then
            meRTFPainter.NewCell(meLeft, meTop, meWidth, meHeight, g, meMultiline)

            ' The outer counter runs 1 to Count and the inner loop scans every element for that
            ' Index, so runs draw in Index order whatever order Values returns; each element is
            ' cast to a Text run.
            For i As Int32 = 1 To meRTFDoc.Elements.Count
                For Each e As Common.Data.RTF.Element In meRTFDoc.Elements.Values
                    If e.Index = i Then
                        t = CType(e, Common.Data.RTF.Text)

                        ' Column-wide bold overrides the run's own weight, and a new Font is built
                        ' for every run.
                        If t.Bold = True Or wholeTextBold = True Then
                            f = New Font(meFont, FontStyle.Bold)
                        Else
                            f = New Font(meFont, FontStyle.Regular)
                        End If

                        ' A highlight equal in RGB to the grid background becomes transparent
                        ' through GetBackColor.
                        c = GetBackColor(t.Highlight.ColorObject)
                        tt = Common.Data.RTF.Text.ConvertToNonRTF(t.Text)
                        meRTFPainter.DrawText(tt, f, t.Color.ColorObject, c)
                        s.Append(tt)
                    End If
                Next
            Next
        End If

        ' Writes the plain text just drawn back into the base value, bypassing the overridden
        ' SetValue so the stored markup is kept.
        MyBase.SetValue(RowIndex, s.ToString)
    End Sub

    ''' <summary>
    ''' Parses into a separate document so meRTFDoc is untouched, joining the runs' plain text in
    ''' Index order without separators. Any parse or cast failure is reported and yields an empty
    ''' string; in design mode the result is empty too.
    ''' </summary>
    Private Function GetTextFromRtf(ByVal inRTF As String) As String
        Dim doc As New Common.Data.RTF.Document
        Dim t As Common.Data.RTF.Text
        Dim s As New System.Text.StringBuilder

        Try
            doc.RTF = inRTF

            If Not DesignMode Then
                For i As Int32 = 1 To doc.Elements.Count
                    For Each e As Common.Data.RTF.Element In doc.Elements.Values
                        If e.Index = i Then
                            t = CType(e, Common.Data.RTF.Text)

                            s.Append(Common.Data.RTF.Text.ConvertToNonRTF(t.Text))
                        End If
                    Next
                Next
            End If

            Return s.ToString
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    Private Function GetBackColor(ByVal inClr As Color) As Color
        Dim c As Color = inClr

        ' Only red, green and blue are compared, so a colour differing just in alpha still counts
        ' as a match.
        If inClr.R = DataGridView.BackgroundColor.R And inClr.G = DataGridView.BackgroundColor.G And inClr.B = DataGridView.BackgroundColor.B Then
            c = Color.Transparent
        End If

        Return c
    End Function

    Private ReadOnly Property DesignMode() As Boolean
        Get
            Return meDesignModeTester.IsDesignMode
        End Get
    End Property

    ''' <summary>
    ''' Layout cursor for one cell: NewCell resets the pen position, and each DrawText call
    ''' continues where the previous run ended, so successive runs flow as one stream of words.
    ''' </summary>
    Private Class RTFCellPainter
        ''' <summary>
        ''' Space width from the first font measured, cached for the painter's lifetime and used for
        ''' word gaps and width estimates.
        ''' </summary>
        Private blankWidth As Single = 0
        Private x As Int32 = 0
        Private y As Int32 = 0

        Private cellY As Int32 = 0
        Private cellX As Int32 = 0
        Private cellW As Int32 = 0
        Private cellH As Int32 = 0
        Private g As Graphics
        Private f As Font
        Private fClr As Color
        Private bClr As Color
        Private meMultiline As Boolean = False

        Sub New()
            'Empty
        End Sub

        Public Sub NewCell(ByVal inX As Integer, ByVal inY As Integer, ByVal inW As Int32, ByVal inH As Int32, ByVal inG As Graphics, ByVal inMultiline As Boolean)
            cellX = inX
            ' Text starts 4 pixels in from the left and 3 down from the top of the cell.
            x = inX + 4
            cellY = inY
            y = inY + 3
            cellW = inW
            cellH = inH
            g = inG
            meMultiline = inMultiline
        End Sub

        Public Sub DrawText(ByVal inText As String, ByVal inFont As Font, ByVal inFClr As System.Drawing.Color, ByVal inBClr As System.Drawing.Color)
            f = inFont
            fClr = inFClr
            bClr = inBClr

            Dim s As SizeF = g.MeasureString(" ", inFont)
            Dim cW As Int32 = 0
            Dim newRow As Boolean = False
            Dim isOutOfBound As Boolean = False

            If blankWidth = 0 Then blankWidth = s.Width

            ' Leading line breaks start a new line in multiline mode; on a single line each
            ' becomes one space's advance.
            Do While inText.StartsWith(Environment.NewLine)
                If meMultiline Then
                    y += s.Height
                    x = cellX + 4
                Else
                    x += blankWidth
                End If
                inText = inText.Substring(Environment.NewLine.Length)
            Loop

            ' Splitting on single spaces means two spaces in a row yield an empty word that still
            ' advances by a gap.
            Dim textCell() As String = inText.Split(New Char() {" "c})

            For j As Int32 = 0 To textCell.Length - 1
                cW = GetTextWidth(textCell(j))

                ' A word crossing the right edge wraps in multiline mode; on a single line newRow
                ' stays set, so the rest of this run is skipped, and because x keeps advancing,
                ' later runs start past the edge too.
                If x + cW > cellX + cellW Then
                    If meMultiline Then
                        y += s.Height
                        x = cellX + 4
                    Else
                        newRow = True
                    End If
                End If

                ' Once a line would reach below the cell bottom, no further words of this run are
                ' drawn.
                If y + s.Height > cellY + cellH Then
                    isOutOfBound = True
                End If

                If newRow = False And isOutOfBound = False Then
                    Using bBr As New SolidBrush(bClr), fBr As New SolidBrush(fClr)
                        ' The highlight box starts half a space right of the pen and spans the
                        ' word's estimated width and one line height.
                        g.FillRectangle(bBr, New RectangleF(x + blankWidth / 2, y, cW, s.Height))
                        g.DrawString(textCell(j), f, fBr, x, y)
                    End Using
                End If

                ' The gap is added only between words, so the next run begins right after this
                ' run's last word; "ab cd" with widths 20 and 22 and a 10-wide space advances x by
                ' 20 + 10 + 22 = 52.
                If j = textCell.Length - 1 Then
                    x += cW
                Else
                    x += cW + blankWidth
                End If
            Next
        End Sub


        Private Function GetTTTWidth(ByVal inText As String) As Int32
            Dim p As New Point(10, 10)
            Dim flags As TextFormatFlags = (TextFormatFlags.NoClipping Or TextFormatFlags.NoPadding)
            Dim maxSize As Size = New Size(Int32.MaxValue, Int32.MaxValue)

            Return TextRenderer.MeasureText(g, inText, f, maxSize, flags).Width
        End Function

        ''' <summary>
        ''' Estimates a word's width: a space adds blankWidth, any other character adds its measured
        ''' width less blankWidth when that is larger. With blankWidth 10 and a letter measured at
        ''' 17, each letter adds 7.
        ''' </summary>
        Private Function GetTextWidth(ByVal inText As String) As Integer
            Dim textWidth As Int32 = 0
            Dim charCells() As Char = inText.ToCharArray
            Dim c As Char

            Dim charWidth As Single = 0
            For k As Int32 = 0 To charCells.Length - 1
                c = charCells(k)
                If Convert.ToInt32(c) = 32 Then
                    textWidth += blankWidth
                Else
                    charWidth = g.MeasureString(c.ToString, f).Width
                    If charWidth > blankWidth Then textWidth += Convert.ToInt32(charWidth - blankWidth)
                End If
            Next
            Return textWidth
        End Function

        Private Function MeasureDisplayStringWidth(ByVal graphics As Graphics, ByVal text As String, ByVal font As Font) As Single
            Dim format As New StringFormat()
            Dim rect As New RectangleF(0, 0, 1000, 1000)
            Dim ranges As CharacterRange() = {New CharacterRange(0, text.Length)}
            Dim regions As Region() = New Region(0) {}

            format.SetMeasurableCharacterRanges(ranges)

            Dim newRegions() As Region = graphics.MeasureCharacterRanges(text, font, rect, format)
            Dim bounds As RectangleF = newRegions(0).GetBounds(graphics)

            Return bounds.Right + 1.0F
        End Function
    End Class

    ''' <summary>
    ''' Component used only to supply the design-mode flag the cell checks before painting and
    ''' extracting text.
    ''' </summary>
    Private Class DesignModeTester
        Inherits UserControl

        Sub New()
            MyBase.New()
        End Sub

        Public ReadOnly Property IsDesignMode() As Boolean
            Get
                Return MyBase.DesignMode
            End Get
        End Property

    End Class

End Class
End Namespace
