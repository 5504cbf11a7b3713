Option Explicit On 
Option Strict On

Public Class NodeSorter
    Implements IComparer(Of Node)
    Protected m_valueIndex As Integer
    Protected m_so As SByte

    ''' <summary>
    ''' An so of 0 makes every pair compare equal.
    ''' </summary>
    Public Sub New(ByVal valueIndex As Integer, ByVal so As SByte)
        m_valueIndex = valueIndex
        m_so = so
    End Sub


    Public Overridable Function Compare(ByVal x As Node, ByVal y As Node) As Integer Implements System.Collections.Generic.IComparer(Of Node).Compare
        Dim v1 As Object
        Dim v2 As Object
        v1 = x.GetValue(m_valueIndex)
        v2 = y.GetValue(m_valueIndex)

        ' A node without a value ranks below every value, as Nothing does in String.Compare.
        If v1 Is Nothing OrElse v2 Is Nothing Then
            Return If(v1 Is Nothing, If(v2 Is Nothing, 0, m_so), m_so * -1)
        End If
        ' Only v1's type picks the branch; v2 is then converted with CType and must be convertible
        ' to Integer. Other types compare as text with String.Compare, which uses the current
        ' culture, ordered as the numbers are (so -1 is ascending).
        If v1.GetType Is GetType(System.Int32) Then
            Dim i1, i2 As Integer
            i1 = CType(v1, Integer)
            i2 = CType(v2, Integer)
            If i1 < i2 Then
                Return m_so
            ElseIf i1 = i2 Then
                Return 0
            Else
                Return m_so * -1
            End If
        Else
            Return (String.Compare(v2.ToString, v1.ToString) * m_so)
        End If
    End Function
End Class
