''' <summary>
''' Orders nodes by the value at the sorter's index: progress values by their fill ratio, Integers
''' numerically, other values as strings. For x smaller than y it returns m_so, so the sign of m_so
''' sets the direction.
''' </summary>
Public Class NumberOrProgressNodeSorter
    Inherits ModelInterfaces.NodeSorter

    Public Sub New(ByVal valueIndex As Integer, ByVal so As SByte)
        MyBase.New(valueIndex, so)
    End Sub

    Public Overrides Function Compare(ByVal x As ModelInterfaces.Node, ByVal y As ModelInterfaces.Node) As Integer
        Dim xVal As Object = x.GetValue(m_valueIndex)
        Dim yVal As Object = y.GetValue(m_valueIndex)
        ' A row without a value ranks as the base sorter ranks it, below every value.
        If xVal Is Nothing OrElse yVal Is Nothing Then Return MyBase.Compare(x, y)
        ' The branch is chosen by x's type alone; y is cast to the same type.
        If xVal.GetType Is GetType(NumberOrProgressCellDesign.ProgressBarValue) Then
            Dim xProgVal As NumberOrProgressCellDesign.ProgressBarValue = CType(xVal, NumberOrProgressCellDesign.ProgressBarValue)
            Dim yProgVal As NumberOrProgressCellDesign.ProgressBarValue = CType(yVal, NumberOrProgressCellDesign.ProgressBarValue)
            ' Vergleich erst ab nun
            Dim xAbsVal As Double = xProgVal.CurrentValue / xProgVal.MaxValue
            Dim yAbsVal As Double = yProgVal.CurrentValue / yProgVal.MaxValue
            ' Ties in the ratio fall back to MaxValue; e.g. 5/10 and 10/20 both give 0.5, and the
            ' one with max 10 ranks as smaller.
            If xAbsVal < yAbsVal Then
                Return m_so
            ElseIf xAbsVal = yAbsVal Then
                If xProgVal.MaxValue < yProgVal.MaxValue Then
                    Return m_so
                ElseIf xProgVal.MaxValue = yProgVal.MaxValue Then
                    Return 0
                Else
                    Return m_so * -1
                End If
            Else
                Return m_so * -1
            End If
        ElseIf xVal.GetType Is GetType(Integer) Then
            Dim xInt As Integer = CInt(xVal)
            Dim yInt As Integer = CInt(yVal)
            If xInt < yInt Then
                Return m_so
            ElseIf xInt = yInt Then
                Return 0
            Else
                Return m_so * -1
            End If
        Else
            ' Any other type falls back to a culture-sensitive string comparison, ordered as above.
            Return String.Compare(yVal.ToString, xVal.ToString) * m_so
        End If

    End Function

End Class
