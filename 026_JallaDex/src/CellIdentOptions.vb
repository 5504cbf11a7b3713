''' <summary>
''' Per-column indent setting that says whether an indented cell also loses the indent from its
''' width.
''' </summary>
Public Class CellIdentOptions
    Public CutRightEdge As Boolean

    Public Sub New(ByVal cre As Boolean)
        Me.CutRightEdge = cre
    End Sub
End Class
