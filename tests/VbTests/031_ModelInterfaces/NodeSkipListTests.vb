Imports ModelInterfaces

Public Class NodeSkipListTests
    ''' <summary>
    ''' A Node that returns the same text for every column index, so column 0 carries the name.
    ''' </summary>
    Private Class TextNode
        Inherits Node
        Private ReadOnly m_text As String
        Public Sub New(ByVal text As String)
            m_text = text
        End Sub
        Public Overrides Function GetValue(ByVal colIdx As Integer) As Object
            Return m_text
        End Function
    End Class

    Private Shared Function Rows(ByVal list As NodeSkipList) As String
        ' Reads row indexes 0 to RowCount-1, so only rows the list currently shows appear, and a
        ' collapsed node's children are left out.
        Return String.Join(",", Enumerable.Range(0, list.RowCount).Select(Function(r) CStr(list.GetNode(r).GetValue(0))))
    End Function

    <Fact>
    Public Sub InsertKeepsSortOrderAndRowsAreFoundByNode()
        Dim view As New NodeTreeView()
        ' Given this sorter on column 0, InsertNode places each node in order: inserting d, b, e,
        ' a, c yields a, b, c, d, e.
        Dim list As New NodeSkipList(view, Nothing, New NodeSorter(0, -1))
        list.LoadSkipList()
        Dim nodes As New Dictionary(Of String, Node)
        For Each s As String In {"d", "b", "e", "a", "c"}
            nodes(s) = New TextNode(s)
            view.AddNode(nodes(s))
            ' Each node is added to the view before it is inserted into the list.
            list.InsertNode(nodes(s), False)
        Next
        Assert.Equal("a,b,c,d,e", Rows(list))
        Assert.Equal(2, list.GetRowIdx(nodes("c")))

        ' An expanded node keeps its child rows when a sibling is inserted after it.
        Dim b1 As New TextNode("b1")
        view.AddNode(b1, nodes("b"))
        ' Row 1 is b; expanding it puts its child b1 at row 2.
        list.ExpandOrCollapseRow(1)
        Dim bz As New TextNode("bz")
        view.AddNode(bz)
        ' InsertNode returns the new row index. Bz sorts after b, but b1's row lies in between, so
        ' bz lands at 3 rather than 2.
        Assert.Equal(3, list.InsertNode(bz, False))
        Assert.Equal("a,b,b1,bz,c,d,e", Rows(list))
        Assert.Equal(2, list.GetRowIdx(b1))
        Assert.Equal(3, list.GetRowIdx(bz))
    End Sub

    Private Shared Function Load(ByVal view As NodeTreeView, ByVal tree As String) As Dictionary(Of String, Node)
        ' "p:c1,c2;q" gives top-level nodes p and q, and p the children c1 and c2.
        Dim nodes As New Dictionary(Of String, Node)
        ' Only one level of children is parsed; every part before a ":" is a top-level node.
        For Each top As String In tree.Split(";"c)
            Dim parts As String() = top.Split(":"c)
            nodes(parts(0)) = New TextNode(parts(0))
            view.AddNode(nodes(parts(0)))
            If parts.Length > 1 Then
                For Each c As String In parts(1).Split(","c)
                    nodes(c) = New TextNode(c)
                    view.AddNode(nodes(c), nodes(parts(0)))
                Next
            End If
        Next
        Return nodes
    End Function

    <Fact>
    Public Sub RemovingALastChildWithRowsAfterItLetsAChildBeInsertedAgain()
        Dim view As New NodeTreeView()
        Dim nodes = Load(view, "p:c1,c2;q")
        ' No sorter is given here, and the expected rows in these tests follow the view's order.
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        list.ExpandOrCollapseRow(0)
        ' In each test the list drops the node before the view does.
        list.RemoveNode(nodes("c2"))
        view.RemoveNodes({nodes("c2")})
        Dim c3 As New TextNode("c3")
        view.AddNode(c3, nodes("p"))
        ' After c2 is gone, p's children are c1 and c3, so c3 takes row 2, ahead of q.
        Assert.Equal(2, list.InsertNode(c3, False))
        Assert.Equal("p,c1,c3,q", Rows(list))
    End Sub

    <Fact>
    Public Sub RemovingANodeDropsItsSelectedChildRowsFromTheSelection()
        Dim view As New NodeTreeView()
        Dim nodes = Load(view, "p:c1;q")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        list.ExpandOrCollapseRow(0)
        ' The default property sets the selection of a row; row 1 here is c1, since p is expanded.
        list(1) = True
        ' Removing p also removes c1's row, so no selection is left.
        list.RemoveNode(nodes("p"))
        view.RemoveNodes({nodes("p")})
        Assert.Empty(list.GetSelectedNodes())
    End Sub

    <Fact>
    Public Sub ASelectedRowStaysSelectedWhenRowsAboveItExpand()
        Dim view As New NodeTreeView()
        Load(view, "p:c1,c2;q")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        ' With p collapsed, row 1 is q. Expanding p makes the rows p, c1, c2, q, and the selection
        ' moves with q to row 3.
        list(1) = True
        list.ExpandOrCollapseRow(0)
        Assert.False(list(1))
        Assert.True(list(3))
    End Sub

    <Fact>
    Public Sub SearchSelectsARowThatMovedOntoAnOlderSelectedRowNumber()
        Dim view As New NodeTreeView()
        Load(view, "p:c1;q")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        ' Row 1 is q while p is collapsed. After the expansion, q moves to row 2 and c1 takes row
        ' 1.
        list(1) = True
        list.ExpandOrCollapseRow(0)
        ' The search adds c1, and q keeps the selection it had before it moved.
        list.SearchAndSelectNodes("c1", 0)
        Assert.Equal({"c1", "q"}, list.GetSelectedNodes().Select(Function(n) CStr(n.GetValue(0))).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub ANodeUnderACollapsedRowBeforeAnExpandedOneHasNoRow()
        Dim view As New NodeTreeView()
        Dim nodes = Load(view, "p:c1;q:d1")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        ' Only q (row 1) is expanded; p stays collapsed, so c1 has no row and GetRowIdx gives -1.
        list.ExpandOrCollapseRow(1)
        Assert.Equal(-1, list.GetRowIdx(nodes("c1")))
    End Sub

    <Fact>
    Public Sub ANodeUnderTheCollapsedLastRowHasNoRow()
        Dim view As New NodeTreeView()
        Dim nodes = Load(view, "p;q:d1")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        ' Nothing is expanded, so d1 under the last row q has no row either.
        Assert.Equal(-1, list.GetRowIdx(nodes("d1")))
    End Sub

    <Fact>
    Public Sub ARemovedRowStaysGoneWhenTheRowBeforeItIsExpandedAgain()
        Dim view As New NodeTreeView()
        Dim nodes = Load(view, "p:c1;q;r")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        list.ExpandOrCollapseRow(0)
        ' A second call on row 0 collapses p again.
        list.ExpandOrCollapseRow(0)
        list.RemoveNode(nodes("q"))
        view.RemoveNodes({nodes("q")})
        ' Expanding p anew shows p, c1, r: q's row does not come back.
        list.ExpandOrCollapseRow(0)
        list.SelectAll()
        Assert.Equal({"p", "c1", "r"}, list.GetSelectedNodes().Select(Function(n) CStr(n.GetValue(0))))
    End Sub

    <Fact>
    Public Sub ReloadingTheChildRowsOfAnExpandedRowKeepsTheRowsAfterIt()
        Dim view As New NodeTreeView()
        Dim nodes = Load(view, "p:c1,c2;q")
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        list.ExpandOrCollapseRow(0)
        ' Reloading p's children while p is expanded leaves c1 and c2 once each, and q stays at
        ' row 3.
        view.AfterNodeChildsLoaded(nodes("p"))
        Assert.Equal(3, list.GetRowIdx(nodes("q")))
        Assert.Equal("p,c1,c2,q", Rows(list))
    End Sub

    <Fact>
    Public Sub SearchAndFilterPassOverARowWithoutAValue()
        Dim view As New NodeTreeView()
        ' The middle node's value is Nothing.
        view.AddNodes({New TextNode("a"), New TextNode(Nothing), New TextNode("b")})
        Dim list As New NodeSkipList(view)
        list.LoadSkipList()
        ' Searching for "b" from row 0 passes over the row without a value and finds row 2.
        Assert.Equal(2, list.SearchNext("b", 0, True).RowId)
        ' The filter on column 0 for "b" keeps only the b row and skips the row without a value.
        list.ApplyFilter(New StringNodeFilter(0, "b", 0))
        Assert.Equal("b", Rows(list))
    End Sub
End Class
