' Writes an array of images as pages of one multipage TIFF file. The first image is saved with the
' MultiFrame flag through the encoder whose MIME type is image/tiff. Later images are appended to
' it with SaveAdd as pages, and after the last one a Flush closes the file.
Imports System.Drawing

Namespace Imaging
Public Class SipMultipageTiffCreator

    Public Shared Sub SaveToFile(ByVal imgLst As Image(), ByVal filePath As String)
        Dim bmp As Bitmap = Nothing
        Dim tiffEncoder As System.Drawing.Imaging.ImageCodecInfo = Nothing

        ' Now, encode it into in a new image
        Dim param As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.SaveFlag
        Dim encoderParams As System.Drawing.Imaging.EncoderParameters = New System.Drawing.Imaging.EncoderParameters(1)


        Dim iCount As Integer = 0

        For Each ICI As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
            If (ICI.MimeType = "image/tiff") Then tiffEncoder = ICI
        Next

        ' Each element must be a Bitmap, since CType throws otherwise. An empty array writes
        ' nothing, and a single image is saved and then flushed at once.
        For Each Img As Image In imgLst

            If (iCount = 0) Then
                encoderParams.Param(0) = New System.Drawing.Imaging.EncoderParameter(param, System.Drawing.Imaging.EncoderValue.MultiFrame)
                bmp = CType(Img, Bitmap)
                bmp.Save(filePath, tiffEncoder, encoderParams)
            Else
                encoderParams.Param(0) = New System.Drawing.Imaging.EncoderParameter(param, System.Drawing.Imaging.EncoderValue.FrameDimensionPage)
                Dim ibBtmp As Bitmap = CType(Img, Bitmap)
                bmp.SaveAdd(ibBtmp, encoderParams)
            End If

            If (iCount = imgLst.Length - 1) Then
                encoderParams.Param(0) = New System.Drawing.Imaging.EncoderParameter(param, System.Drawing.Imaging.EncoderValue.Flush)
                bmp.SaveAdd(encoderParams)
            End If
            iCount += 1
        Next
    End Sub

End Class
End Namespace
