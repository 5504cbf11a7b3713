' Defines a column whose cells use NumberOrProgressCellDesign, whose header uses
' SimpleHeaderCellDesign and whose rows sort through NumberOrProgressNodeSorter.
Imports ModelInterfaces
Public Class NumberOrProgressColumn
    Inherits Column

    Sub New(ByVal valIndex As Integer, ByVal font As Font, ByVal forecolor As Color)
        MyBase.New(valIndex)
        CellDesign = New NumberOrProgressCellDesign(font, forecolor)
        HasHeaderCell = True
        HeaderCellDesign = New SimpleHeaderCellDesign(font, forecolor)
    End Sub

    ''' <summary>
    ''' The value index and the direction pass unchanged to the sorter.
    ''' </summary>
    Overrides Function GetSorter(ByVal valueIdx As Integer, ByVal sorting As SByte) As NodeSorter
        Return New NumberOrProgressNodeSorter(valueIdx, sorting)
    End Function

End Class
