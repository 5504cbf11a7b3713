''' <summary>
''' Orders TreeNode objects by their text. Spaces are removed, the text is split on "/", and the
''' parts are compared pairwise with AlphanumericComparer, so digit runs sort as numbers. The first
''' unequal part decides the order.
''' </summary>
Public Class NodeSorter
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim tx As TreeNode = CType(x, TreeNode)
        Dim ty As TreeNode = CType(y, TreeNode)
        If String.IsNullOrEmpty(tx.Text.ToString()) Or String.IsNullOrEmpty(ty.Text.ToString()) Then Return 0
        Dim matxArray() As String = CType(x, TreeNode).Text.ToString.Replace(" ", "").Split("/")
        Dim matyArray() As String = CType(y, TreeNode).Text.ToString.Replace(" ", "").Split("/")
        ' The prefix is capped at ten characters. For example, "Alpha" against "Alphabet" gives
        ' minLen 5, and they compare as equal.
        Dim CodeLenX As Int16 = IIf(tx.Text.ToString.Trim.Length < 10, tx.Text.ToString.Trim.Length, 10)
        Dim CodeLenY As Int16 = IIf(ty.Text.ToString.Trim.Length < 10, ty.Text.ToString.Trim.Length, 10)
        Dim minLen As Int16 = Math.Min(CodeLenX, CodeLenY)
        Dim alnum As AlphanumericComparer = New AlphanumericComparer
        Dim i As Integer

        For i = 0 To Math.Min(matxArray.Length, matyArray.Length) - 1
            ' When x's text has no slash, only the shared prefix is compared, with String.Compare.
            If matxArray.Length <= 1 Then
                Return 1 * String.Compare(tx.Text.ToString.Substring(0, minLen), ty.Text.ToString.Substring(0, minLen))
            End If
            Dim tempComp As Integer = alnum.Compare(matxArray(i), matyArray(i))
            If tempComp <> 0 Then
                Return tempComp
            End If
        Next
        ' Extra trailing parts are ignored, so "A/1" equals "A/1/2".
        Return 0
    End Function

End Class
