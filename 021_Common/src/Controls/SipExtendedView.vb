' Extends a base grid view with a keyed row collection, sub-text panels laid over each row, custom
' row background painting and routing of clicks on cell content. Adds, inserts, removals and
' clears go through the SipRowCollection; its events are handled here to apply the same change to
' the underlying DataGridView rows and to attach or detach handlers on each row's sub-text panel
' controls. When sub-text is shown, each row's post-paint adds that row's panel to Controls,
' colours it like the row, sizes it from the column layout and places it at the sub-text offset,
' while rows that are no longer displayed have their sub-text hidden. Mouse input on sub-text
' controls is translated into grid coordinates and passed to the base mouse handling, so a click
' on a panel acts like a click on its row. InitRowTemplate, reached through Init or SetRowType,
' rebuilds the row template from the chosen row type.
Namespace Controls

  Public Class SipExtendedView
    Inherits SipSimpleView

    Public Event SubTextDoubleClick(row As SipViewRow, e As System.Windows.Forms.MouseEventArgs)
    Public Event SubTextClick(row As SipViewRow, e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Handlers set handled to True to stop the base mouse-down processing for that click.
    ''' </summary>
    Public Event ContentClick(cell As DataGridViewCell, row As SipViewRow, e As System.Windows.Forms.MouseEventArgs, ByRef handled As Boolean)

    ''' <summary>
    ''' Fills selected rows when gradient selection is off, and is the background of sub-text panels
    ''' on selected rows.
    ''' </summary>
    Public selectionColor As Color = Color.FromArgb(255, 252, 254, 186)
    ''' <summary>
    ''' When True, selected rows are painted by the base class; when False, they get a flat
    ''' selectionColor fill.
    ''' </summary>
    Public meColorGradientSelection As Boolean = True

    ''' <summary>
    ''' Declared WithEvents so that Rows_Add, Rows_Insert, Rows_Remove and meRows_RowsClear mirror
    ''' its changes into the base grid rows.
    ''' </summary>
    Private WithEvents meRows As SipRowCollection = New SipRowCollection(Me)
    Private meRowTemplate As SipViewRow = New SipViewRow
    ''' <summary>
    ''' Column indexes whose content clicks raise ContentClick and suppress the base double-click.
    ''' </summary>
    Private meContentClickIndexList As New List(Of Integer)

    Private meRowType As Type = GetType(SipViewRow)
    Private meRowHeight As Integer = 20

    ''' <summary>
    ''' Sub-text geometry: height, vertical offset inside the row, and the first column the panel
    ''' starts at.
    ''' </summary>
    Private meSubTextHeight As Integer = 0
    Private meSubTextPositionY As Integer = 0
    Private meSubTextStartColumn As Integer = 0
    Private meSubTextEndColumn As Integer = 0
    Private meShowSubText As Boolean = False
    ''' <summary>
    ''' When True, rows without their own back colour get alternating grey shades.
    ''' </summary>
    Private meVariantRowMarking As Boolean = False

    Private meAllowUserToDeleteRows As Boolean = False

    ''' <summary>
    ''' The base initialisation runs first, then the template is rebuilt from the current row type
    ''' and height.
    ''' </summary>
    Public Overrides Sub Init()
      MyBase.Init()

      InitRowTemplate()
    End Sub

    ''' <summary>
    ''' setzt die Klasse, die für die Rows verwendet werden soll
    ''' </summary>
    ''' <param name="inType">Muss eine Ableitung von SipViewRow sein</param>
    Public Sub SetRowType(inType As Type)
      ' The type is created with Activator.CreateInstance, so it needs a public parameterless
      ' constructor and must cast to SipViewRow.
      meRowType = inType
      InitRowTemplate()
    End Sub

    Private Sub InitRowTemplate()
      meRowTemplate = CType(Activator.CreateInstance(meRowType), SipViewRow)
      ' RowTemplate here is this class's own property, which hides the base grid's template, so
      ' the height is set on meRowTemplate.
      RowTemplate.Height = meRowHeight
    End Sub

    ''' <summary>
    ''' Sorts ascending through SipViewNumberComaprer on the given column.
    ''' </summary>
    Public Sub SortNumber(inCol As Windows.Forms.DataGridViewColumn)
      SortNumber(inCol, Windows.Forms.SortOrder.Ascending)
    End Sub

    Public Sub SortNumber(inCol As Windows.Forms.DataGridViewColumn, sortDirection As SortOrder)
      Me.Sort(New SipViewNumberComaprer(inCol, sortDirection))
    End Sub

    ReadOnly Property ContentClickIndexList As Generic.List(Of Integer)
      Get
        Return meContentClickIndexList
      End Get
    End Property

    Public Property ColorGradientSelection As Boolean
      Get
        Return meColorGradientSelection
      End Get
      Set(value As Boolean)
        meColorGradientSelection = value
      End Set
    End Property

    Public Property RowHeight As Integer
      Get
        Return meRowHeight
      End Get
      Set(value As Integer)
        meRowHeight = value
        ' The new height is applied to the template right away.
        RowTemplate.Height = meRowHeight
      End Set
    End Property

    Public Property SubTextHeight As Integer
      Get
        Return meSubTextHeight
      End Get
      Set(value As Integer)
        meSubTextHeight = value
      End Set
    End Property

    Public Property SubTextPositionY As Integer
      Get
        Return meSubTextPositionY
      End Get
      Set(value As Integer)
        meSubTextPositionY = value
      End Set
    End Property

    ''' <summary>
    ''' Only ever moves the sub-text down and gives it the rest of the row as height. Example:
    ''' RowHeight 40, position 10, requiredHeight 18 gives position 18 and height 22; requiredHeight
    ''' 8 changes nothing. A requiredHeight above RowHeight yields a negative height.
    ''' </summary>
    Public Sub AdaptSubTextostionAndHeight(requiredHeight As Integer)
      If SubTextPositionY < requiredHeight Then
        SubTextPositionY = requiredHeight
        SubTextHeight = RowHeight - SubTextPositionY
      End If
    End Sub

    Public Property SubTextStartColumn As Integer
      Get
        Return meSubTextStartColumn
      End Get
      Set(value As Integer)
        meSubTextStartColumn = value
      End Set
    End Property

    Public Property SubTextEndColumn As Integer
      Get
        Return meSubTextEndColumn
      End Get
      Set(value As Integer)
        meSubTextEndColumn = value
      End Set
    End Property

    Public Property ShowSubText As Boolean
      Get
        Return meShowSubText
      End Get
      Set(value As Boolean)
        meShowSubText = value
      End Set
    End Property

    Public Property SubTextMultiline As Boolean
      Get
        ' Stored on the row collection, not in a field of the view.
        Return meRows.SubTextMultiline
      End Get
      Set(value As Boolean)
        meRows.SubTextMultiline = value
      End Set
    End Property

    Public Property VariantRowMarking As Boolean
      Get
        Return meVariantRowMarking
      End Get
      Set(value As Boolean)
        meVariantRowMarking = value
      End Set
    End Property

    ' Achtung: Achtung verwenden Sie besser die Rows, wenn möglich
    Public Shadows ReadOnly Property RowsOrg As Windows.Forms.DataGridViewRowCollection
      Get
        Return MyBase.Rows
      End Get
    End Property

    ''' <summary>
    ''' Declared without Shadows, it still hides the base Rows, so inside this class Rows means the
    ''' keyed SipRowCollection.
    ''' </summary>
    Public ReadOnly Property Rows As SipRowCollection
      Get
        Return meRows
      End Get
    End Property

    Public ReadOnly Property RowTemplate As SipViewRow
      Get
        Return meRowTemplate
      End Get
    End Property

    ''' <summary>
    ''' The getter returns the Key of each selected row; the setter clears the selection, selects
    ''' the rows whose Long keys exist, and with Nothing only clears.
    ''' </summary>
    Public Property SelectedKeys As ArrayList
      Get
        Dim outList As New ArrayList

        If SelectedRows.Count > 0 Then
          For Each row As SipViewRow In SelectedRows
            outList.Add(row.Key)
          Next
        End If

        Return outList
      End Get
      Set(inList As ArrayList)
        ClearSelection()

        If inList IsNot Nothing Then
          For Each key As Long In inList
            If Rows.ContainsKey(key) Then
              Rows.Item(key).Selected = True
            End If
          Next
        End If
      End Set
    End Property

    ''' <summary>
    ''' Returns the rows whose cell in the column converts to True, but only for a checkbox column;
    ''' any other column or design mode gives an empty list. The setter only checks rows and never
    ''' unchecks others, so call ClearCheck first to replace a set.
    ''' </summary>
    Default Public Property CheckedRows(column As Integer) As ArrayList
      Get
        Dim outList As New ArrayList
        Dim foundRow As SipViewRow
        If DesignMode Then Return outList

        If TypeOf Columns.Item(column) Is Windows.Forms.DataGridViewCheckBoxColumn Then
          For Each foundRow In Rows
            If Convert.ToBoolean(foundRow.Cells(column).Value) Then
              outList.Add(foundRow)
            End If
          Next
        End If

        Return outList
      End Get
      Set(value As ArrayList)
        If DesignMode Then Return

        For Each row As SipViewRow In value
          Dim foundRow As SipViewRow = Rows.Item(row.Key)
          If foundRow IsNot Nothing Then foundRow.Cells(column).Value = True
        Next
      End Set
    End Property

    Public Property CheckedKeys(column As Integer) As Generic.List(Of Long)
      Get
        Dim outList As New Generic.List(Of Long)
        ' Built on CheckedRows, so the same checkbox-column and design-mode rules apply.
        Dim checkedRowList As ArrayList = Me.CheckedRows(column)

        For Each row As SipViewRow In checkedRowList
          outList.Add(row.Key)
        Next

        Return outList
      End Get
      Set(value As Generic.List(Of Long))
        If DesignMode Then Return

        For Each key As Long In value
          Dim foundRow As SipViewRow = Me.Rows.Item(key)
          If foundRow IsNot Nothing Then foundRow.Cells(column).Value = True
        Next
      End Set
    End Property

    ''' <summary>
    ''' Writes False into the column of every row, whatever the column type.
    ''' </summary>
    Public Sub ClearCheck(column As Integer)
      For Each row As SipViewRow In Rows
        row.Cells(column).Value = False
      Next
    End Sub

    ''' <summary>
    ''' Hooks only the direct child controls of a created panel, so their mouse and drag input
    ''' reaches the grid instead of stopping at the panel.
    ''' </summary>
    Private Sub AddSubTextControlHandlers(r As SipViewRow)
      If r.SubTextPanelCreated Then
        For Each ctrl As Windows.Forms.Control In r.SubTextPanel.Controls
          AddHandler ctrl.MouseDoubleClick, New MouseEventHandler(AddressOf SubTextControl_MouseDoubleClick)
          AddHandler ctrl.MouseWheel, New MouseEventHandler(AddressOf SubTextControl_MouseWheel)
          AddHandler ctrl.MouseDown, New MouseEventHandler(AddressOf SubTextControl_MouseDown)
          AddHandler ctrl.MouseUp, New MouseEventHandler(AddressOf SubTextControl_MouseUp)
          AddHandler ctrl.DragEnter, AddressOf SubTextControl_DragEnter
          AddHandler ctrl.DragOver, AddressOf SubTextControl_DragOver
          AddHandler ctrl.DragLeave, AddressOf SubTextControl_DragLeave
          AddHandler ctrl.DragDrop, AddressOf SubTextControl_DragDrop
        Next
      End If
    End Sub

    ''' <summary>
    ''' RemoveHandler with a new delegate for the same method and instance removes the earlier one;
    ''' this list must stay the same as the one in AddSubTextControlHandlers.
    ''' </summary>
    Private Sub RemoveSubTextControlHandlers(r As SipViewRow)
      If r.SubTextPanelCreated Then
        For Each ctrl As Windows.Forms.Control In r.SubTextPanel.Controls
          RemoveHandler ctrl.MouseDoubleClick, New MouseEventHandler(AddressOf SubTextControl_MouseDoubleClick)
          RemoveHandler ctrl.MouseWheel, New MouseEventHandler(AddressOf SubTextControl_MouseWheel)
          RemoveHandler ctrl.MouseDown, New MouseEventHandler(AddressOf SubTextControl_MouseDown)
          RemoveHandler ctrl.MouseUp, New MouseEventHandler(AddressOf SubTextControl_MouseUp)
          RemoveHandler ctrl.DragEnter, AddressOf SubTextControl_DragEnter
          RemoveHandler ctrl.DragOver, AddressOf SubTextControl_DragOver
          RemoveHandler ctrl.DragLeave, AddressOf SubTextControl_DragLeave
          RemoveHandler ctrl.DragDrop, AddressOf SubTextControl_DragDrop
        Next
      End If
    End Sub

    ''' <summary>
    ''' The drag handlers raise the grid's own drag events, so drag and drop also works over
    ''' sub-text panels.
    ''' </summary>
    Private Sub SubTextControl_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
      MyBase.OnDragDrop(e)
    End Sub

    Private Sub SubTextControl_DragLeave(sender As Object, e As System.EventArgs)
      MyBase.OnDragLeave(e)
    End Sub

    Private Sub SubTextControl_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs)
      MyBase.OnDragOver(e)
    End Sub

    Private Sub SubTextControl_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)
      MyBase.OnDragEnter(e)
    End Sub

    Private Sub SubTextControl_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      ' The owning row is found from the control that raised the event; controls not matched to a
      ' row are ignored.
      Dim foundRow As SipViewRow = CType(Rows.GetParentRow(CType(sender, Windows.Forms.Control)), SipViewRow)

      If foundRow IsNot Nothing Then
        RaiseEvent SubTextDoubleClick(foundRow, e)
      End If
    End Sub

    Private Sub SubTextControl_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      Dim foundRow As SipViewRow = CType(Rows.GetParentRow(CType(sender, Windows.Forms.Control)), SipViewRow)

      If foundRow IsNot Nothing Then
        ' Calls the base OnMouseDown directly, which skips this class's override and its
        ' content-click check, with coordinates translated to the grid.
        MyBase.OnMouseDown(GetMouseEvents(foundRow, e, CType(sender, Control)))

        If foundRow IsNot Nothing Then
          RaiseEvent SubTextClick(foundRow, e)
        End If
      End If
    End Sub

    Private Sub SubTextControl_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      Dim foundRow As SipViewRow = CType(Rows.GetParentRow(CType(sender, Windows.Forms.Control)), SipViewRow)

      If foundRow IsNot Nothing Then
        MyBase.OnMouseUp(GetMouseEvents(foundRow, e, CType(sender, Control)))
      End If
    End Sub

    ''' <summary>
    ''' Gives the grid focus so the wheel scrolls the grid rather than the sub-text control.
    ''' </summary>
    Private Sub SubTextControl_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)
      Focus()
    End Sub

    ''' <summary>
    ''' Adds Left and Top of the row's SubTextControl and each parent up to and including the
    ''' SipRowSubTextPanel, which sits in grid client coordinates, then adds the event point.
    ''' Example: panel at (103, 62), control at (4, 5) inside it, click at (10, 3) gives (117, 70).
    ''' Without a panel in the chain it sums up to the top parent.
    ''' </summary>
    Private Function GetMouseEvents(r As SipViewRow, e As System.Windows.Forms.MouseEventArgs, inSenderControl As Control) As System.Windows.Forms.MouseEventArgs
      Dim x As Integer = 0
      Dim y As Integer = 0
      Dim tmpCtrl As Control = r.SubTextControl
      Do
        x += tmpCtrl.Left
        y += tmpCtrl.Top

        If TypeOf (tmpCtrl) Is SipRowSubTextPanel Then
          Exit Do
        Else
          tmpCtrl = tmpCtrl.Parent
        End If
      Loop While tmpCtrl IsNot Nothing

      x += e.X
      y += e.Y

      ' The sender control is carried along in the returned arguments.
      Return New SipExtViewMouseEventArgs(e.Button, e.Clicks, x, y, e.Delta, inSenderControl)
    End Function

    Private Sub Rows_Add(row As SipViewRow) Handles meRows.RowAdd
      MyBase.Rows.Add(row)
    End Sub

    Private Sub Rows_Insert(pos As Long, row As SipViewRow) Handles meRows.RowInsert
      ' Convert.ToInt32 throws OverflowException for positions outside the Int32 range.
      MyBase.Rows.Insert(Convert.ToInt32(pos), row)
    End Sub

    ''' <summary>
    ''' A Nothing row is ignored. Handlers are detached and the panel taken out of Controls before
    ''' the row leaves the grid and its sub-text is disposed of.
    ''' </summary>
    Private Sub Rows_Remove(row As SipViewRow) Handles meRows.RowRemove
      If row IsNot Nothing Then
        If row.SubTextControl IsNot Nothing Then
          RemoveSubTextControlHandlers(row)
        End If

        Controls.Remove(row.SubTextPanel)
        MyBase.Rows.Remove(row)
        row.KillSubText()
      End If
    End Sub

    Private Sub meRows_RowsClear() Handles meRows.RowsClear
      ' Goes through the base rows so every grid row has its handlers removed and its sub-text
      ' killed before the clear.
      For Each r As SipViewRow In MyBase.Rows
        RemoveSubTextControlHandlers(r)
        r.KillSubText()
      Next

      ' Runs backwards because RemoveAt shifts the indexes of later controls; every sub-text panel
      ' is removed, whichever row it belonged to.
      For i As Integer = Controls.Count - 1 To 0 Step -1
        If TypeOf (Controls.Item(i)) Is SipRowSubTextPanel Then
          Controls.RemoveAt(i)
        End If
      Next

      MyBase.Rows.Clear()
    End Sub

#Region "Handle subcomponent Callbacks"

#End Region

    ''' <summary>
    ''' Selected rows get the base gradient or a flat selectionColor fill. Other rows use their own
    ''' BackColor when its alpha is not zero, otherwise the alternating shade if VariantRowMarking
    ''' is on, and otherwise nothing is painted here.
    ''' </summary>
    Protected Overrides Sub DrawRowBackGround(g As System.Drawing.Graphics, rowBounds As System.Drawing.Rectangle, rowIndex As Integer, isSel As Boolean)
      If isSel Then
        If meColorGradientSelection Then
          MyBase.DrawRowBackGround(g, rowBounds, rowIndex, isSel)
        Else
          Using selBrush As New SolidBrush(selectionColor)
            g.FillRectangle(selBrush, rowBounds)
          End Using
        End If
      Else
        Dim tmpRow As SipViewRow = Rows.ItemByIndex(rowIndex)

        If tmpRow.BackColor.A = 0 Then
          If meVariantRowMarking Then
            Using shadeBrush As New SolidBrush(RowBackColor(rowIndex))
              g.FillRectangle(shadeBrush, rowBounds)
            End Using
          End If
        Else
          Using rowBrush As New SolidBrush(tmpRow.BackColor)
            g.FillRectangle(rowBrush, rowBounds)
          End Using
        End If
      End If

      ' Stores the painted bounds on the row, whatever branch ran.
      Rows.ItemByIndex(rowIndex).Bounds = rowBounds
    End Sub

    ''' <summary>
    ''' Uses the same order as the painting: the row's own colour, then alternating shades, then the
    ''' grid BackgroundColor. Example: with marking on, index 0 gives 248 grey and index 1 gives 240
    ''' grey.
    ''' </summary>
    Public ReadOnly Property RowBackColor(rowIndex As Integer) As Color
      Get
        Dim outColor As Color
        Dim tmpViewRow As SipViewRow = CType(RowsOrg.Item(rowIndex), SipViewRow)

        If tmpViewRow.BackColor.A <> 0 Then
          outColor = tmpViewRow.BackColor
        ElseIf meVariantRowMarking Then
          If rowIndex Mod 2 = 0 Then
            outColor = Color.FromArgb(255, 248, 248, 248)
          Else
            outColor = Color.FromArgb(255, 240, 240, 240)
          End If
        Else
          outColor = BackgroundColor
        End If

        ' Assigning to the property name sets the value the getter returns.
        RowBackColor = outColor
      End Get
    End Property

    Protected Overrides Sub OnRowPostPaint(e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
      MyBase.OnRowPostPaint(e)

      If meShowSubText Then
        ' Sub-text layout runs for each painted row, so panels follow scrolling and column
        ' changes.
        ShowSubTextControls(e)
      End If
    End Sub

    ''' <summary>
    ''' 'Zeigt die SubText-Controls von angezeigten Rows entsprechend an
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub ShowSubTextControls(e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
      ' Each call first hides the sub-text of every row not displayed. A panel is added to
      ' Controls, with its handlers, only the first time; rows whose SubText is blank after
      ' trimming are not laid out.
      Dim tmpViewRow As SipViewRow = CType(MyBase.Rows.Item(e.RowIndex), SipViewRow)

      HideNotDisplayedSubTextControls()

      If Not String.IsNullOrEmpty(tmpViewRow.SubText.Trim) Then
        ' Fügt das SubTextPanel der Controls-Liste hinzu
        If Not Me.Controls.Contains(tmpViewRow.SubTextPanel) Then
          Me.Controls.Add(tmpViewRow.SubTextPanel)
          AddSubTextControlHandlers(tmpViewRow)
        End If

        ' Panel and control are coloured like the row so the sub-text blends with the painted
        ' background.
        If (e.State And System.Windows.Forms.DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
          tmpViewRow.SubTextPanel.BackColor = selectionColor
          tmpViewRow.SubTextControl.BackColor = selectionColor
        Else
          tmpViewRow.SubTextPanel.BackColor = RowBackColor(e.RowIndex)
          tmpViewRow.SubTextControl.BackColor = RowBackColor(e.RowIndex)
        End If

        ' Size and location are worked out again on every paint from the current column widths and
        ' the row's top.
        tmpViewRow.SubTextPanel.Size = GetSubTextSize()
        tmpViewRow.SubTextPanel.Location = GetSubTextLocation(e.RowBounds.Y)
        tmpViewRow.SubTextPanel.Visible = True
        tmpViewRow.SubTextPanel.Refresh()

        tmpViewRow.EnableSubText()
      End If
    End Sub

    ''' <summary>
    ''' Showing affects only displayed rows, hiding affects all rows; with False every panel is
    ''' hidden.
    ''' </summary>
    Private Sub SetSubTextControlsVisible(inVisible As Boolean)
      For Each r As SipViewRow In Rows
        If r.Displayed Or Not inVisible Then
          r.SubTextPanel.Visible = inVisible
        End If
      Next
    End Sub

    Private Sub HideNotDisplayedSubTextControls()
      ' Off the UI thread the work is queued with BeginInvoke and runs later, after this method
      ' returns.
      If InvokeRequired Then
        BeginInvoke(New MethodInvoker(AddressOf INVOKE_HideNotDisplayedSubTextControls))
      Else
        INVOKE_HideNotDisplayedSubTextControls()
      End If
    End Sub

    Private Sub INVOKE_HideNotDisplayedSubTextControls()
      For i As Integer = 0 To RowsOrg.Count - 1
        If Not RowsOrg.Item(i).Displayed Then
          CType(RowsOrg.Item(i), SipViewRow).HideSubText()
        End If
      Next
    End Sub

    Private Function GetSubTextLocation(rowTop As Integer) As Drawing.Point
      ' Left is the width of visible columns before the start column plus 3 pixels; top is the row
      ' top plus the sub-text offset plus 2.
      Return New Drawing.Point(GetSubTextLeft() + 3, rowTop + meSubTextPositionY + 2)
    End Function

    ''' <summary>
    ''' Width works out to right minus left minus 6, less the vertical scrollbar. Example: visible
    ''' columns 50, 100 and 200, start column 1, grid width 400 give left 50, right 350, width 400 -
    ''' 50 - 50 - 6 = 294, or 277 with a 17-pixel scrollbar. Height is SubTextHeight minus 3.
    ''' </summary>
    Private Function GetSubTextSize() As Size
      Dim outSize As Size
      Dim boxWidth As Integer = 0
      Dim firstWidth As Integer = Width - GetSubTextRight()
      Dim restWidth As Integer = GetSubTextLeft()

      boxWidth = Width - restWidth - firstWidth - 6

      ' Wenn die Scrollbar angezeigt wird die Breite anpassen
      If VScrollBarVisible Then
        boxWidth -= GetVScrollBar().Width
      End If

      outSize = New Size(boxWidth, meSubTextHeight - 3)

      Return outSize
    End Function

    Private Function GetSubTextLeft() As Integer
      Dim leftWidth As Integer = 0

      ' Hidden columns before the start column are skipped.
      For i As Integer = 0 To meSubTextStartColumn - 1
        If Columns.Item(i).Visible Then leftWidth += Columns.Item(i).Width
      Next

      Return leftWidth
    End Function

    Private Function GetSubTextRight() As Integer
      Dim rightWidth As Integer = 0

      ' Adds up every column, hidden ones too; Width is read late-bound because the loop variable
      ' is Object.
      For Each disCol As Object In Columns
        rightWidth += disCol.Width
      Next

      If rightWidth > Me.Width Then rightWidth = Me.Width  'falls die subltext Col > Grid dann nur Grid nehmen

      Return rightWidth
    End Function

    ''' <summary>
    ''' Hides the base property of the same name; Delete-key removal below depends on this value,
    ''' which starts False.
    ''' </summary>
    Public Property AllowUserToDeleteRows As Boolean
      Get
        Return meAllowUserToDeleteRows
      End Get
      Set(value As Boolean)
        meAllowUserToDeleteRows = value
      End Set
    End Property

    Private Sub SipExtendedView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      If AllowUserToDeleteRows Then
        If e.KeyCode = Keys.Delete Then
          ' Keys are gathered first so that removing rows does not change SelectedRows while it is
          ' being enumerated.
          Dim selectedKeyList As New Generic.List(Of Long)

          For Each selRow As SipViewRow In SelectedRows
            selectedKeyList.Add(selRow.Key)
          Next

          For Each key As Long In selectedKeyList
            Rows.Remove(key)
          Next
        End If
      End If
    End Sub

    Protected Overrides Sub OnDoubleClick(e As System.EventArgs)
      ' The cursor position is turned into client coordinates because EventArgs has no location.
      Dim p As Point = PointToClient(Cursor.Position)
      Dim outCell As DataGridViewCell = Nothing
      Dim outRow As SipViewRow = Nothing
      ' True here means the base double-click runs; it turns False only for content clicks on
      ' listed columns.
      Dim handled As Boolean = True

      If IsContentClick(p.X, p.Y, outCell, outRow) Then
        If meContentClickIndexList.Contains(outCell.ColumnIndex) Then
          handled = False
        End If
      End If

      If handled Then
        MyBase.OnDoubleClick(e)
      End If
    End Sub

    Protected Overloads Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
      Dim handled As Boolean = False
      Dim outCell As DataGridViewCell = Nothing
      Dim outRow As SipViewRow = Nothing
      ' ContentClick is raised only for columns in ContentClickIndexList; base processing is
      ' skipped only when a handler sets handled.
      Dim contentClicked As Boolean = IsContentClick(e.X, e.Y, outCell, outRow)

      If contentClicked Then
        If meContentClickIndexList.Contains(outCell.ColumnIndex) Then
          RaiseEvent ContentClick(outCell, outRow, e, handled)
        End If
      End If

      If Not handled Then
        MyBase.OnMouseDown(e)
      End If
    End Sub

    ''' <summary>
    ''' Gibt zurück, ob irgendein Content angeklickt wurde
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsContentClick(x As Integer, y As Integer) As Boolean
      ' Passes Nothing for the out arguments, so only the result is kept.
      Return IsContentClick(x, y, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' On a SipImageCell the point must fall inside ImageBounds, edges included; in any other cell
    ''' anywhere in the cell counts. Without a row under the point it returns False and leaves the
    ''' out arguments as they were.
    ''' </summary>
    Private Function IsContentClick(x As Integer, y As Integer, ByRef outCell As DataGridViewCell, ByRef outRow As SipViewRow) As Boolean
      Dim outColumnIndex As Integer = 0
      Dim row As SipViewRow = GetRowUnder(x, y, outColumnIndex)
      Dim outVal As Boolean = False

      If row IsNot Nothing Then
        If TypeOf row.Cells(outColumnIndex) Is SipImageCell Then
          Dim r As Rectangle = CType(row.Cells(outColumnIndex), SipImageCell).ImageBounds

          If x >= r.X And x <= r.X + r.Width And y >= r.Y And y <= r.Y + r.Height Then
            outCell = row.Cells(outColumnIndex)
            outRow = row
            outVal = True
          End If
        Else
          outCell = row.Cells(outColumnIndex)
          outRow = row
          outVal = True
        End If
      End If

      Return outVal
    End Function

    ''' <summary>
    ''' Checks the displayed rows in order and returns the first one that contains the point, with
    ''' its column index written to outCell; Nothing when none matches.
    ''' </summary>
    Public Function GetRowUnder(x As Integer, y As Integer, ByRef outCell As Integer) As SipViewRow
      For Each row As SipViewRow In Rows
        If row.Displayed Then
          If row.ContainsPoint(x, y, outCell) Then
            Return row
          End If
        End If
      Next

      Return Nothing
    End Function

    Private Sub SipExtendedView_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
      ResizeSubText()
    End Sub

    ''' <summary>
    ''' Only displayed, visible rows that have a panel are resized, each to the same size from
    ''' GetSubTextSize.
    ''' </summary>
    Private Sub ResizeSubText()
      For i As Integer = 0 To Rows.Count - 1
        Dim r As SipViewRow = CType(RowsOrg.Item(i), SipViewRow)
        If r.Displayed And r.Visible Then
          If Not r.SubTextPanel Is Nothing Then
            r.SubTextPanel.Size = GetSubTextSize()
          End If
        End If
      Next
    End Sub

  End Class

End Namespace
