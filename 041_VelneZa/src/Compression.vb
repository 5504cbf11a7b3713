Imports System.IO.Compression
Imports System.IO
Imports System.Text

Public Class Compression
    ''' <summary>
    ''' Compress a string and return it as a base64 encoded string.
    ''' </summary>
    ''' <param name="text">String to compress</param>
    ''' <returns>base64 encoded compressed string</returns>
    ''' <remarks>Gzip compression is used. The first four bytes contain the length of 
    ''' the input string</remarks>
    Public Shared Function Compress(ByVal text As String) As String

        If [String].IsNullOrEmpty(text) Then
            Return ""
        End If

        Dim inputBytes As Byte() = Encoding.UTF8.GetBytes(text)
        Dim memoryStream As New MemoryStream()
        ' leaveOpen is True so memoryStream can still be read once the gzip stream is disposed,
        ' and disposal is what writes the final gzip block, so reading must follow End Using.
        Using gZipStream As New GZipStream(memoryStream, CompressionMode.Compress, True)
            gZipStream.Write(inputBytes, 0, inputBytes.Length)
        End Using

        memoryStream.Position = 0

        ' VB array bounds are upper indexes, so Length - 1 allocates exactly Length bytes.
        Dim compressedData As Byte() = New Byte(CInt(memoryStream.Length - 1)) {}
        memoryStream.Read(compressedData, 0, compressedData.Length)

        Dim gZipBuffer As Byte() = New Byte(compressedData.Length + 3) {}
        Buffer.BlockCopy(compressedData, 0, gZipBuffer, 4, compressedData.Length)
        ' The count is in bytes, not characters: "äb" is stored as 3.
        Buffer.BlockCopy(BitConverter.GetBytes(inputBytes.Length), 0, gZipBuffer, 0, 4)
        memoryStream.Dispose()
        Return Convert.ToBase64String(gZipBuffer)
    End Function

    ''' <summary>
    ''' Uncompress a compressed string encoded in base64.
    ''' </summary>
    ''' <param name="compressedText">base64 encoded compressed string created using the 
    ''' Compress(string text) method in this class.</param>
    ''' <returns>Uncompressed string</returns>
    Public Shared Function Decompress(ByVal compressedText As String) As String

        ' Null or empty input gives "", the same value Compress returns for empty text.
        If [String].IsNullOrEmpty(compressedText) Then
            Return ""
        End If

        Dim gZipBuffer As Byte() = Convert.FromBase64String(compressedText)
        Using memoryStream As New MemoryStream()
            ' The stored byte count sizes the output buffer. Input not made by Compress can throw
            ' a FormatException here or give a wrong size.
            Dim dataLength As Integer = BitConverter.ToInt32(gZipBuffer, 0)

            memoryStream.Write(gZipBuffer, 4, gZipBuffer.Length - 4)


            Dim outputBytes As Byte() = New Byte(dataLength - 1) {}
            memoryStream.Position = 0
            Using gZipStream As New GZipStream(memoryStream, CompressionMode.Decompress)
                Dim totalRead As Integer = 0
                Do While totalRead < outputBytes.Length
                    Dim bytesRead As Integer = gZipStream.Read(outputBytes, totalRead, outputBytes.Length - totalRead)
                    If bytesRead = 0 Then Exit Do
                    totalRead += bytesRead
                Loop
            End Using
            memoryStream.Close()
            memoryStream.Dispose()
            Return Encoding.UTF8.GetString(outputBytes)
        End Using
    End Function
End Class
