' Moves decoded patent page images and download-progress states onto the UI thread of WinForms
' controls. Each public entry point wraps a private INV_/INVOKE_ worker in Control.Invoke, so the
' worker runs synchronously on the control's own thread. Raw page bytes are decoded on the
' caller's thread. Unless the view handler reports that the page was already reloaded, each page
' is then checked by ImageValidator. A page that fails decoding or validation is replaced by a
' blank white placeholder. Page additions are dropped once the sender's ID differs from
' Glob.ViewHandlerID, so pages from a superseded view never reach the current one.
Imports IxsaLix.Controls
Imports System.Windows.Forms
Imports GlobMain
Imports IxsaLix.Diagnostics

Public Class ImageControlHandler

    Public Shared Sub SetImagePage(ByVal ctrl As Control, ByVal i As ImageChangeValue, vh As ViewHandler)
        ' The already-decoded ImageObject wins. The raw Image bytes are used only when it is
        ' Nothing, and those bytes may be Nothing too, which yields a blank page.
        If Not i.ImageObject Is Nothing Then
            SetImagePage(ctrl, i.ImageObject, i.Page, i.PageCount, vh)
        Else
            SetImagePage(ctrl, i.Image, i.Page, i.PageCount, vh)
        End If
    End Sub

    ''' <summary>
    ''' Decoding happens before Invoke, so the UI thread only inserts the finished Image. Any
    ''' exception, including one thrown by Invoke itself, is reported rather than passed to the
    ''' caller.
    ''' </summary>
    Public Shared Sub SetImagePage(ByVal ctrl As Control, ByVal img As Byte(), page As Int32, pageCount As Int32, vh As ViewHandler)
        Try
            Dim pageImage As Image = CreateImage(img, page, vh)
            ctrl.Invoke(New MethodInvoker(Sub() INV_SetImagePage(ctrl, page, pageCount, pageImage, vh.ID)))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Shared Sub SetImagePage(ByVal ctrl As Control, ByVal img As Image, page As Int32, pageCount As Int32, vh As ViewHandler)
        Try
            ctrl.Invoke(New MethodInvoker(Sub() INV_SetImagePage(ctrl, page, pageCount, img, vh.ID)))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Missing bytes give a placeholder instead of an exception, so every page slot still receives
    ''' an image.
    ''' </summary>
    Private Shared Function CreateImage(ByVal img As Byte(), page As Int32, vh As ViewHandler) As Image
        If img Is Nothing Then
            Return CreateEmptyPage()
        Else
            Return ImageFromByte(img, page, vh)
        End If
    End Function

    ''' <summary>
    ''' Any decoding exception also ends in a blank placeholder, but without a reload request and
    ''' without error reporting.
    ''' </summary>
    Private Shared Function ImageFromByte(ByVal img As Byte(), page As Int32, vh As ViewHandler) As Image
        Try
            Dim imgToRet As Bitmap = Bitmap.FromStream(New IO.MemoryStream(img))
            Dim isValid As Boolean = False
            ' A page that has already been reloaded is accepted without validation, so a page that
            ' really is dark cannot trigger reload after reload.
            If vh.ReloadPageDone(page) Then
                isValid = True
            Else
                isValid = ImageValidator.Validate(imgToRet)
            End If
            If isValid Then
                Return imgToRet
            Else
                ' The rejected bitmap is disposed before its replacement is returned. A reload is
                ' requested only for page numbers above 0.
                imgToRet.Dispose()
                If page > 0 Then vh.ReloadBlackPage(page)
                Return CreateEmptyPage()
            End If
        Catch ex As Exception
            Return CreateEmptyPage()
        End Try
    End Function

    Private Shared Function CreateEmptyPage() As Image
        Dim imgToRet As New Bitmap(59, 79)
        ' Filling with white makes the placeholder show as a plain white page rather than the
        ' bitmap's initial pixels.
        Dim g As Graphics = Graphics.FromImage(imgToRet)
        g.Clear(Color.White)
        g.Dispose()
        Return imgToRet
    End Function

    ''' <summary>
    ''' The control is taken as Object so one worker serves both MultipageImage and MosaicView. Any
    ''' other control type is silently ignored, apart from the DoEvents call.
    ''' </summary>
    Private Shared Sub INV_SetImagePage(ByVal ctrl As Object, page As Int32, pageCount As Int32, img As Image, senderId As Int32)
        If senderId <> Glob.ViewHandlerID Then Return ' Not busy with this patent
        If TypeOf ctrl Is MultipageImage Then
            Dim imgCtrl As MultipageImage = ctrl
            ' A pageCount of -1 means the count is not known, and TotalImageCount keeps its
            ' current value.
            If pageCount > -1 Then imgCtrl.TotalImageCount = pageCount
            imgCtrl.Images.Add(page, img)
            ' Only the arrival of page 1 moves the position to the first image, so later pages
            ' arriving do not make the view jump.
            If page = 1 Then imgCtrl.SetActImagePosition(1, False)
        ElseIf TypeOf ctrl Is MosaicView Then
            With DirectCast(ctrl, MosaicView)
                .Images.Add(page, img)
            End With
            If page = 1 Then CType(ctrl, MosaicView).SetActImagePosition(1, False)
        End If
        ' Lets pending window messages such as repaints be processed, so each page can show before
        ' Invoke returns to the loading thread.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' pdfButton is late-bound, so Invoke and Image are resolved at run time and only fail there if
    ''' the object lacks them.
    ''' </summary>
    Public Shared Sub SetPDFEnabled(ByVal pdfButton As Object, ByVal act As Integer)
        pdfButton.Invoke(New MethodInvoker(Sub() INV_SetPDFEnabled(pdfButton, act)))
    End Sub

    Private Shared Sub INV_SetPDFEnabled(ByVal pdfButton As Object, ByVal act As Integer)
        ' States 1 and 2 both show the coloured icon and state 3 shows the grey one; any other
        ' value leaves the button image unchanged.
        If act = 1 Then
            pdfButton.Image = My.Resources.PDF_20
        ElseIf act = 2 Then
            pdfButton.Image = My.Resources.PDF_20
        ElseIf act = 3 Then
            pdfButton.Image = My.Resources.PDF_20_Gray
        End If
    End Sub

    Public Shared Sub ClearImageProgress(ByVal prgBar As SipProgressBar)
        CType(prgBar, Control).Invoke(New MethodInvoker(Sub() INV_ClearImageProgress(prgBar)))
    End Sub

    Private Shared Sub INV_ClearImageProgress(ByVal prgBar As SipProgressBar)
        prgBar.RedPercent = 0
        prgBar.GreenPercent = 0
        prgBar.GrayPercent = 0
        prgBar.Text = Glob(DocRes2.NotLoaded)
    End Sub

    Public Shared Sub SetProg(ByVal prgBar As SipProgressBar, p As ProgressValue)
        SetProg(prgBar, p.Value, p.Max, p.IsFailedOrCancelled)
    End Sub

    Public Shared Sub SetProg(ByVal prgBar As SipProgressBar, val As Int32, max As Int32, isFailedOrCancelled As Boolean)
        CType(prgBar, Control).Invoke(New MethodInvoker(Sub() INVOKE_SetProg(prgBar, val, max, isFailedOrCancelled)))
    End Sub

    Private Shared Sub INVOKE_SetProg(ByVal prgBar As SipProgressBar, val As Int32, max As Int32, isFailedOrCancelled As Boolean)
        Try
            ' Only the green and red shares are zeroed on this path; the grey share keeps its
            ' earlier value beside the failure text.
            If isFailedOrCancelled Then
                prgBar.GreenPercent = 0
                prgBar.RedPercent = 0
                prgBar.Text = Glob(DocRes2.FailedOrCancelled)
            Else
                prgBar.RedPercent = 0
                prgBar.GreenPercent = 0
                prgBar.GrayPercent = 0
                prgBar.Text = val.ToString + "/" + max.ToString
                ' With val 3 and max 12, the text is "3/12" and grey becomes CInt(25.0) = 25. With
                ' val 1 and max 8, 12.5 rounds to even, giving 12. A max of 0 skips the division
                ' and leaves grey at 0.
                If max > 0 Then prgBar.GrayPercent = CInt(val / max * 100)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Public Shared Sub SetImageAvailable(ByVal prgBar As SipProgressBar, isAvailable As Boolean)
        CType(prgBar, Control).Invoke(New MethodInvoker(Sub() INV_SetImageAvailable(prgBar, isAvailable)))
    End Sub

    Private Shared Sub INV_SetImageAvailable(ByVal prgBar As SipProgressBar, isAvailable As Boolean)
        prgBar.RedPercent = 0
        prgBar.GreenPercent = 0
        prgBar.GrayPercent = 0
        If isAvailable Then
            prgBar.Text = Glob(DocRes2.DownloadAvailable)
        Else
            prgBar.Text = Glob(DocRes2.DownloadNotAvailable)
        End If
    End Sub

    Public Shared Sub ClearMultipageImage(ByVal picImage As MultipageImage)
        CType(picImage, Control).Invoke(New MethodInvoker(Sub() INV_ClearMultipageImage(picImage)))
    End Sub

    Private Shared Sub INV_ClearMultipageImage(ByVal picImage As MultipageImage)
        ' Locking on the control object serialises clearing with other code that locks the same
        ' instance. The -1 marks the total as unknown, matching the pageCount > -1 test above.
        SyncLock picImage
            picImage.TotalImageCount = -1
            picImage.Images.Clear()
        End SyncLock
    End Sub

End Class
