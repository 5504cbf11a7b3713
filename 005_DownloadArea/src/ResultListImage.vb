' Converts images for a result list: Base64 text is decoded into an Image, and images are shrunk
' either to fit a given maximum size or to the imaging library's default thumbnail.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Drawing2D
Imports Common.Imaging.Graphics

Public Class ResultListImage

    Public Shared Function ImageFromBase64(ByVal imgStr As String) As Image

        Dim myImage As Image = Nothing

        Try
            ' An empty string yields Nothing; a Nothing string throws on Length and is caught
            ' below, also yielding Nothing.
            If imgStr.Length > 0 Then
                ' Malformed Base64, or bytes that are not a readable image, throw and end in the
                ' catch, which returns Nothing.
                Dim imgB64 As Byte() = System.Convert.FromBase64CharArray(imgStr.ToCharArray, 0, imgStr.Length)
                If Not imgB64 Is Nothing Then
                    myImage = Image.FromStream(New System.IO.MemoryStream(imgB64))
                End If
            End If
        Catch ex As Exception
            myImage = Nothing
        End Try

        Return myImage
    End Function

    Public Shared Function CreateValidThumbnail(ByVal iImg As Image, ByVal maxSize As Integer) As Image

        Dim ratio As Double = 1
        Dim newWidth As Integer = 1
        Dim newHeight As Integer = 1

        Try
            ' The longer side becomes maxSize while the aspect ratio is kept; for example, 800x600
            ' with maxSize 100 gives a ratio of 8, so 100x75. Square images take the Else branch.
            If iImg.Width > iImg.Height Then
                ratio = iImg.Width / maxSize
                newWidth = maxSize
                newHeight = Convert.ToInt32(iImg.Height / ratio)
            Else
                ratio = iImg.Height / maxSize
                newWidth = Convert.ToInt32(iImg.Width / ratio)
                newHeight = maxSize
            End If

            Return Common.Imaging.Graphics.CreateThumbnail(iImg, newWidth, newHeight)
        Catch ex As Exception
            ' Any exception, such as one from a Nothing image, returns the shared placeholder
            ' image instead of propagating.
            Return MeGlob.Glob1.NoPictureImage
        End Try
    End Function

    Public Shared Function CreateThumbnail(ByVal iImg As Image) As Image

        ' Unlike CreateValidThumbnail, a Nothing input returns Nothing rather than the
        ' placeholder.
        If iImg Is Nothing Then
            Return Nothing
        End If

        Return Common.Imaging.Graphics.CreateThumbnail(iImg)

    End Function
End Class
