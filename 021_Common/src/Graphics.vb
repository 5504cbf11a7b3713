' Converts packed OLE colour values to Color, redraws images into new bitmaps with high-quality
' settings, and turns images into PNG bytes or Base64 text and back. The thumbnail overloads all
' end in the sized CreateThumbnail. The Base64 and file helpers sit on the byte converters; they
' catch failures, report them through ErrorReporting and return an empty string, Nothing or False.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports Common.Diagnostics

Namespace Imaging
Public Class Graphics

#Region "Colors"

    ''' <summary>
    ''' Red is the lowest byte, green the next and blue the third; higher bits are ignored. Example:
    ''' &amp;H332211 gives r=&amp;H11, g=&amp;H22, b=&amp;H33.
    ''' </summary>
    Public Shared Sub OleToRgb(ByVal inOLE As Long, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)
        r = inOLE And &HFF&
        g = (inOLE And &HFF00&) \ &H100&
        b = (inOLE And &HFF0000) \ &H10000
    End Sub

    Public Shared Function OleToColor(ByVal inOle As Long) As Color
        Dim r As Integer = 0
        Dim g As Integer = 0
        Dim b As Integer = 0
        OleToRgb(inOle, r, g, b)
        Return Color.FromArgb(r, g, b)
    End Function

#End Region

#Region "Thumbnail"

    Public Shared Function CreateThumbnail(ByVal iImg As Image) As Image
        Return CreateThumbnail(iImg, iImg.Width, iImg.Height)
    End Function


    Public Shared Function CreateThumbnail(ByVal iImg As Image, ByVal w As Integer, ByVal h As Integer) As Image
        Dim bm As New Bitmap(w, h)
        Using gr As Drawing.Graphics = Drawing.Graphics.FromImage(bm)
            gr.InterpolationMode = InterpolationMode.HighQualityBicubic
            gr.SmoothingMode = SmoothingMode.HighQuality
            gr.PixelOffsetMode = PixelOffsetMode.HighQuality
            gr.CompositingQuality = CompositingQuality.HighQuality

            ' Stretches the whole source to w by h without keeping the aspect ratio; the new
            ' bitmap belongs to the caller.
            gr.DrawImage(iImg, New Rectangle(0, 0, w, h))
        End Using

        Return bm
    End Function

    Public Shared Function CreateValidThumbnail(ByVal iImg As Image, ByVal maxSize As Integer) As Image
        Dim ratio As Double = 1
        Dim w As Integer = 1
        Dim h As Integer = 1

        ' The longer side becomes maxSize and the other side shrinks by the same ratio. Example:
        ' 800x600 with maxSize 200 gives ratio 4, so the result is 200x150; square images take the
        ' Else branch.
        If (iImg.Width > iImg.Height) Then
            ratio = iImg.Width / maxSize
            w = maxSize
            h = CDbl(iImg.Height) / ratio
        Else
            ratio = iImg.Height / maxSize
            w = CDbl(iImg.Width) / ratio
            h = maxSize
        End If

        Return CreateThumbnail(iImg, w, h)
    End Function

#End Region

#Region "Convertor"

    Public Shared Function ImageToBase64(ByVal img As Image) As String
        Try
            If (img Is Nothing) Then Return ""

            Return Convert.ToBase64String(ImageToByte(img))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    Public Shared Function ImageFromBase64(ByVal imgStr As String) As Image
        Dim rImg As Image = Nothing
        Try
            ' An empty string returns Nothing without a report; a Nothing string fails on Length
            ' and is reported.
            If (imgStr.Length > 0) Then
                rImg = ImageFromByte(Convert.FromBase64CharArray(imgStr.ToCharArray, 0, imgStr.Length))
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            rImg = Nothing
        End Try

        Return rImg
    End Function

    Public Shared Function ImageToByte(ByVal img As Image) As Byte()
        If (img Is Nothing) Then Return Nothing

        Dim ms As New IO.MemoryStream
        img.Save(ms, ImageFormat.Png)

        Return ms.ToArray
    End Function

    Public Shared Function ImageFromByte(ByVal b As Byte()) As Image
        Try
            ' The stream stays open because GDI+ reads from it for the image's lifetime.
            Return Image.FromStream(New IO.MemoryStream(b), True, False)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function GetImageFromFile(ByVal fName As String, ByRef outImg As Image) As Boolean
        Try
            ' A decode failure is reported inside ImageFromByte and returns False with no message
            ' box; on any failure outImg is left unchanged.
            Dim img As Image = ImageFromByte(System.IO.File.ReadAllBytes(fName))
            If (img Is Nothing) Then Return False

            outImg = img
            Return True
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

#End Region

End Class

End Namespace
