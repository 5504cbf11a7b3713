''' <summary>
''' Base class for row background painters; subclasses fill rows by status, while error rows get a
''' solid red fill by default.
''' </summary>
Public MustInherit Class RowDesign

    Public MustOverride Sub DrawRowBackGround(ByVal e As Graphics, ByVal rowIdx As Integer, ByVal rowRect As Rectangle, ByVal status As JallaDex.CellStatus, ByVal isenabled As Boolean)

    Public Overridable Sub DrawRowBackGroundError(ByVal g As Graphics, ByVal rowIdx As Integer, ByVal rowRect As Rectangle, ByVal cellStatus As CellStatus)
        g.FillRectangle(Brushes.Red, rowRect)
    End Sub
End Class
