Namespace Controls

  ''' <summary>
  ''' Sorts grid rows by the numeric value of one column. Numbers and numeric strings of the
  ''' current culture count; any other value sorts before all numbers. Equal values keep the
  ''' order of their row indices.
  ''' </summary>
  Public Class SipViewNumberComaprer
    Implements IComparer

    Private meColumnIndex As Integer
    Private meSortDirection As System.Windows.Forms.SortOrder

    Public Sub New(inCol As System.Windows.Forms.DataGridViewColumn, sortDirection As System.Windows.Forms.SortOrder)
      meColumnIndex = inCol.Index
      meSortDirection = sortDirection
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
      Dim rowX As System.Windows.Forms.DataGridViewRow = CType(x, System.Windows.Forms.DataGridViewRow)
      Dim rowY As System.Windows.Forms.DataGridViewRow = CType(y, System.Windows.Forms.DataGridViewRow)
      Dim result As Integer = GetNumber(rowX.Cells(meColumnIndex).Value).CompareTo(GetNumber(rowY.Cells(meColumnIndex).Value))

      If meSortDirection = System.Windows.Forms.SortOrder.Descending Then result = -result
      If result = 0 Then result = rowX.Index.CompareTo(rowY.Index)

      Return result
    End Function

    Private Shared Function GetNumber(value As Object) As Double
      If IsNumeric(value) Then Return CDbl(value)
      Return Double.NegativeInfinity
    End Function

  End Class

End Namespace
