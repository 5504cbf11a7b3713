' Abstract base for cell painters: subclasses implement DrawCellValue, and ValueIdx picks which
' value of the row object to read. Column keeps ValueIdx matched to its own ValueIndex.
Imports ModelInterfaces
Imports System.Drawing
Imports Common.Tools
Public MustInherit Class CellDesign
    Protected m_valueIdx As Int32

    Public MustOverride Sub DrawCellValue(ByVal g As Graphics, ByVal valueObj As ModelInterfaces.IGetValue, ByVal listCol As Column, ByVal rectangle As Rectangle, ByVal status As CellStatus, ByVal isenabled As Boolean)

    Public Property ValueIdx() As Int32
        Get
            Return m_valueIdx
        End Get
        Set(ByVal value As Int32)
            m_valueIdx = value
        End Set
    End Property
End Class
