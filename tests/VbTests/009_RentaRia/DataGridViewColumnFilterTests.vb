Imports System.Threading
Imports System.Windows.Forms
Imports RentaRia

Namespace RentaRiaTests
    Public Class DataGridViewColumnFilterTests

        <Fact>
        Public Sub TextInAColumnBoxHidesTheRowsWhoseCellLacksIt()
            Using frm As New Form
                Dim grid As New DataGridViewExt With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
                grid.Columns.Add("name", "Name")
                grid.Columns.Add("cc", "CC")
                grid.AddRow(1, {"Alpha Motors", "DE"})
                grid.AddRow(2, {"Beta Chemicals", "US"})
                grid.AddRow(3, {"alphabet Inc", "US"})
                Dim filter As New DataGridViewColumnFilter With {.Dock = DockStyle.Top}
                frm.Controls.Add(grid)
                frm.Controls.Add(filter)
                frm.Show()
                filter.Init(grid)
                Dim visibleCount As Integer = -1
                AddHandler filter.FilterChanged, Sub(n) visibleCount = n

                filter.Controls("0").Text = "ALPHA"

                Dim deadline As Date = Now.AddSeconds(10)
                While visibleCount = -1 AndAlso Now < deadline
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
                Assert.Equal(2, visibleCount)
                Assert.Equal({1L, 3L}, From r As DataGridViewRowExt In grid.Rows Where r.Visible Select r.Key)
            End Using
        End Sub

        ''' <summary>
        ''' A row whose cell in the filtered column has no value is hidden like any other row that
        ''' lacks the text, and the rows after it are filtered too.
        ''' </summary>
        <Fact>
        Public Sub RowWithAnEmptyCellIsFilteredLikeTheOthers()
            Using frm As New Form
                Dim grid As New DataGridViewExt With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
                grid.Columns.Add("name", "Name")
                grid.Columns.Add("cc", "CC")
                grid.AddRow(1, {"Alpha Motors", "DE"})
                grid.AddRow(2, {"Beta Chemicals"})
                grid.AddRow(3, {"alphabet Inc", "US"})
                Dim filter As New DataGridViewColumnFilter With {.Dock = DockStyle.Top}
                frm.Controls.Add(grid)
                frm.Controls.Add(filter)
                frm.Show()
                filter.Init(grid)
                Dim visibleCount As Integer = -1
                AddHandler filter.FilterChanged, Sub(n) visibleCount = n

                filter.Controls("1").Text = "us"

                Dim deadline As Date = Now.AddSeconds(10)
                While visibleCount = -1 AndAlso Now < deadline
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
                Assert.Equal(1, visibleCount)
                Assert.Equal({3L}, From r As DataGridViewRowExt In grid.Rows Where r.Visible Select r.Key)
            End Using
        End Sub

    End Class
End Namespace
