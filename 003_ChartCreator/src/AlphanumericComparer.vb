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
        ' in each digit buffer.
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

        ' We'll collect the digits in each string
        ' in these arrays.
        Dim xStr As Char() = New Char(xLen) {}
        Dim yStr As Char() = New Char(yLen) {}

        ' Only digits are kept, so when both hold digits the letters are ignored: "B2" sorts
        ' before "A10" because 2 < 10, and "A12" equals "B12".
        While xPos < xLen
            If Char.IsDigit(x.ToString()(xPos)) Then
                xStr(xIndex) = x.ToString()(xPos)
                xIndex += 1
            End If
            xPos += 1
        End While

        While yPos < yLen
            If Char.IsDigit(y.ToString()(yPos)) Then
                yStr(yIndex) = y.ToString()(yPos)
                yIndex += 1
            End If
            yPos += 1
        End While

        ' If both strings hold digits, compare the
        ' collected digits as numbers, not as strings.
        Dim strXTemp As String = New String(xStr)
        Dim strYTemp As String = New String(yStr)

        Dim count As Int16
        ' A buffer's first slot holds a digit only when its string had one; otherwise both buffers
        ' are compared as text.
        If Char.IsDigit(xStr(0)) And Char.IsDigit(yStr(0)) Then
            Dim xInt, yInt As Int32

            ' Digit runs of any length are compared by length, then digit by digit.
            Dim xDigits As String = New String(xStr, 0, xIndex).TrimStart("0"c)
            Dim yDigits As String = New String(yStr, 0, yIndex).TrimStart("0"c)
            count = xDigits.Length.CompareTo(yDigits.Length)
            If count = 0 Then count = String.CompareOrdinal(xDigits, yDigits)
        ElseIf xIndex = 0 And yIndex = 0 Then
            count = x.ToString().CompareTo(y.ToString())
        Else
            count = strXTemp.CompareTo(strYTemp)
        End If

        If count <> 0 Then ' Not equal
            Return count
        End If

        Return 0
    End Function

#End Region

End Class
