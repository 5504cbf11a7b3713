' Finds bounding rectangles of horizontal bands of set cells in a boolean grid indexed (x, y).
' Consecutive rows that contain any True cell form one band, and each band yields one rectangle
' spanning its leftmost to rightmost set column. A row with no set cell closes the open band.
Imports System.Drawing

Namespace Imaging
Public Class ImageFinder

    Public Shared Function Find(ByVal clrLst As Boolean(,), ByVal w As Integer, ByVal h As Integer) As Rectangle()
        Dim allRects As New List(Of Rectangle)

        Dim rectT As Integer = -1
        Dim rectB As Integer = -1

        Dim rectL As Integer = -1
        Dim rectR As Integer = -1

        For i As Integer = 0 To h - 1
            Dim tL As Integer = -1
            Dim tR As Integer = -1
            For j As Integer = 0 To w - 1
                If (clrLst(j, i)) Then
                    If (tL = -1) Then tL = j
                    If (j > tR) Then tR = j
                End If
            Next 'For j As Integer = 0 To w - 1

            If (tL > -1 And tR > -1) Then
                If (rectT = -1) Then rectT = i
                If (i > rectB) Then rectB = i

                If ((rectL > tL) Or (rectL = -1)) Then rectL = tL
                If (rectR < tR) Then rectR = tR
            ElseIf (rectT > -1) Then
                ' Example: rows 2 to 4 with set columns between 3 and 7 give Rectangle(3, 2, 5,
                ' 3).
                allRects.Add(New Rectangle(rectL, rectT, rectR - rectL + 1, rectB - rectT + 1))
                rectT = -1
                rectB = -1

                rectL = -1
                rectR = -1
            End If 'If (tL > -1 And tR > -1) Then
        Next 'For i As Integer = 0 To h - 1

        ' Flushes a band that reaches the last row, since no empty row closed it.
        If (rectT > -1) Then
            allRects.Add(New Rectangle(rectL, rectT, rectR - rectL + 1, rectB - rectT + 1))
        End If

        Return allRects.ToArray()
    End Function

End Class
End Namespace
