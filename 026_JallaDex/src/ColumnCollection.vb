''' <summary>
''' Keeps the table's columns in a dictionary keyed by an index that counts up from zero in the
''' order they are added, and lays them out side by side along X starting at 5, with m_maxX2 marking
''' where the next column begins. Hit tests, edge resizing, drag reordering and proportional scaling
''' all work by rewriting each column's X1 and X2 rather than by changing the keys, so the
''' left-to-right order comes from positions and not from indexes. Resizing and reordering shift
''' every column whose range lies past or between the affected edges, then ask the container to
''' redraw. SetVisibleColumns must run before GetVisibleColumns reflects a scroll position.
''' </summary>
Public Class ColumnCollection

    Protected m_container As ColumnControlContainer
    Protected m_columns As Dictionary(Of Integer, Column)
    Protected m_visible As List(Of Column)
    ''' <summary>
    ''' Right edge of the laid-out columns, where the next added column starts.
    ''' </summary>
    Protected m_maxX2 As Integer
    ''' <summary>
    ''' Reference width for ResizeToWidth; zero until the first scale, then the scaled right edge
    ''' plus a margin.
    ''' </summary>
    Protected m_oldW As Integer

    Public Sub New(ByVal columnControlContainer As ColumnControlContainer)
        m_container = columnControlContainer
        m_columns = New Dictionary(Of Integer, Column)
        m_visible = New List(Of Column)()
        m_maxX2 = 5
    End Sub

    Public Function AddColumn(ByVal text As String, ByVal valueIdx As Integer, ByVal width As Integer, ByVal isHighlightable As Boolean) As Column

        Dim col As New Column(valueIdx)
        col.Text = text
        col.HasHeaderCell = True
        col.HeaderCellDesign = New SimpleHeaderCellDesign(m_container.Font, m_container.ForeColor)
        If isHighlightable Then
            col.CellDesign = New HighlightedTextCellDesign(m_container.Font, m_container.ForeColor)
        Else
            col.CellDesign = New TextCellDesign(m_container.Font, m_container.ForeColor)
        End If
        col.Visible = True
        col.X1 = m_maxX2
        col.RowWidth = width
        col.Y1 = m_container.Padding.Top
        col.Y2 = m_container.RowHeight - m_container.RowSpace

        m_maxX2 = col.X2
        ' The count is the next free key because this class never removes entries, so keys stay
        ' 0..n-1.
        col.Index = m_columns.Count
        ' m_maxX2 already equals col.X2 here, so this test never changes it.
        If col.X2 > m_maxX2 Then
            m_maxX2 = col.X2
        End If
        m_columns.Add(col.Index, col)

        m_container.onColumnAdded(col)

        Return col
    End Function

    ''' <summary>
    ''' A positive width overrides the column's own RowWidth; for example, with m_maxX2 = 5 and w =
    ''' 100 the column spans 5..105 and m_maxX2 becomes 105.
    ''' </summary>
    Public Sub AddColumn(ByVal newCol As Column, Optional ByVal width As Integer = -1)
        Dim w As Integer = newCol.RowWidth
        If width > 0 Then
            w = width
        End If
        newCol.X1 = m_maxX2
        newCol.X2 = newCol.X1 + w
        newCol.Y1 = m_container.Padding.Top
        newCol.Y2 = m_container.RowHeight - m_container.RowSpace
        newCol.Index = m_columns.Count
        If newCol.X2 > m_maxX2 Then
            m_maxX2 = newCol.X2
        End If
        m_columns.Add(newCol.Index, newCol)

        m_container.onColumnAdded(newCol)
    End Sub

    Public Function GetColumns() As List(Of Column)
        Dim ret As New List(Of Column)
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            ret.Add(col)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' The overlap test includes both ends, so a column that only touches the x1..x2 range still
    ''' counts as visible; hidden columns are skipped.
    ''' </summary>
    Public Sub SetVisibleColumns(ByVal x1 As Integer, ByVal x2 As Integer)
        m_visible.Clear()
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            If col.Visible AndAlso col.X1 <= x2 And col.X2 >= x1 Then
                m_visible.Add(col)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the live field itself, so a list a caller keeps is cleared and refilled by the next
    ''' SetVisibleColumns.
    ''' </summary>
    Public Function GetVisibleColumns() As List(Of Column)
        Return m_visible
    End Function

    Public Function GetMaxX2() As Integer
        Return m_maxX2
    End Function

    ''' <summary>
    ''' Both edges are inclusive and neighbours share an edge, so an x on a border matches whichever
    ''' column is enumerated first; it throws where GetColumnIndexFromX would give -1.
    ''' </summary>
    Public Function GetColumnFromX(ByVal x As Integer) As Column
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            If col.X1 <= x And col.X2 >= x Then
                Return col
            End If
        Next
        Throw New Exception("Column not found")
    End Function

    Public Function GetColumnIndexFromX(ByVal x As Integer) As Integer
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            If col.X1 <= x And col.X2 >= x Then
                Return col.Index
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Within 10 pixels of the left edge this returns the column to the left, which is -1 for
    ''' the leftmost column. Within 10 pixels of the right edge it returns this column.
    ''' </summary>
    Public Function GetColResizeIdx(ByVal x As Integer, ByVal colIdx As Integer) As Integer
        ' colIdx must be a key, or the lookup throws. The left test is checked first, so a column
        ' narrower than 20 pixels always resolves to its left neighbour; for X1 = 105 and x = 110,
        ' 115 > 110 picks the column whose X2 is 105.
        Dim col As Column = m_columns(colIdx)
        If col.X1 + 10 > x Then
            For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
                If kvp.Key <> colIdx AndAlso kvp.Value.X2 = col.X1 Then
                    Return kvp.Key
                End If
            Next
            Return -1
        ElseIf col.X2 - 10 < x Then
            Return colIdx
        End If
        Return -1
    End Function

    Public Function GetColumn(ByVal x As Integer, ByVal y As Integer) As Column
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            If col.X1 <= x And col.X2 >= x And col.Y1 <= y And col.Y2 >= y Then
                Return col
            End If
        Next
        Throw New Exception("Column not found")
    End Function
    Public Function GetColumnIdx(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            If col.X1 <= x And col.X2 >= x And col.Y1 <= y And col.Y2 >= y Then
                Return col.Index
            End If
        Next

        Return -1
    End Function

    Public Sub ResizeColumn(ByVal colIdx As Integer, ByVal xdiff As Integer)
        Dim col As Column = m_columns(colIdx)
        Dim oldX As Integer = col.X2
        ' Clamps so the width stays at least 30: with RowWidth 50 and xdiff -40, xdiff becomes
        ' -20.
        If xdiff + col.RowWidth < 30 Then
            xdiff = 30 - col.RowWidth
        End If

        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            ' Columns starting at or after the old right edge move whole; a column covering that
            ' edge, which includes the resized one, only has its right edge moved.
            If kvp.Value.X1 >= oldX Then
                kvp.Value.X1 += xdiff
                kvp.Value.X2 += xdiff
            ElseIf kvp.Value.X2 >= oldX Then
                kvp.Value.X2 += xdiff
            End If
        Next

        m_maxX2 += xdiff
        m_container.RedrawHeader()
        m_container.RedrawTable()
    End Sub


    Public Sub SetMaxRowHeight(ByVal value As Integer)
        Dim col As Column
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            ' Only lowers a bottom edge to the cap, never raises one.
            If col.Y2 > value Then
                col.Y2 = value
            End If
        Next
    End Sub

    Public Function GetColumn(ByVal colidx As Integer) As Column
        If m_columns.ContainsKey(colidx) Then
            Return m_columns(colidx)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetInsertIdx(ByVal posx As Integer, ByRef insertbefore As Boolean) As Integer
        Dim idx As Integer = GetColumnIndexFromX(posx)

        If idx >= 0 Then
            Dim col As Column = m_columns(idx)

            ' Picks the nearer edge, and a tie counts as before: for a column 5..105, posx 55
            ' gives before and posx 60 gives after.
            If Math.Abs(col.X1 - posx) <= Math.Abs(col.X2 - posx) Then
                insertbefore = True
            Else
                insertbefore = False
            End If

            Return idx
        End If
        insertbefore = False
        Return -1
    End Function

    Public Sub SetColumnToIdx(ByVal selectedColumnIdx As Integer, ByVal insertIdx As Integer, ByVal insertbefore As Boolean)
        ' A missing selected key is ignored, but insertIdx must exist or the lookups below throw.
        If Not m_columns.ContainsKey(selectedColumnIdx) Then Exit Sub
        Dim w As Integer = m_columns(selectedColumnIdx).RowWidth
        Dim newX As Integer
        If insertbefore Then
            newX = m_columns(insertIdx).X1
        Else
            newX = m_columns(insertIdx).X2
        End If
        If m_columns(selectedColumnIdx).X1 < newX Then
            Dim x1 As Integer = m_columns(selectedColumnIdx).X1
            Dim x2 As Integer = newX
            ' Moving right: every column lying wholly between the selected column's left edge and
            ' the target edge slides left by its width, then the selected column is placed to end
            ' at the target; with A 5..105 and B 105..205, dropping A after B gives B 5..105 and A
            ' 105..205.
            For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
                If x1 <= kvp.Value.X1 AndAlso kvp.Value.X2 <= x2 Then
                    kvp.Value.X1 -= w
                    kvp.Value.X2 -= w
                End If
            Next
            m_columns(selectedColumnIdx).X1 = x2 - w
            m_columns(selectedColumnIdx).X2 = x2
        Else
            Dim x1 As Integer = newX
            Dim x2 As Integer = m_columns(selectedColumnIdx).X2
            ' Moving left: columns lying wholly between the target edge and the selected column's
            ' right edge slide right by its width, and the selected column takes the gap starting
            ' at the target edge.
            For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
                If x1 <= kvp.Value.X1 AndAlso kvp.Value.X2 <= x2 Then
                    kvp.Value.X1 += w
                    kvp.Value.X2 += w
                End If
            Next
            m_columns(selectedColumnIdx).X1 = x1
            m_columns(selectedColumnIdx).X2 = x1 + w
        End If

        m_container.RedrawTable()
    End Sub

    Public Function HasColumn(ByVal colIdx As Integer) As Boolean
        Return m_columns.ContainsKey(colIdx)
    End Function

    Public Sub SetSortedColumn(ByVal colIdx As Integer, ByVal sorting As SortingDirection)
        ' Clearing every column first leaves colIdx as the only one this call marks as sorted;
        ' colIdx must exist.
        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            kvp.Value.SortDirection = SortingDirection.none
        Next
        m_columns(colIdx).SortDirection = sorting
    End Sub

    Public Sub ResizeToWidth(ByVal newWidth As Integer)
        If m_columns.Count = 0 Then Exit Sub
        ' On the first call the reference width is the layout's right edge plus a 40 pixel margin.
        If m_oldW = 0 Then
            m_oldW = m_maxX2 + 40
        End If
        Dim col As Column

        For Each kvp As KeyValuePair(Of Integer, Column) In m_columns
            col = kvp.Value
            ' Each edge is scaled by newWidth over the previous reference: with m_maxX2 405,
            ' m_oldW 445 and newWidth 890, every X doubles and m_maxX2 becomes 810. CInt rounds
            ' half to even.
            col.X1 = CInt(col.X1 * (newWidth / m_oldW))
            col.X2 = CInt(col.X2 * (newWidth / m_oldW))
        Next
        m_maxX2 = CInt(m_maxX2 * (newWidth / m_oldW))
        ' The next call scales against this new layout plus margin, not against the width just
        ' requested; when the columns overflow the container, 30 more pixels are added to it.
        m_oldW = m_maxX2 + 40
        If m_maxX2 > m_container.Width Then
            m_oldW = m_oldW + 30
        End If
    End Sub
End Class
