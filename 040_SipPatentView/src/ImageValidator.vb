' Rejects a decoded page whose horizontal centre row is almost entirely black; Validate is simply
' the negation of IsBlackPage.
Imports IxsaLix.Diagnostics

Public Class ImageValidator

    ''' <summary>
    ''' Return true if valid.
    ''' </summary>
    Public Shared Function Validate(ByVal bmp As Bitmap) As Boolean
        Return Not IsBlackPage(bmp)
    End Function

    Private Shared Function IsBlackPage(ByVal bmp As Bitmap) As Boolean
        Try
            Dim hCenter As Int32 = CType(bmp.Height / 2, Integer)
            Dim nBlackPixel As Int32 = 0
            Dim center As Int32 = 0
            Dim pix As Color

            For x As Int32 = 1 To bmp.Width - 1
                pix = bmp.GetPixel(x, hCenter)
                ' A pixel counts as black when R, G and B are all below 20. With a width of 50 and
                ' 46 such pixels, the share is 92, which exceeds 90, so the page is black. Any
                ' exception counts as not black, so the page is accepted.
                If pix.R < 20 And pix.G < 20 And pix.B < 20 Then nBlackPixel += 1
            Next
            center = CType(nBlackPixel / bmp.Width * 100, Integer)

            Return center > 90
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

End Class
