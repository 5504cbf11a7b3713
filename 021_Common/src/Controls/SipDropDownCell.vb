' Implements a DataGridView text cell that paints its own value and a small down arrow, and opens
' a context menu of ToolStripItems below the text so the user can pick one. Paint copies the cell
' bounds into fields, and OnClick, ShowDropDownList, DrawArrow and MouseOnSmallArrowRect all
' measure against those saved bounds, so a cell must be painted before clicks land correctly. A
' menu click, the SelectedItem setter and a split-button click on the text part all go through
' SelectItem. SelectItem updates Value and Image, repaints and raises ItemSelected with the item's
' Name parsed as an integer key. Mouse moves and leaves toggle a hover flag that widens the
' painted arrow background.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Diagnostics

Namespace Controls
Public Class SipDropDownCell
   Inherits DataGridViewTextBoxCell

   ''' <summary>
   ''' DropDownButton opens the menu on any click of an editable cell. SplitButton opens it only for
   ''' a click in the rightmost 20 pixels and otherwise re-selects the current item.
   ''' </summary>
   Public Enum SipCellDropDownStyle
      DropDownButton = 1
      SplitButton = 2
   End Enum

   ''' <summary>
   ''' The key is -1 when there is no item or its Name does not parse as an Integer.
   ''' </summary>
   Public Event ItemSelected(ByVal sender As SipDropDownCell, ByVal key As Integer)

    Public WithEvents dropDownMenu As New SipContextMenu
    Public DropDownStyle As SipCellDropDownStyle = SipCellDropDownStyle.DropDownButton

   ''' <summary>
   ''' Menu position in grid coordinates, set by DrawText to the cell's left edge and 5 pixels below
   ''' the measured text.
   ''' </summary>
   Private meDropDownPos As Point
   ''' <summary>
   ''' Copied from cellBounds on each Paint and zero until the first paint, so click hit-tests
   ''' before then see a zero-width cell.
   ''' </summary>
   Private meWidth As Integer = 0
   Private meHeight As Integer = 0
   Private meLeft As Integer = 0
   Private meTop As Integer = 0
   Private meImage As Image = Nothing
   Private meReadOnlyForeColor As Color = Color.Gray
   Private meSelectedItem As ToolStripItem = Nothing
   ''' <summary>
   ''' Reset to Arrow on every mouse enter, so leaving the cell restores Arrow rather than the
   ''' grid's earlier cursor.
   ''' </summary>
   Private prevCursor As Cursor = Cursors.Arrow
   Private readOnlyforeColorSet As Boolean = False

   Sub New()
      MyBase.New()
      Style.Format = "s"
      ' AutoSize is off because ShowDropDownList sizes the menu by hand. The image margin is
      ' hidden, so SelectItem clears Image unless ShowImageMargin is turned on later.
      dropDownMenu.AutoSize = False
      dropDownMenu.ShowImageMargin = False
      dropDownMenu.ShowCheckMargin = False
   End Sub

   Public Sub Refresh()
      If Not DataGridView Is Nothing Then
         DataGridView.InvalidateCell(Me)
      End If
   End Sub
   Public Property ReadOnlyForeColor() As Color
      Get
         ' Until a color is set explicitly, each read follows the column's current default fore
         ' color.
         If Not readOnlyforeColorSet Then
            meReadOnlyForeColor = OwningColumn.DefaultCellStyle.ForeColor
         End If

         Return meReadOnlyForeColor
      End Get
      Set(ByVal value As Color)
         meReadOnlyForeColor = value
         readOnlyforeColorSet = True
         Refresh()
      End Set
   End Property
   Public Overrides Property [ReadOnly]() As Boolean
      Get
         Return MyBase.ReadOnly
      End Get
      Set(ByVal value As Boolean)
         MyBase.ReadOnly = value
         Refresh()
      End Set
   End Property
   Public Shadows ReadOnly Property OwningColumn() As SipDropDownColumn
      Get
         ' CType throws if the cell sits in a column of another type, and Paint and DrawText
         ' depend on this cast.
         Return CType(MyBase.OwningColumn(), SipDropDownColumn)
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
   Public ReadOnly Property Items() As ToolStripItemCollection
      Get
         Return dropDownMenu.Items
      End Get
   End Property
   Public Overrides ReadOnly Property EditType() As Type
      Get
         ' No editing control is hosted, so the value changes only through the menu.
         Return Nothing
      End Get
   End Property

    ' made a bug with large cell size and images fixed
   Protected Overrides Sub OnClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
      ' For a 120-pixel-wide cell, a mouse-down at X of 100 or more opens the menu.
      Dim maxDropLeft As Integer = meWidth - 20
      Dim myView As SipSimpleView

      If DropDownStyle = SipCellDropDownStyle.DropDownButton Then
         If Not [ReadOnly] Then
            ShowDropDownList()
         End If
      ElseIf DropDownStyle = SipCellDropDownStyle.SplitButton Then
         ' On any other grid type the split button cannot open the menu and only re-selects.
         If TypeOf DataGridView Is SipSimpleView Then
            myView = CType(DataGridView, SipSimpleView)
            If myView.cellMDownPos.X >= maxDropLeft Then
               'open popup
               If Not [ReadOnly] Then
                  ShowDropDownList()
               End If
            Else
               'set default item
               SelectItem(meSelectedItem)
            End If
         Else
            'set default item
            SelectItem(meSelectedItem)
         End If
      End If
   End Sub

    Protected Sub ShowDropDownList()
        'set the width of the dropdown
        Dim maxWidth As Integer = meWidth
        Dim tmpMax As Integer = 0
        ' Height is reset so the loop can add 20 per item plus 4, so three items give 64.
        dropDownMenu.Height = 0

        For Each itm As ToolStripItem In dropDownMenu.Items
            tmpMax = GetMaxItemWidth(itm)
            If tmpMax > maxWidth Then maxWidth = tmpMax
        Next

        For Each itm As ToolStripItem In dropDownMenu.Items
            itm.AutoSize = False
            itm.Width = maxWidth
            itm.Height = 20

            'count the height
            dropDownMenu.Height += itm.Height
        Next

        dropDownMenu.Width = maxWidth
        dropDownMenu.Height += 4
        dropDownMenu.Show(DataGridView, meDropDownPos)

    End Sub

   Protected Function GetMaxItemWidth(ByVal itm As ToolStripItem) As Integer
      Const adder As Integer = 17
      ' Measures with the owning ToolStrip's graphics, so the item must already belong to a menu.
      ' The 10000-pixel layout width keeps long text from being cut.
      Using g As Graphics = itm.Owner.CreateGraphics, sf As New StringFormat(StringFormatFlags.NoWrap)

      Dim prefferedSize As SizeF = New SizeF(10000, 40)

      Dim measuredStringSize = g.MeasureString(itm.Text, itm.Font, prefferedSize, sf, itm.Text.Length, 1)
      ' A text width of 80.4 returns CInt(97.4), which is 97.
      Return CInt(adder + measuredStringSize.Width)
      End Using
   End Function

   Public Property SelectedItem() As ToolStripItem
      Get
         Return meSelectedItem
      End Get
      Set(ByVal value As ToolStripItem)
         ' Goes through SelectItem, so setting the property also raises ItemSelected.
         SelectItem(value)
      End Set
   End Property

   Private Sub dropDownMenu_ItemClicked(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles dropDownMenu.ItemClicked
      SelectItem(e.ClickedItem)
   End Sub
   ' added Key Index to event
   Public Sub SelectItem(ByVal itm As ToolStripItem)
      Dim itmStrKey As String
      ' The key stays -1 when no item is given or the item's Name is not an Int32.
      Dim itmKey As Long = -1

      If Not itm Is Nothing Then
         ' The item image is shown only when the menu shows an image margin, which the constructor
         ' turns off.
         If dropDownMenu.ShowImageMargin Then
            Me.Image = itm.Image
         Else
            Me.Image = Nothing
         End If

         meSelectedItem = itm
         Me.Value = itm.Text

         ' added Key Index to event

         itmStrKey = itm.Name
         Dim intKey As Integer
         ' A Name of "42" gives key 42, and "abc" or an empty Name leaves -1.
         If Integer.TryParse(itmStrKey, intKey) Then
            itmKey = intKey
         End If

      Else
         Me.Image = Nothing
         Me.Value = ""
      End If

      Refresh()

      ' CInt cannot overflow here because itmKey came from an Integer or is -1.
      RaiseEvent ItemSelected(Me, CInt(itmKey))

   End Sub

   Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

      ' The grid must be a SipExtendedView, and the background color comes from it per row.
      Dim backColor As Color = CType(DataGridView, SipExtendedView).RowBackColor(Me.RowIndex)
      Dim isSel As Boolean = OwningRow.Selected

       ' made a bug with large cell size and images fixed
      meWidth = cellBounds.Width
      meHeight = cellBounds.Height
      meLeft = cellBounds.Left
      meTop = cellBounds.Top

      ' For a selected row this method fills no background.
      If Not isSel Then
         Using backBrush As New SolidBrush(backColor)
            graphics.FillRectangle(backBrush, cellBounds)
         End Using
      End If

      ' The arrow is drawn first so the text lies over the button background.
      DrawArrow(graphics)
      DrawText(graphics, isSel)
   End Sub

   Private Sub DrawText(ByVal g As Graphics, ByVal isSel As Boolean)
      Dim fnt As Font = GetFont()
      Dim str As String = Convert.ToString(Value)
      Dim strSz As SizeF
      Using sf As New StringFormat(StringFormatFlags.NoWrap)
         ' The cell's own Size is the layout area for measuring.
         strSz = g.MeasureString(str, fnt, Size, sf, str.Length, 1)
      End Using
      Dim textTop As Integer = meTop
      Dim textLeft As Integer = meLeft
      Dim textColor As Color = Color.Black

      ' Top alignments sit 2 pixels below the top, and every other alignment is centered
      ' vertically. For a height of 22 and text 14 pixels high, that is top plus 4.
      If OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter Or OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft Then
         textTop = meTop + 2
      ElseIf OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter Then
         textTop = CType(meTop + ((meHeight / 2) - (strSz.Height / 2)), Integer)
      Else
         textTop = CType(meTop + ((meHeight / 2) - (strSz.Height / 2)), Integer)
      End If

      If isSel Then
         textColor = OwningColumn.DefaultCellStyle.SelectionForeColor
      Else
         textColor = OwningColumn.DefaultCellStyle.ForeColor
      End If

      ' The read-only color wins over the selection color.
      If [ReadOnly] Then
         textColor = ReadOnlyForeColor
      End If

      ' A color with zero alpha, such as an unset style color, falls back to black.
      If textColor.A = 0 Then
         textColor = Color.Black
      End If

      ' With text at top plus 4 and 14 pixels high, the menu opens at top plus 23.
      meDropDownPos = New Point(meLeft, CType(textTop + strSz.Height + 5.0F, Integer))

      ' Only TopLeft is drawn flush; every other alignment is inset 4 pixels, and none is
      ' right-aligned.
      If OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft Then
         textLeft = meLeft
      Else
         textLeft = meLeft + 4
      End If

      Using textBrush As New SolidBrush(textColor)
         g.DrawString(str, fnt, textBrush, textLeft, textTop)
      End Using
   End Sub

   Private Function GetFont() As Font
      ' If reading the styles throws, the error is reported and an Arial 8.5 font is returned.
      Try
         If OwningColumn.DefaultCellStyle.Font Is Nothing Then
            Return DataGridView.Font
         Else
            Return OwningColumn.DefaultCellStyle.Font
         End If

      Catch ex As Exception
         ErrorReporting.ReportError(ex)
         Return New Font("Arial", 8.5F, FontStyle.Regular)
      End Try
   End Function

   Public Function MouseOnSmallArrowRect() As Boolean
      Dim retVal As Boolean = False
      Dim cellClickPos As Point = New Point(0, 0)

      Try
         cellClickPos = CType(DataGridView, SipSimpleView).cellMDownPos

         ' Both ends are inclusive, so for width 120 X values from 100 to 120 match. Any
         ' exception, such as a grid that is not a SipSimpleView, gives False.
         If cellClickPos.X >= (meWidth - 20) And cellClickPos.X <= meWidth Then
            retVal = True
         End If
      Catch ex As Exception
         ErrorReporting.ReportError(ex)
         retVal = False
      End Try
      Return retVal
   End Function

   Private Sub DrawArrowBackGround(ByVal g As Graphics)
      Dim oPen As Pen = New Pen(Color.FromArgb(72, 215, 251))
      Dim color1 As Color = Color.FromArgb(232, 246, 253) '= start color 
      Dim color2 As Color = Color.FromArgb(169, 219, 246) '= end color 
      Dim gradientBrush As Brush
      Dim gradientRectangle As Rectangle
      ' The button box starts 4 pixels below the top and is 16 pixels tall. It is clamped to end 3
      ' pixels above the bottom, so a cell 18 pixels high gets a box 11 pixels tall.
      Dim bt As Integer = meTop + 4
      Dim bb As Integer = meTop + 4 + 16
      Dim bx As Integer = meLeft + 4
      Dim bw As Integer = meLeft + meWidth - 4

      ' When hovered the box spans the cell with 4-pixel insets. Otherwise it is a 16-pixel strip
      ' from 20 to 4 pixels short of the right edge.
      If Not mHover Then
         bx = meLeft + meWidth - 20
      End If

      If bb > meTop + meHeight - 3 Then bb = meTop + meHeight - 3

      gradientRectangle = New Rectangle(bx, bt, bw - bx, bb - bt)

      gradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(gradientRectangle, color1, color2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
      g.FillRectangle(gradientBrush, gradientRectangle)
      gradientBrush.Dispose()

      'the border
      g.DrawLine(oPen, bx, bt - 1, bw - 1, bt - 1)
      g.DrawLine(oPen, bx, bb, bw - 1, bb)
      g.DrawLine(oPen, bx - 1, bt, bx - 1, bb - 1)
      g.DrawLine(oPen, bw, bt, bw, bb - 1)
      oPen.Dispose()
   End Sub

   Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
      prevCursor = Cursors.Arrow
      DataGridView.Cursor = OwningColumn.Cursor
      MyBase.OnMouseEnter(rowIndex)
   End Sub

   ''' <summary>
   ''' This hook restores the grid cursor when the mouse leaves the cell.
   ''' </summary>
   Protected Overrides Function MouseLeaveUnsharesRow(ByVal rowIndex As Integer) As Boolean
      DataGridView.Cursor = prevCursor
      Return MyBase.MouseLeaveUnsharesRow(rowIndex)
   End Function

   Private Sub DrawArrow(ByVal g As Graphics)
      ' A down-pointing triangle 7 pixels wide and 4 high, starting 15 pixels left of the right
      ' edge.
      Dim left As Integer = meLeft + meWidth - 15
      Dim top As Integer
      Dim arrow() As Point = New Point(2) {}

      ' Read-only cells keep the arrow but lose the button background.
      If Not [ReadOnly] Then
         DrawArrowBackGround(g)
      End If

      If OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter Or OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft Then
         top = meTop + 10
      ElseIf OwningColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter Then
         top = CType(meTop + ((meHeight / 2) - 2), Integer)
      Else
         top = CType(meTop + ((meHeight / 2) - 2), Integer)
      End If

      arrow(0) = New Point(left, top)
      arrow(1) = New Point(left + 7, top)
      arrow(2) = New Point(left + 3, top + 4)

      g.FillPolygon(Brushes.Black, arrow)
   End Sub

   Private mHover As Boolean
   Private WriteOnly Property MouseOver() As Boolean
      Set(ByVal value As Boolean)
         ' Invalidates only on a change, so repeated mouse moves do not force repaints.
         If value <> mHover Then
            DataGridView.InvalidateRow(Me.RowIndex)
            DataGridView.InvalidateCell(Me)
         End If

         mHover = value
      End Set
   End Property
   Protected Overrides Sub OnMouseLeave(ByVal rowIndex As Integer)
      MyBase.OnMouseLeave(rowIndex)
      ' Clearing hover shrinks the button background back to the right-hand strip on the next
      ' paint.
      MouseOver = False
   End Sub

   Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
      MyBase.OnMouseMove(e)
      ' Any move over the cell marks it hovered, and the first move triggers a repaint with the
      ' wide background.
      MouseOver = True
   End Sub
End Class
End Namespace
