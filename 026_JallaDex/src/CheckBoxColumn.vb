' Column whose cells are check boxes backed by an ISelection. The cell design asks the column
' whether a row can be checked and whether it is, and a click toggles the row through the same
' selection.
Imports ModelInterfaces
Public Class CheckBoxColumn
    Inherits Column
    Protected m_checkedCells As List(Of IGetValue)
    Protected m_selection As ISelection

    Sub New(ByVal valIndex As Int32, ByVal selection As ISelection)
        MyBase.New(valIndex)
        m_selection = selection
        m_checkedCells = New List(Of ModelInterfaces.IGetValue)
        ' The design gets this column, so it draws from the selection instead of the raw row
        ' value.
        m_cellDesign = New CheckBoxCellDesign(Me)
        ' X1 is still 0 at this point, so this sets X2 to 30.
        RowWidth = 30
    End Sub

    Public Overrides Function HandleCellClick(ByVal clickPos As System.Drawing.Point, ByVal mouseButtons As System.Windows.Forms.MouseButtons, ByVal clickedRowIdx As Integer, ByVal valueObj As ModelInterfaces.IGetValue) As Boolean
        ' A click on a checkable row flips it and returns True to swallow the click. For any other
        ' row the caller keeps processing.
        If m_selection.CanCheck(valueObj) Then
            m_selection.SwapIsChecked(valueObj)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetIsChecked(ByVal valueObj As ModelInterfaces.IGetValue) As Boolean
        If m_selection.GetIsChecked(valueObj) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CanCheck(ByVal valueObj As ModelInterfaces.IGetValue) As Boolean
        Return m_selection.CanCheck(valueObj)
    End Function
End Class
