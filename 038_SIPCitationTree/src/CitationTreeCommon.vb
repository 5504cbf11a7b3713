' Helpers for the citation tree: random opaque colours, a colour distance test over an assignee
' list, pulling a bracketed id out of label text, turning an eight-digit number into a Date, and
' RGB hex formatting. The functions share no state; ColorToHexString is shared and uses the static
' digit table.
Imports System.Drawing
Imports LngSelect

Public Class CitationTreeCommon
    Private Shared hexDigits() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, _
                                          "6"c, "7"c, "8"c, "9"c, _
                                          "A"c, "B"c, "C"c, "D"c, "E"c, "F"c}

    Public Function randColor() As Color
        Dim cRed, cBlue, cGreen As Integer
        Dim color As Color

        ' Randomize reseeds from the timer before each draw; Int(254 * Rnd()) yields 0 to 253.
        Randomize()
        cRed = Int((254 * Rnd()) + 0)
        Randomize()
        cBlue = Int((254 * Rnd()) + 0)
        Randomize()
        cGreen = Int((254 * Rnd()) + 0)

        ' Alpha 255 makes the colour fully opaque.
        color = color.FromArgb(255, cRed, cBlue, cGreen)

        Return color
    End Function

    Public Function CheckIfGoodColor(ByVal Color As Color, ByVal assLst As List(Of Assignees)) As Boolean
        Dim chkColor As New Color
        For Each item As Assignees In assLst
            ' Sum of absolute channel differences; a sum under 140 on any pass rejects the colour,
            ' and an empty list accepts it.
            If Math.Abs(CLng(chkColor.R) - CLng(Color.R)) + Math.Abs(CLng(chkColor.G) - CLng(Color.G)) + Math.Abs(CLng(chkColor.B) - CLng(Color.B)) < 140 Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the text between the first "(" after srchVal and the next ")", so "Box A (12)" with
    ''' "Box A" gives "12"; returns an empty string if any of the three is missing.
    ''' </summary>
    Public Function boxIdParser(ByVal text As String, ByVal srchVal As String) As String
        Dim startIndex As Integer = text.IndexOf(srchVal)
        If startIndex = -1 Then
            Return ""
        End If
        startIndex = text.IndexOf("(", startIndex)
        If startIndex = -1 Then
            Return ""
        End If
        Dim endIndex As Integer = text.IndexOf(")", startIndex)

        If endIndex = -1 Then
            Return ""
        End If

        Return text.Substring(startIndex + 1, endIndex - startIndex - 1)
    End Function

    Public Function Number2Date(ByVal Number As Long) As Date
        Dim strNumber As String = Number.ToString()
        Dim Year, Month, Day As Integer

        ' Expects digits laid out as year (0-3), month (4-5), day (6-7), converted implicitly to
        ' Integer; fewer than eight digits makes Substring throw.
        Month = strNumber.Substring(4, 2)
        Day = strNumber.Substring(6, 2)
        Year = strNumber.Substring(0, 4)

        Return New Date(Year, Month, Day)
    End Function

    Public Shared Function ColorToHexString(ByVal color As Drawing.Color) As String
        Dim bytes() As Byte = New Byte() {color.R, color.G, color.B}
        Dim chars(0 To bytes.Length * 2 - 1) As Char

        For i As Integer = 0 To bytes.Length - 1
            Dim b As Integer = bytes(i)
            ' High nibble first, so R=255, G=16, B=0 gives "FF1000"; alpha is dropped.
            chars(i * 2) = hexDigits(b >> 4)
            chars(i * 2 + 1) = hexDigits(b And &HF)
        Next i

        Return New String(chars)
    End Function
End Class
