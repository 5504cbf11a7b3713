Namespace Tools

    ''' <summary>
    ''' Byte-array helpers for reading raw file data such as PDF: one byte is one character.
    ''' </summary>
    Public Class ByteTools

        ''' <summary>Position of the first occurrence of pattern from startPos on, or -1.</summary>
        Public Shared Function IndexOf(ByVal bytes() As Byte, ByVal pattern() As Byte, ByVal startPos As Integer) As Integer
            If startPos < 0 Then startPos = 0
            For i As Integer = startPos To bytes.Length - pattern.Length
                Dim j As Integer = 0
                While j < pattern.Length AndAlso bytes(i + j) = pattern(j)
                    j += 1
                End While
                If j = pattern.Length Then Return i
            Next
            Return -1
        End Function

        ''' <summary>String to bytes, one byte per character.</summary>
        Public Shared Function StoBA(ByVal s As String) As Byte()
            Return System.Text.Encoding.GetEncoding(28591).GetBytes(s)
        End Function

        Public Overloads Shared Function ToString(ByVal bytes() As Byte) As String
            Return System.Text.Encoding.GetEncoding(28591).GetString(bytes)
        End Function

        ''' <summary>Drops white-space bytes (space, tab, CR, LF) at both ends.</summary>
        Public Shared Function Trim(ByVal bytes() As Byte) As Byte()
            Dim first As Integer = 0
            Dim last As Integer = bytes.Length - 1
            While first <= last AndAlso IsSpace(bytes(first))
                first += 1
            End While
            While last >= first AndAlso IsSpace(bytes(last))
                last -= 1
            End While
            Dim result(last - first) As Byte
            Array.Copy(bytes, first, result, 0, last - first + 1)
            Return result
        End Function

        Private Shared Function IsSpace(ByVal b As Byte) As Boolean
            Return b = 32 OrElse b = 9 OrElse b = 13 OrElse b = 10
        End Function

        ''' <summary>Reads the stream to its end.</summary>
        Public Shared Function FromStream(ByVal inStream As IO.Stream) As Byte()
            Using ms As New IO.MemoryStream()
                inStream.CopyTo(ms)
                Return ms.ToArray()
            End Using
        End Function
    End Class

End Namespace
