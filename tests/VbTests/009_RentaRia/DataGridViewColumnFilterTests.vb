Imports System.Threading
Imports System.Windows.Forms
Imports RentaRia

Namespace RentaRiaTests
    Public Class DataGridViewColumnFilterTests

        <Fact>
        Public Sub TextInAColumnBoxHidesTheRowsWhoseCellLacksIt()
            Dim result = FilterRows({New String() {"Alpha Motors", "DE"}, New String() {"Beta Chemicals", "US"}, New String() {"alphabet Inc", "US"}}, "0", "ALPHA")
            Assert.Equal(2, result.Item1)
            Assert.Equal({1L, 3L}, result.Item2)
        End Sub

        ''' <summary>
        ''' A row whose cell in the filtered column has no value is hidden like any other row that
        ''' lacks the text, and the rows after it are filtered too.
        ''' </summary>
        <Fact>
        Public Sub RowWithAnEmptyCellIsFilteredLikeTheOthers()
            Dim result = FilterRows({New String() {"Alpha Motors", "DE"}, New String() {"Beta Chemicals"}, New String() {"alphabet Inc", "US"}}, "1", "us")
            Assert.Equal(1, result.Item1)
            Assert.Equal({3L}, result.Item2)
        End Sub

        ''' <summary>
        ''' Shows a grid of the rows (keys 1, 2, ...) under a filter, types the text into the column
        ''' box named box and gives back the count that FilterChanged reports and the visible keys.
        ''' </summary>
        Private Shared Function FilterRows(rows As String()(), box As String, text As String) As Tuple(Of Integer, Long())
            Using frm As New Form
                Dim grid As New DataGridViewExt With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
                grid.Columns.Add("name", "Name")
                grid.Columns.Add("cc", "CC")
                For i As Integer = 0 To rows.Length - 1
                    grid.AddRow(i + 1, rows(i))
                Next
                Dim filter As New DataGridViewColumnFilter With {.Dock = DockStyle.Top}
                frm.Controls.Add(grid)
                frm.Controls.Add(filter)
                frm.Show()
                filter.Init(grid)
                Dim visibleCount As Integer = -1
                AddHandler filter.FilterChanged, Sub(n) visibleCount = n

                filter.Controls(box).Text = text

                Dim deadline As Date = Now.AddSeconds(10)
                While visibleCount = -1 AndAlso Now < deadline
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
                Return Tuple.Create(visibleCount, (From r As DataGridViewRowExt In grid.Rows Where r.Visible Select r.Key).ToArray())
            End Using
        End Function

    End Class
End Namespace
