' A tree-list control on top of ColumnControl that shows the nodes of a NodeTreeView through a
' NodeSkipList. The skip list maps row indexes to nodes and holds expansion, selection and enabled
' state, and it applies filters and sorters. The base class draws the cells, while
' DoAdditionalPainting adds connector lines, plus/minus boxes and icons in the tree column through
' a NodePainter, and GetCellRect indents registered columns by node level. The skip list is first
' built in CalculateVisible once a view is set, and most members dereference it directly, so they
' need that to have happened. Drag and drop passes the dragged nodes and their source control
' through shared fields.
Imports ModelInterfaces

Public Class HTableNode
    Inherits ColumnControl


#Region "Fields"
    ''' <summary>
    ''' Column index to indent options; only columns with an entry are indented by node level in
    ''' GetCellRect.
    ''' </summary>
    Protected m_identColumns As New Dictionary(Of Integer, CellIdentOptions)
    Protected WithEvents m_view As NodeTreeView
    ''' <summary>
    ''' Column that gets the connector lines, boxes and icons and in which clicks on the box toggle
    ''' expansion; SetColH changes it, default is the first column.
    ''' </summary>
    Protected m_treeColumnIndex As Integer = 0
    Protected m_nodeDrawer As NodePainter
    Protected m_sorter As NodeSorter
    Protected m_filter As NodeFilter
    ''' <summary>
    ''' Nothing until the first CalculateVisible with a view set; RowCount treats Nothing as zero
    ''' rows, but the other members use it without a check.
    ''' </summary>
    Protected m_currentSkipList As NodeSkipList
    ''' <summary>
    ''' Shared by all instances so a drop target can read the nodes and source control that
    ''' DragSelected stored in another control; the DataObject itself carries only a "nodes" flag.
    ''' </summary>
    Protected Shared g_dragNodes As Node()
    Protected Shared g_dragSource As HTableNode
#End Region


    Public Sub New()
        MyBase.New()
        m_rowHeight = 20
        m_rowSpace = 4
        ' Painter created without icons, so IsInIcon returns False and the indent is 10 pixels per
        ' level unless IdentPixelPerLevel is changed.
        m_nodeDrawer = New NodePainterElegant(False)
        Me.BackColor = Color.White
        m_identColumns = New Dictionary(Of Integer, CellIdentOptions)()
    End Sub

    Protected Overrides Function CreateRowDesign() As RowDesign
        Return New TreeListRowDesign
    End Function

    Public Property View() As NodeTreeView
        Get
            Return m_view
        End Get
        Set(ByVal value As NodeTreeView)
            ' The skip list is constructed from m_view only while it is still Nothing; later calls
            ' of RebuildSkipList rebuild the existing list.
            m_view = value
            ReloadRows()
        End Set
    End Property

    Protected Overrides Sub CalculateVisible()
        MyBase.CalculateVisible()
        If m_view Is Nothing Then
            Return
        End If

        ' Remembers whether the list is created in this call; only a list that already existed
        ' gets FillHoles for the visible range.
        Dim justBuilt As Boolean = m_currentSkipList Is Nothing
        If justBuilt Then
            RebuildSkipList()
        End If
        ' Clamps the last visible index to the row count so the painting loops never ask for a row
        ' past the end; with zero rows it becomes -1 and those loops run zero times.
        m_lastVisibleRowIdx = Math.Min(RowCount() - 1, m_lastVisibleRowIdx)
        If Not justBuilt AndAlso RowCount() > 0 Then
            m_currentSkipList.FillHoles(m_firstVisibleRowIdx, m_lastVisibleRowIdx)
        End If
    End Sub

    ''' <summary>
    ''' Empty or Nothing text clears the filter; any other text becomes a StringNodeFilter on that
    ''' column, limited by maxlevel.
    ''' </summary>
    Public Overrides Sub Filter(ByVal colIdx As Integer, ByVal fText As String, ByVal maxlevel As Integer)
        If Not String.IsNullOrEmpty(fText) Then
            Filter(New StringNodeFilter(colIdx, fText, maxlevel))
        Else
            Filter(Nothing)
        End If

    End Sub

    Public Overloads Sub Filter(ByVal filter As NodeFilter)
        m_filter = filter
        ' After the filter is applied, the view scrolls to the first selected row that is still
        ' shown; if none is left (index below 0), it only recomputes the visible range and
        ' redraws.
        m_currentSkipList.ApplyFilter(filter)
        Dim firstSelectedRow As Integer = m_currentSkipList.GetFirstSelectedRowIdx
        If firstSelectedRow >= 0 Then
            ScrollToRow(firstSelectedRow)
        Else
            CalculateVisible()
            Redraw()
        End If

    End Sub

    Public Sub FilterEnabled(ByVal filter As NodeFilter)
        ' Unlike Filter, this neither scrolls nor recomputes the visible range; it only redraws
        ' with the new enabled flags.
        m_currentSkipList.ApplyFilterEnabled(filter)
        Redraw()
    End Sub

    Public Overrides Sub SortColumn(ByVal col As Column, ByVal sorting As SByte)

        ' A Nothing column leaves the order unchanged; otherwise the column supplies a sorter for
        ' its value index and direction, followed by the same scroll-or-redraw step as Filter.
        If Not col Is Nothing Then
            m_sorter = col.GetSorter(col.ValueIndex, sorting)
            m_currentSkipList.Sort(m_sorter)
            Dim firstSelectedRow As Integer = m_currentSkipList.GetFirstSelectedRowIdx
            If firstSelectedRow >= 0 Then
                ScrollToRow(firstSelectedRow)
            Else
                CalculateVisible()
                Redraw()
            End If

        End If

    End Sub

    Protected Sub RebuildSkipList()
        ' Running animations are cancelled before the rows change; the first call creates and
        ' loads a new list, and later calls rebuild the existing one in place.
        CancelAllAnimations()
        If m_currentSkipList Is Nothing Then
            m_currentSkipList = New NodeSkipList(m_view)
            m_currentSkipList.LoadSkipList()
        Else
            m_currentSkipList.Rebuild()
        End If
    End Sub

    ''' <summary>
    ''' Adds node to tree and scrols to it
    ''' </summary>
    Public Sub AddAndScrollToNode(ByVal nde As Node, Optional ByVal isSelected As Boolean = False)
        Dim rowIdx As Integer = m_currentSkipList.InsertNode(nde, isSelected)
        If rowIdx > -1 Then
            ReloadRows()
            ScrollToRow(rowIdx)
        End If

    End Sub


    Private Function GetNode(ByVal clickedRowIdx As Integer) As Node
        ' If the lookup throws, the error is reported, the list is rebuilt, the visible range is
        ' refilled and the lookup is tried once more; a second failure goes to the caller.
        Try
            Return m_currentSkipList.GetNode(clickedRowIdx)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            RebuildSkipList()
            PreloadValues()
            Return m_currentSkipList.GetNode(clickedRowIdx)
        End Try

    End Function


    Protected Overrides Sub DoAdditionalPainting(ByVal g As Graphics)

        Dim previousLevel As Integer = -1
        Dim clientRectangle As Rectangle
        Dim nde As Node
        ' First pass draws only the connector lines, so that the boxes and icons from the second
        ' pass are painted over them.
        For rowIdx As Integer = m_firstVisibleRowIdx To m_lastVisibleRowIdx
            nde = m_currentSkipList.GetNode(rowIdx)
            ' draw lines between rows
            clientRectangle = GetCellRectFull(rowIdx, m_treeColumnIndex)
            ' Root nodes (level 0) have no parent line; a parent row index below 0 means the
            ' parent is not in the list.
            If nde.Level > 0 Then
                Dim parentRowIdx As Integer = m_currentSkipList.GetParentRowIdx(rowIdx)
                ' draw straight line to parent node
                If parentRowIdx >= 0 Then
                    m_nodeDrawer.DrawNodeLine(g, clientRectangle, nde.Level, GetCellRectFull(parentRowIdx, m_treeColumnIndex), nde.Level - 1)
                End If

                ' draw lines through other levels
                If nde.Level > previousLevel Then
                    ' Runs only when the level rises over the previous row, e.g. for the first
                    ' visible row (previousLevel -1) at level 2, it walks up through the ancestors
                    ' at levels 1 and 0 and draws a vertical line at each level from this row to
                    ' the row GetLastSiblingRowIdx gives for that ancestor, stopping at the first
                    ' missing parent.
                    For lvl As Integer = nde.Level - 1 To 0 Step -1
                        If parentRowIdx < 0 Then Exit For
                        ' search next sibling
                        Dim nextSiblingIdx As Integer = m_currentSkipList.GetLastSiblingRowIdx(parentRowIdx, rowIdx)
                        m_nodeDrawer.DrawNodeLine(g, GetCellRectFull(rowIdx, m_treeColumnIndex), GetCellRectFull(nextSiblingIdx, m_treeColumnIndex), lvl)
                        parentRowIdx = m_currentSkipList.GetParentRowIdx(parentRowIdx)

                    Next
                End If

            End If
            If nde.Level > previousLevel Then
                ' When the level rises, a vertical line at the node's own level runs from this row
                ' to the row GetLastSiblingRowIdx returns for it.
                Dim nextSibling As Integer = m_currentSkipList.GetLastSiblingRowIdx(rowIdx, rowIdx)
                m_nodeDrawer.DrawNodeLine(g, clientRectangle, GetCellRectFull(nextSibling, m_treeColumnIndex), nde.Level)
            End If
            previousLevel = nde.Level
        Next

        ' draw icon
        For rowIdx As Integer = m_firstVisibleRowIdx To m_lastVisibleRowIdx
            nde = m_currentSkipList.GetNode(rowIdx)
            clientRectangle = GetCellRectFull(rowIdx, m_treeColumnIndex)
            ' A node counts as expandable when ChildCount > 0; whether it is drawn as expanded
            ' comes from the skip list, not the node.
            m_nodeDrawer.DrawNode(g, nde.ChildCount > 0, m_currentSkipList.RowIsExpanded(rowIdx), clientRectangle, nde.Level)
            DrawNodeIcon(g, nde, m_nodeDrawer.GetIconRect(clientRectangle, nde.Level), rowIdx)
        Next


    End Sub

    ''' <summary>
    ''' Empty hook; subclasses can paint a node icon into the rectangle the painter computes after
    ''' the box.
    ''' </summary>
    Public Overridable Sub DrawNodeIcon(ByVal g As Graphics, ByVal nde As Node, ByVal r As Rectangle, ByVal rowIdx As Integer)

    End Sub


#Region "Selection"

    Public Sub SetColumnHIdent(ByVal col As Column, ByVal cutRightEdge As Boolean)
        ' Remove before Add replaces an existing entry; Dictionary.Remove on a missing key just
        ' returns False, so Add never meets a duplicate key.
        m_identColumns.Remove(col.Index)
        m_identColumns.Add(col.Index, New CellIdentOptions(cutRightEdge))
    End Sub

    Public Sub SetColH(ByVal col As Column, ByVal cutRightEdge As Boolean)
        ' Moves the tree column; a column used before keeps its indent entry until it is replaced.
        m_treeColumnIndex = col.Index
        SetColumnHIdent(col, cutRightEdge)

    End Sub

    Protected Overrides Sub ClearSelection()
        m_currentSkipList.ClearSelection()
    End Sub

    Public Function GetSelectedNodes() As Node()
        Return m_currentSkipList.GetSelectedNodes()
    End Function

    ''' <summary>
    ''' Returns the number of SELECTED Nodes in View
    ''' This may be lazy
    ''' </summary>
    Public Function GetSelectedCount() As Long
        Return m_currentSkipList.GetSelectedCount()
    End Function


    Public Sub SetSelectedNodes(ByVal selectedNodes As Node())
        ' Selection is applied in the skip list first, then the container is told and the control
        ' redraws.
        m_currentSkipList.SetSelectedNodes(selectedNodes)
        m_container.onSelectionChanged()
        Redraw()
    End Sub

    ''' <summary>
    ''' Public wrapper over the protected override; unlike SelectAll1 it does not redraw.
    ''' </summary>
    Public Sub ClearSelection1()
        ClearSelection()
    End Sub

    Public Sub SelectAll1()
        SelectAll()
        Redraw()
    End Sub

    Public Sub SearchAndSelectNodes(ByVal searchStr As String, ByVal colIdx As Integer)
        ' Matching and selecting are done inside the skip list; this method only notifies and
        ' redraws.
        m_currentSkipList.SearchAndSelectNodes(searchStr, colIdx)
        m_container.onSelectionChanged()
        Redraw()
    End Sub

    Protected Overrides Function GetRowIsSelected(ByVal rowIdx As Integer) As Boolean
        Return m_currentSkipList.RowIsSelected(rowIdx)
    End Function

    Protected Overrides Function GetRowIsEnabled(ByVal rowIdx As Integer) As Boolean
        Return m_currentSkipList.RowIsEnabled(rowIdx)
    End Function

    Protected Overrides Sub SetRowSelected(ByVal rowIdx As Integer, ByVal isSelected As Boolean)
        ' Each single row change notifies the container, so selecting many rows one by one raises
        ' many notifications.
        m_currentSkipList.RowIsSelected(rowIdx) = isSelected
        m_container.onSelectionChanged()
    End Sub

    Protected Overrides Function GetValueObj(ByVal rowIdx As Integer) As IGetValue
        Return GetNode(rowIdx)
    End Function

    Protected Overrides Function RowCount() As Integer
        ' Zero while no skip list exists, so the base class can ask before the list is built.
        If m_currentSkipList Is Nothing Then Return 0
        Return m_currentSkipList.RowCount
    End Function

#End Region


#Region "mouse access"
    Protected Overrides Function HandleCellClick(ByVal clickPos As Point, ByVal mouseButtons As System.Windows.Forms.MouseButtons, ByVal clickedRowIdx As Integer, ByVal clickedColIdx As Integer) As Boolean



        ' Clicks below the last visible row are not handled (False).
        If clickedRowIdx > m_lastVisibleRowIdx Then Return False

        ' In the tree column only the box and the icon are handled; any other click there returns
        ' False without going to the base class, while clicks in other columns go to the base
        ' class.
        If clickedColIdx = m_treeColumnIndex Then
            ' +-Box
            Dim nde As Node = GetNode(clickedRowIdx)
            If nde Is Nothing Then Return False
            Dim cellRect As Rectangle = GetCellRectFull(clickedRowIdx, clickedColIdx)
            If m_nodeDrawer.IsInPlusMinus(clickPos, nde.Level, cellRect) Then
                ExpandOrCollapseRow(clickedRowIdx)
                Return True
            End If

            If m_nodeDrawer.IsInIcon(clickPos, nde.Level, cellRect) Then
                ' The container is cast to Tree and decides whether the icon click is consumed; if
                ' not, the method falls through to False.
                If (CType(m_container, Tree).onNodeIconClick(nde)) Then
                    Return True
                End If
            End If

        Else
            Return MyBase.HandleCellClick(clickPos, mouseButtons, clickedRowIdx, clickedColIdx)

        End If
        Return False
    End Function


    Protected Overrides Sub onCellDoubleClick(ByVal clickedRowIdx As Integer, ByVal clickedColIdx As Integer)

        ' Only rows inside the visible range react; the container gets the double-click first, and
        ' if it returns True the list is rebuilt and nothing else happens.
        If m_firstVisibleRowIdx <= clickedRowIdx AndAlso clickedRowIdx <= m_lastVisibleRowIdx Then
            ' pas de insert avec doubleclick!!!
            Try
                Dim nde As Node = GetNode(clickedRowIdx)
                If CType(m_container, Tree).onNodeDoubleClicked(nde) Then
                    RebuildSkipList()
                    ReloadRows()
                    Return
                End If
            Catch ex As Exception

                ' An exception is reported and shown, and the double-click still falls through to
                ' expand or collapse in the tree column.
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try

            If clickedColIdx = m_treeColumnIndex Then

                ExpandOrCollapseRow(clickedRowIdx)
            End If

        End If
    End Sub

    Protected Sub ExpandOrCollapseRow(ByVal rowIdx As Integer)
        ' The skip list toggles the row and reports the new state; only an expanded node that is
        ' not loaded gets an ExpandNodeAnimation, which marks it loaded and hands its children to
        ' the view.
        Dim res As NodeSkipList.StateAfter = m_currentSkipList.ExpandOrCollapseRow(rowIdx)
        If res = NodeSkipList.StateAfter.expanded Then
            Dim nde As Node = m_currentSkipList.GetNode(rowIdx)
            If Not nde.IsLoaded Then
                Dim ani As New ExpandNodeAnimation(nde, m_view)
                AddAnimation(ani)
            End If

        End If
        ' Rows reload whether the row expanded, collapsed or stayed unchanged.
        ReloadRows()

    End Sub

#End Region

    Public Overrides Function GetCellRect(ByVal rowRect As Rectangle, ByVal col As Column, ByVal rowIdx As Integer) As Rectangle
        ' Indented columns start at X1 plus ident, with ident = Level * IdentPixelPerLevel + 15;
        ' e.g. level 2 at 10 pixels per level gives 35.
        If m_identColumns.ContainsKey(col.Index) Then
            Dim nde As Node = GetNode(rowIdx)
            Dim c As CellIdentOptions = m_identColumns.Item(col.Index)
            ' ident needed
            Dim ident As Integer = nde.Level * m_nodeDrawer.IdentPixelPerLevel + 15
            ' With CutRightEdge the width shrinks by ident (RowWidth - 35 in the example); without
            ' it, the full width is kept, so the cell reaches 35 pixels past the column's right
            ' edge.
            If c.CutRightEdge Then
                Return New Rectangle(col.X1 + ident, rowRect.Y + col.Y1, col.RowWidth - ident, col.RowHeight)
            Else
                Return New Rectangle(col.X1 + ident, rowRect.Y + col.Y1, col.RowWidth, col.RowHeight)
            End If


        Else
            Return MyBase.GetCellRect(rowRect, col, rowIdx)
        End If
    End Function


    Protected Function GetCellRectFull(ByVal rowIdx As Integer, ByVal colidx As Integer) As Rectangle
        ' Unindented cell rectangle from the base class, used for painting and hit tests because
        ' the painter adds its own level offsets.
        Return MyBase.GetCellRect(rowIdx, colidx)
    End Function

    Protected Overrides Sub DeleteItem(ByVal rowIdx As Integer)
    End Sub

    Protected Overrides Sub InsertItem(ByVal rowIdx As Integer, ByVal pos As InsertPos)
    End Sub

    Protected Overrides Sub PreloadValues()
        Try
            ' A failed fill is reported and the list rebuilt, with no second fill attempt here.
            m_currentSkipList.FillHoles(m_firstVisibleRowIdx, m_lastVisibleRowIdx)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            RebuildSkipList()
        End Try

    End Sub


    Public Overrides Sub InsertSelection(ByVal insertRowIdx As Integer, ByVal insertPos As InsertPos)
        ' Selected nodes are inserted relative to the target row, with this control's view as both
        ' target and source; the list is rebuilt even if the insert throws.
        Dim selectionInto As Node = GetNode(insertRowIdx)

        Try
            m_view.InsertNodesInto(selectionInto, insertPos, GetSelectedNodes(), m_view)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

        RebuildSkipList()
        ReloadRows()

    End Sub

    Public Overrides Sub DragSelected()

        ' globale variable setzen
        g_dragNodes = GetSelectedNodes()
        ' The shared fields stay set after the drag, and GetDropEffect and InsertDropData read
        ' them in whatever control gets the drop.
        g_dragSource = Me

        ' DoDragDrop aufrufen
        Dim data As New DataObject
        data.SetData("nodes", True)
        DoDragDrop(data, DragDropEffects.All)
    End Sub


    Public Overrides Function GetDropEffect(ByVal rowIdx As Integer, ByVal insertPos As ModelInterfaces.InsertPos, _
                                             ByVal data As System.Windows.Forms.IDataObject) As System.Windows.Forms.DragDropEffects

        Try
            Dim nde As Node = GetNode(rowIdx)
            ' pruefung erfolgt im TREE
            If m_view.CanInsertNodes(nde, insertPos, g_dragNodes, g_dragSource.m_view) = True Then
                Return DragDropEffects.All
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return DragDropEffects.None
        End Try
        Return DragDropEffects.None
    End Function

    Public Overrides Function InsertDropData(ByVal rowIdx As Integer, ByVal insertPos As ModelInterfaces.InsertPos, _
                                             ByVal data As System.Windows.Forms.IDataObject) As System.Windows.Forms.DragDropEffects
        Try
            Dim nde As Node = GetNode(rowIdx)
            ' Inserts the dragged nodes from the source view relative to the target row.
            m_view.InsertNodesInto(nde, insertPos, g_dragNodes, g_dragSource.m_view)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

        ' Both the source and the target lists are rebuilt, since nodes can leave the source; when
        ' the source is this control, it is rebuilt twice. All is returned whether or not the
        ' insert threw.
        g_dragSource.RebuildSkipList()
        g_dragSource.ReloadRows()
        RebuildSkipList()
        ReloadRows()
        Return DragDropEffects.All

    End Function




    Public Sub RemoveNode(ByVal nde As Node)
        m_currentSkipList.RemoveNode(nde)
        ReloadRows()

    End Sub

    Public Function GetPlusMinusRect(ByVal node As Node) As Rectangle

        Dim nodeRowIdx As Integer = Me.m_currentSkipList.GetRowIdx(node)
        Dim innerRect As Rectangle = m_nodeDrawer.GetPlusMinusRect(GetCellRect(nodeRowIdx, m_treeColumnIndex), node.Level)
        ' The row is found through the skip list, and the box rectangle is shifted by
        ' AutoScrollPosition (negative when scrolled) into control coordinates; NodeAnimation uses
        ' it to place itself over the box.
        Return New Rectangle(innerRect.X + AutoScrollPosition.X, innerRect.Y + AutoScrollPosition.Y, innerRect.Width, innerRect.Height)

    End Function

    Public Sub RemoveNodes(ByVal nodes() As Node)
        ' All removals happen first, then one reload.
        For Each nde As Node In nodes
            m_currentSkipList.RemoveNode(nde)
        Next
        ReloadRows()
    End Sub

    Public Overrides Sub DeleteSelectedItems()

        Try
            ' Deletion is left to the view; this method neither rebuilds the list nor reloads
            ' rows.
            m_view.DeleteItems(GetSelectedNodes())
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Protected Overrides Sub SelectAll()
        m_currentSkipList.SelectAll()
    End Sub


    Public Sub RebuildRows()
        RebuildSkipList()
    End Sub

    Public Function SearchNext(ByVal expr As String, ByVal colIdx As Integer, ByVal first As Boolean) As Boolean
        ' When nothing is found after the current hit, the search starts once more from the top,
        ' so it wraps around; a match scrolls to that item's RowId.
        Dim item As ModelInterfaces.NodeSkipListItem = m_currentSkipList.SearchNext(expr, colIdx, first)
        If item Is Nothing AndAlso Not first Then
            item = m_currentSkipList.SearchNext(expr, colIdx, True)
        End If

        If Not item Is Nothing Then
            ScrollToRow(item.RowId)
            Return True
        End If
        Return False
    End Function
End Class
