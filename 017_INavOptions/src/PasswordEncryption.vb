''' <summary>
''' Provides functions to encrypt and decrypt passwords...
''' </summary>
Public Class PasswordEncryption

    ''' <summary>
    ''' Encrypts using a single-digit random number per character
    ''' </summary>
    ''' <param name="inString">The text to be encrypted</param>
    ''' <returns>Encrypted text </returns>
    ''' <remarks>For use in Password protection...</remarks>
    Public Shared Function Encrypt(ByVal inString As String) As String

        ' // single-digit random number
        Dim random As New System.Random()
        Dim charArray() As Char = inString.ToCharArray()
        Dim overChar As Char
        Dim arrayRnd As Long = 0
        Dim sBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()

        For Index As Integer = 0 To charArray.Length - 1
            overChar = charArray(Index)
            arrayRnd = random.Next(1, CInt(GetRandom()))
            overChar = Convert.ToChar(CInt(Convert.ToInt32(overChar) - arrayRnd))
            sBuilder.Append(overChar.ToString + arrayRnd.ToString)
        Next
        Return sBuilder.ToString()
    End Function

    ''' <summary>
    ''' Does the opposite of Encrypt
    ''' </summary>
    ''' <remarks>For use in Password protection...</remarks>
    Public Shared Function Decrypt(ByVal inString As String) As String

        Dim charArray() As Char = inString.ToCharArray()
        Dim overChar As Char
        Dim preChar As Char
        Dim isChar As Boolean = True
        Dim sBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()

        For Index As Integer = 0 To charArray.Length - 1
            overChar = charArray(Index)
            If isChar Then
                isChar = False
                preChar = overChar
            Else
                isChar = True
                overChar = Convert.ToChar(Convert.ToInt32(preChar) + Convert.ToInt32(overChar.ToString))
                sBuilder.Append(overChar)
            End If
        Next
        Return sBuilder.ToString()
    End Function

    Private Shared Function GetRandom() As Long
        Dim handLong As Integer = DateTime.Now.Second
        If handLong > 9 Then
            handLong = Convert.ToInt32(handLong.ToString.Substring(1))
            If handLong = 0 Then
                handLong = Convert.ToInt32(handLong.ToString.Substring(0, 1))
            End If
        End If
        If handLong < 2 Then
            handLong = 7
        End If
        Return handLong
    End Function

End Class
