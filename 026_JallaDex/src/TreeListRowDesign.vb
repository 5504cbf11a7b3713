' Paints a tree-list row background, filling and outlining selected rows and leaving all other
' rows unpainted.
Imports System.Drawing
Public Class TreeListRowDesign
    Inherits RowDesign

    Protected m_selectedBrush As Brush = New SolidBrush(Color.FromArgb(252, 254, 200))
    Protected m_selectedBorder As Pen = New Pen(Color.FromArgb(244, 225, 155))

    Public Overrides Sub DrawRowBackGround(ByVal e As Graphics, ByVal rowIdx As Integer, ByVal rowRect As Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)
        ' Status is a set of flags, so a row that is both selected and under the mouse (value 3)
        ' is still highlighted.
        If (status And CellStatus.selected) = CellStatus.selected Then
            e.FillRectangle(m_selectedBrush, rowRect)
            e.DrawRectangle(m_selectedBorder, rowRect)

        End If
    End Sub
End Class
