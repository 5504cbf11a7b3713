''' <summary>
''' Implements an IComparer to sort a list of strings
''' so that their numerical values are treated as numbers.
''' </summary>
''' <remarks></remarks>
Public Class AlphanumericComparer
    Implements IComparer

#Region " IComparer Members "

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        ' Get the lengths of both strings.
        Dim xLen As Integer = x.ToString.Length
        Dim yLen As Integer = y.ToString.Length

        ' Keep track of the next free position
        ' in each run buffer.
        Dim xIndex As Integer = 0
        Dim yIndex As Integer = 0

        ' Keep track of the position in each string
        ' we are looking at.
        Dim xPos As Integer = 0
        Dim yPos As Integer = 0

        ' Will hold each string's first character.
        Dim xChar As Char
        Dim yChar As Char

        ' An empty string has no first character, so it is skipped.
        If xLen > 0 Then xChar = x.ToString()(xIndex)
        If yLen > 0 Then yChar = y.ToString()(yIndex)

        ' We'll collect each run of the strings
        ' in these arrays.
        Dim xStr As Char() = New Char(xLen) {}
        Dim yStr As Char() = New Char(yLen) {}

        Dim count As Int16
        ' The strings are compared a run at a time, a run being all digits or all other
        ' characters: "A9" sorts before "A10", and "A12" before "B12".
        While xPos < xLen And yPos < yLen
            xIndex = 0
            yIndex = 0
            Do
                xStr(xIndex) = x.ToString()(xPos)
                xIndex += 1
                xPos += 1
            Loop While xPos < xLen AndAlso Char.IsDigit(x.ToString()(xPos)) = Char.IsDigit(xStr(0))

            Do
                yStr(yIndex) = y.ToString()(yPos)
                yIndex += 1
                yPos += 1
            Loop While yPos < yLen AndAlso Char.IsDigit(y.ToString()(yPos)) = Char.IsDigit(yStr(0))

            ' If both runs are digits, compare them
            ' as numbers, not as strings.
            Dim strXTemp As String = New String(xStr, 0, xIndex)
            Dim strYTemp As String = New String(yStr, 0, yIndex)

            If Char.IsDigit(xStr(0)) And Char.IsDigit(yStr(0)) Then
                Dim xInt, yInt As Int32

                ' Digit runs of any length are compared by length, then digit by digit.
                Dim xDigits As String = strXTemp.TrimStart("0"c)
                Dim yDigits As String = strYTemp.TrimStart("0"c)
                count = xDigits.Length.CompareTo(yDigits.Length)
                If count = 0 Then count = String.CompareOrdinal(xDigits, yDigits)
            Else
                count = strXTemp.CompareTo(strYTemp)
            End If

            If count <> 0 Then ' Not equal
                Return count
            End If
        End While

        ' All runs so far are equal: the shorter string, an empty one too, comes first.
        Return xLen.CompareTo(yLen)
    End Function

#End Region

End Class
