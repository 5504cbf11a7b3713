Imports System.Drawing
Imports System.Windows.Forms
Imports ModelInterfaces
Imports JallaDex

Public Class TreeSortFilterTests
    ''' <summary>
    ''' A Node whose columns come from a fixed two-item array: column 0 is the name and column 1 is
    ''' the count. Any other column index falls outside the array.
    ''' </summary>
    Private Class RowNode
        Inherits Node
        Private ReadOnly m_values As Object()
        Public Sub New(ByVal name As String, ByVal count As Object)
            m_values = {name, count}
        End Sub
        Public Overrides Function GetValue(ByVal colIdx As Integer) As Object
            Return m_values(colIdx)
        End Function
    End Class

    ''' <summary>
    ''' Clearing and then selecting all makes GetSelected return exactly the rows the tree shows, so
    ''' rows hidden by a filter drop out. The assertions compare ordered strings, so they depend on
    ''' GetSelected giving rows in display order. A row without a name joins as an empty item,
    ''' because CStr(Nothing) is "".
    ''' </summary>
    Private Shared Function Rows(ByVal tree As Tree) As String
        tree.ClearSelection()
        tree.SelectAll()
        Return String.Join(",", tree.GetSelected().Select(Function(n) CStr(n.GetValue(0))))
    End Function

    <Fact>
    Public Sub ColumnSortOrdersRowsAndFilterKeepsOnlyMatchingOnes()
        Dim view As New NodeTreeView()
        view.AddNodes({New RowNode("pear", 7), New RowNode("banana", 2), New RowNode("mango", 9), New RowNode("orange", 4)})
        Using tree As New Tree(view)
            tree.Columns.AddColumn("Name", 0, 100, False)
            tree.Columns.AddColumn("Count", 1, 60, False)

            ' Sorting on column 1 goes by count: ascending 2, 4, 7, 9 gives banana, orange, pear,
            ' mango, and descending reverses it.
            tree.Sort(1, SortingDirection.ascending)
            Assert.Equal("banana,orange,pear,mango", Rows(tree))
            tree.Sort(1, SortingDirection.descending)
            Assert.Equal("mango,pear,orange,banana", Rows(tree))

            ' The expected rows are the three names that hold "an" in lower case, and they keep
            ' the descending count order. Pear is dropped, so the match ignores case and does not
            ' reset the sort.
            tree.Filter(0, "AN", 0)
            Assert.Equal("mango,orange,banana", Rows(tree))
            ' Empty filter text brings all four rows back, still in descending count order.
            tree.Filter(0, "", 0)
            Assert.Equal("mango,pear,orange,banana", Rows(tree))
        End Using
    End Sub

    <Fact>
    Public Sub RowsWithoutAValueSortBeforeTheOthers()
        Dim view As New NodeTreeView()
        ' Fig has no count, and the third row has a count of 2 but no name.
        view.AddNodes({New RowNode("pear", 7), New RowNode("fig", Nothing), New RowNode(Nothing, 2)})
        Using tree As New Tree(view)
            tree.Columns.AddColumn("Name", 0, 100, False)
            ' Count uses a NumberOrProgressColumn here instead of a plain column. With it, the row
            ' without a count sorts first, then counts 2 and 7: fig, the nameless row, pear.
            tree.Columns.AddColumn(New NumberOrProgressColumn(1, tree.Font, tree.ForeColor), 60)

            tree.Sort(1, SortingDirection.ascending)
            Assert.Equal("fig,,pear", Rows(tree))
            ' On the name column, the row without a name likewise comes before fig and pear.
            tree.Sort(0, SortingDirection.ascending)
            Assert.Equal(",fig,pear", Rows(tree))
        End Using
    End Sub

    <Fact>
    Public Sub ClickInTheTopPaddingLeavesTheSelection()
        Dim view As New NodeTreeView()
        Dim pear As New RowNode("pear", 7)
        view.AddNodes({pear, New RowNode("banana", 2)})
        Using tree As New Tree(view)
            tree.Size = New Size(300, 200)
            tree.Columns.AddColumn("Name", 0, 100, False)
            tree.SetSelected({pear})
            ' The rows start 7 pixels below the top of their control.
            Dim rows As Control = tree.Controls.OfType(Of HTableNode)().Single()
            ' Raises the row control's protected OnMouseDown at x 50, y 3, which lies inside the
            ' 7-pixel top padding, so the press hits no row. Pear must stay the only selected
            ' node.
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(rows, {New MouseEventArgs(MouseButtons.Left, 1, 50, 3, 0)})
            Assert.Equal({CType(pear, Node)}, tree.GetSelected())
        End Using
    End Sub

    <Fact>
    Public Sub ResizeEdgeAfterColumnReorderBelongsToTheVisualLeftNeighbour()
        Dim view As New NodeTreeView()
        view.AddNodes({New RowNode("pear", 7)})
        Using tree As New Tree(view)
            tree.Columns.AddColumn("Name", 0, 100, False)
            tree.Columns.AddColumn("Count", 1, 60, False)
            tree.Columns.AddColumn("Other", 0, 80, False)
            ' Count is dropped before Name, so the order is Count, Name, Other.
            tree.Columns.SetColumnToIdx(1, 0, True)

            ' A press just inside Other's left edge resizes Name, the column left of it.
            Dim x As Integer = tree.Columns.GetColumn(2).X1 + 2
            ' The expected 0 is Name's index in the order the columns were added, while Name's
            ' visual position after the move is 1.
            Assert.Equal(0, tree.Columns.GetColResizeIdx(x, 2))
        End Using
    End Sub
End Class
