''' <summary>
''' Values are powers of two and combine as flags, e.g. selected Or mouseover = 3.
''' </summary>
Public Enum CellStatus
    none = 0
    selected = 1
    mouseover = 2
    mousedown = 4   'could be done with: mouseover and MouseButtons = left!!
End Enum
