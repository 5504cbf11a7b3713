Imports ModelInterfaces

Public Class NodeSkipListTests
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
        Return String.Join(",", Enumerable.Range(0, list.RowCount).Select(Function(r) CStr(list.GetNode(r).GetValue(0))))
    End Function

    <Fact>
    Public Sub InsertKeepsSortOrderAndRowsAreFoundByNode()
        Dim view As New NodeTreeView()
        Dim list As New NodeSkipList(view, Nothing, New NodeSorter(0, -1))
        list.LoadSkipList()
        Dim nodes As New Dictionary(Of String, Node)
        For Each s As String In {"d", "b", "e", "a", "c"}
            nodes(s) = New TextNode(s)
            view.AddNode(nodes(s))
            list.InsertNode(nodes(s), False)
        Next
        Assert.Equal("a,b,c,d,e", Rows(list))
        Assert.Equal(2, list.GetRowIdx(nodes("c")))

        ' An expanded node keeps its child rows when a sibling is inserted after it.
        Dim b1 As New TextNode("b1")
        view.AddNode(b1, nodes("b"))
        list.ExpandOrCollapseRow(1)
        Dim bz As New TextNode("bz")
        view.AddNode(bz)
        Assert.Equal(3, list.InsertNode(bz, False))
        Assert.Equal("a,b,b1,bz,c,d,e", Rows(list))
        Assert.Equal(2, list.GetRowIdx(b1))
        Assert.Equal(3, list.GetRowIdx(bz))
    End Sub
End Class
