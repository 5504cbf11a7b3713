' Works on images by saving the bitmap into an in-memory BMP file and reading the bytes directly.
' GetPixelArray and GetBooleanArray walk the pixel data from the last byte back to the data
' offset, four bytes per pixel, and record pixels whose red, green and blue are all below 255.
' ReplaceColor rewrites matching pixels in the bytes and decodes them into a new Bitmap.
' GetBinaryValue reads header integers from the same array.
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging

Namespace Imaging
    Public Class BitmapDecoder

        Public Shared Function GetPixelArray(bmp As Bitmap) As Integer(,,)
            Dim Pixel(bmp.Width, bmp.Height, 3) As Integer

            Dim b() As Byte = BitmapToByte(bmp)

            ' Offset 10 of a BMP file header holds, as a 32-bit integer, where the pixel data
            ' starts; the loop stops there.
            Dim start As Integer = GetBinaryValue(b, 10, 4)
            Dim width As Integer = GetBinaryValue(b, 22, 4)


            Dim x As Integer = bmp.Width - 1
            Dim y As Integer = 0

            ' In each four-byte group the highest byte is read as alpha and the three below it as
            ' red, green and blue. x runs from the rightmost column down to 0, then wraps as y
            ' grows: with a width of 3 the positions go (2,0), (1,0), (0,0), (2,1).
            For i = b.Length - 1 To start Step -4
                Dim A As Integer = b(i)
                Dim R As Integer = b(i - 1)
                Dim G As Integer = b(i - 2)
                Dim Blue As Integer = b(i - 3)

                ' Any channel at 255 leaves the entry at 0; a pixel with red 255, green 10 and
                ' blue 10 is skipped, and so is white.
                If R < 255 And G < 255 And Blue < 255 Then
                    Pixel(x, y, 0) = A
                    Pixel(x, y, 1) = R
                    Pixel(x, y, 2) = G
                    Pixel(x, y, 3) = Blue
                End If

                x -= 1
                If x = -1 Then
                    x = bmp.Width - 1
                    y += 1
                End If

            Next

            Return Pixel
        End Function

        Public Shared Function GetBooleanArray(bmp As Bitmap) As Boolean(,)
            Dim Pixel(bmp.Width, bmp.Height) As Boolean

            Dim b() As Byte = BitmapToByte(bmp)

            Dim start As Integer = GetBinaryValue(b, 10, 4)
            Dim width As Integer = GetBinaryValue(b, 22, 4)


            Dim x As Integer = bmp.Width - 1
            Dim y As Integer = 0

            For i = b.Length - 1 To start Step -4
                Dim A As Integer = b(i)
                Dim R As Integer = b(i - 1)
                Dim G As Integer = b(i - 2)
                Dim Blue As Integer = b(i - 3)

                ' Only pixels with all three colour channels below 255 become True; the rest keep
                ' the default False.
                If R < 255 And G < 255 And Blue < 255 Then
                    Pixel(x, y) = True
                End If

                x -= 1
                If x = -1 Then
                    x = bmp.Width - 1
                    y += 1
                End If

            Next

            Return Pixel
        End Function

        Public Shared Function ReplaceColor(bmp As Bitmap, src As Color, newClr As Color) As Bitmap
            Dim Pixel(bmp.Width, bmp.Height) As Boolean

            Dim b() As Byte = BitmapToByte(bmp)

            Dim start As Integer = GetBinaryValue(b, 10, 4)
            Dim width As Integer = GetBinaryValue(b, 22, 4)


            Dim x As Integer = bmp.Width - 1
            Dim y As Integer = 0

            For i = b.Length - 1 To start Step -4
                Dim A As Integer = b(i)
                Dim R As Integer = b(i - 1)
                Dim G As Integer = b(i - 2)
                Dim Blue As Integer = b(i - 3)

                ' Every pixel whose red, green and blue equal those of the source colour is
                ' replaced.
                If R = src.R And G = src.G And Blue = src.B Then
                    R = newClr.R
                    G = newClr.G
                    Blue = newClr.B

                    b((i - 1)) = R
                    b((i - 2)) = G
                    b((i - 3)) = Blue
                End If

                x -= 1
                If x = -1 Then
                    x = bmp.Width - 1
                    y += 1
                End If

            Next

            ' The edited bytes are still a complete BMP file with headers, so FromStream can
            ' decode them; the input bitmap is not changed.
            Return System.Drawing.Bitmap.FromStream((New System.IO.MemoryStream(b)))
        End Function

        Private Shared Function GetBinaryValue(b As Byte(), start As Integer, length As Integer) As Integer
            ' VB sizes the array by its upper bound, so it has length + 1 zero-filled elements;
            ' ToInt32 uses the first four in the machine's byte order.
            Dim newArr(length) As Byte

            Array.Copy(b, start, newArr, 0, length)

            Return BitConverter.ToInt32(newArr, 0)
        End Function

        Public Shared Function BitmapToByte(bmp As Bitmap) As Byte()
            Dim memStr As New System.IO.MemoryStream()

            ' The array holds the whole BMP file, headers first, which is why the other methods
            ' read fixed offsets into it.
            bmp.Save(memStr, ImageFormat.Bmp)
            Return memStr.ToArray
        End Function
    End Class
End Namespace
