Imports System.Windows.Forms
Imports Common.Controls

Public Class SipExtendedViewTests

    ''' <summary>
    ''' The first argument of Rows.Add is the row key, so keys 1, 2 and 3 hold the counts "10", "9"
    ''' and "100".
    ''' </summary>
    Private Shared Function CreateView() As SipExtendedView
        Dim view As New SipExtendedView()
        view.Columns.Add("colName", "Name")
        view.Columns.Add("colCount", "Count")
        view.Rows.Add(1, "a", "10")
        view.Rows.Add(2, "b", "9")
        view.Rows.Add(3, "c", "100")
        Return view
    End Function

    Private Shared Function KeysInDisplayOrder(view As SipExtendedView) As Long()
        Return Enumerable.Range(0, view.Rows.Count).Select(Function(i) view.Rows.ItemByIndex(i).Key).ToArray()
    End Function

    <Fact>
    Public Sub RowsSortedByNumberColumnComeOutInNumericOrder()
        Using view As SipExtendedView = CreateView()
            ' A numeric sort gives 9, 10, 100, which is keys 2, 1, 3. A text sort would give "10",
            ' "100", "9", which is keys 1, 3, 2.
            view.SortNumber(view.Columns("colCount"))
            Assert.Equal(New Long() {2, 1, 3}, KeysInDisplayOrder(view))

            view.SortNumber(view.Columns("colCount"), SortOrder.Descending)
            Assert.Equal(New Long() {3, 1, 2}, KeysInDisplayOrder(view))
            ' Rows(2) looks a row up by key and not by display position: key 2 is "b", even though
            ' it is now last.
            Assert.Equal("b", view.Rows(2).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub ChangedKeyMovesTheRowsLookup()
        Using view As SipExtendedView = CreateView()
            ' Once the key changes, the row is found only under 30. Remove(3) then matches
            ' nothing, so the count stays at 3.
            view.Rows(3).Key = 30
            view.Rows.Remove(3)
            Assert.Equal(3, view.Rows.Count)
            Assert.True(view.Rows.ContainsKey(30))

            view.Rows.Remove(30)
            Assert.Equal(New Long() {1, 2}, KeysInDisplayOrder(view))
        End Using
    End Sub
End Class
