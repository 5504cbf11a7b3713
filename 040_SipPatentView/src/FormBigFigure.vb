' Shows a patent's figure pages in the multipage image control `picImage` and keeps it in step
' with the shared view handler. `LoadImages` may put a preview image at slot 0. It then downloads
' each page of the document's figure sections into positions 1 to the figure count and updates the
' progress bar as it goes. Between `AddHandlers` and `RemoveHandlers`, events from the global view
' handler with the matching ID drive the images, progress, clearing and PDF button state. Closing
' only hides the form, and position and rotation changes in the control are raised again as form
' events.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports IxsaLix.Controls
Imports System.Drawing.Imaging

Public Class FormBigFigure
    Inherits IxsaLix.Forms.SipSimpleForm

    Private Sub FormBigFigure_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = Icon.FromHandle(My.Resources.patentView.GetHicon)
        Me.BackColor = Color.White
        Me.picImage.ProgressBar.Visible = True
        Me.picImage.PDFButton.Visible = True
        ' `btnPdf` is declared `WithEvents`, so this assignment is what connects the control's PDF
        ' button to `btnPdf_Click`. Before `Load` it is `Nothing` and no click is handled.
        btnPdf = Me.picImage.PDFButton

    End Sub

    Private Sub FormBigFigure_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancelling the close and hiding the form keeps this instance, its images and its
        ' subscription alive, so it can simply be made visible again.
        e.Cancel = True
        Me.Visible = False
    End Sub

    Public Sub RemoveHandlers()
        RemoveHandler Glob.ViewHandler.ViewEvent, AddressOf ViewHandler_ViewEvent

    End Sub

    ''' <summary>
    ''' Each call adds another subscription, so two calls without a matching `RemoveHandlers` make
    ''' every view event run twice.
    ''' </summary>
    Public Sub AddHandlers()
        AddHandler Glob.ViewHandler.ViewEvent, AddressOf ViewHandler_ViewEvent
    End Sub

#Region "Images kopieren"
    Public Sub LoadImages(ByVal vp As ViewParameter, ByVal actPos As Integer)
        Dim doc As New SipImageDownload.Document(vp.Patent.CC, vp.Patent.DocNo, vp.Patent.KD)
        Me.picImage.ActImagePosition = actPos
        If vp.Image IsNot Nothing Then
            ' The preview is cloned and placed at page 0 with count -1, apart from the numbered
            ' figure pages that follow.
            ImageControlHandler.SetImagePage(Me.picImage, vp.Image.Clone, 0, -1, Glob.ViewHandler)
        End If
        If doc.CheckAvailable Then
            ImageControlHandler.SetImageAvailable(picImage.ProgressBar, True)
            ' The action code is 1 when the document is available and 3 when it is not.
            ImageControlHandler.SetPDFEnabled(Me.picImage.PDFButton, 1)
            Dim cntFig As Integer = doc.ImageInfo.GetFigureCount
            If cntFig > 0 Then
                Dim sections = doc.ImageInfo.GetFigureSections
                Dim p As Integer = 0
                For Each sec In sections
                    ' Figure sections give page ranges that need not be contiguous. For sections
                    ' 1–2 and 5–5, pages 1, 2 and 5 become figures 1, 2 and 3.
                    For pg = sec.Start To sec.End
                        Dim data As Byte() = {}
                        ' p counts from 1 across all sections, one step per figure page, against
                        ' cntFig.
                        p += 1
                        ' A page that fails to download is skipped without an image or progress
                        ' update, but `p` has already advanced, so later pages keep their
                        ' positions.
                        If doc.DownloadPage(pg, data) Then
                            ImageControlHandler.SetImagePage(Me.picImage, data, p, cntFig, Glob.ViewHandler)

                            ImageControlHandler.SetProg(Me.picImage.ProgressBar, p, cntFig)
                        End If
                    Next
                Next
            End If
            ' The position is set again once the pages are in the control. It was first set before
            ' any images existed.
            Me.picImage.SetActImagePosition(actPos)
        Else
            ImageControlHandler.SetImageAvailable(picImage.ProgressBar, False)
            ImageControlHandler.SetPDFEnabled(Me.picImage.PDFButton, 3)
        End If
    End Sub
#End Region


#Region "ViewHandler Actions"

    Private Sub ViewHandler_ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
        Try
            ' This exits only when the window has no handle and is not visible, so a hidden form
            ' with a handle still processes events.
            If Not (Me.IsHandleCreated Or Me.Visible) Then
                Exit Sub
            End If
            Dim vh As ViewHandler = TryCast(sender, ViewHandler)
            If vh IsNot Nothing Then
                ' A sender that is not a `ViewHandler` passes this check. A view handler with a
                ' different ID is ignored.
                If vh.ID <> Glob.ViewHandlerID Then
                    Exit Sub
                End If
            End If
            Select Case t
                Case EventType.SetImage
                    ImageControlHandler.SetImagePage(Me.picImage, DirectCast(v, ImageChangeValue), sender)
                Case EventType.ActImage
                    Me.picImage.SetActImagePosition(DirectCast(v, ImageChangeValue).Page)
                Case EventType.ImageAvailable
                    ImageControlHandler.SetImageAvailable(picImage.ProgressBar, DirectCast(v, ImageAvailableValue).IsAvailable)
                Case EventType.Progress
                    ImageControlHandler.SetProg(Me.picImage.ProgressBar, DirectCast(v, ProgressValue))
                Case EventType.Clear
                    Dim tcv As TextChangeValue = DirectCast(v, TextChangeValue)
                    ' The `Clear` event picks its target by control name: "prgImg" resets the
                    ' progress bar and "picImage" empties the images. Any other name does nothing.
                    If tcv.Control = "prgImg" Then
                        ImageControlHandler.ClearImageProgress(picImage.ProgressBar)
                    ElseIf tcv.Control = "picImage" Then
                        ImageControlHandler.ClearMultipageImage(picImage)
                    End If
                Case EventType.SetPDFEnabled
                    ImageControlHandler.SetPDFEnabled(Me.picImage.PDFButton, DirectCast(v, SetPDFValue).Action)
            End Select
        Catch ex As Exception
            ' Errors are reported and not rethrown, so the raising view handler carries on.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

#End Region

#Region "One Image"
    Public Event ImagePositionChanged(ByVal sender As Windows.Forms.Control, ByVal imgPos As Integer)
#End Region


#Region "Image Browsing"


#Region "Image rotated"
    Public Event ImageRotationChanged(ByVal sender As Windows.Forms.Control, ByVal imgPos As Integer, ByVal rotation As RotateFlipType)
    Private Sub picImage_ActiveImageChanged(ByVal actImg As System.Drawing.Image, ByVal imgPos As Integer) Handles picImage.ActiveImageChanged
        RaiseEvent ImagePositionChanged(Me.picImage, imgPos)
    End Sub

    Private Sub picImage_ImageRotationChanged(ByVal newImg As System.Drawing.Image, ByVal imgPos As Integer, ByVal rotation As System.Drawing.RotateFlipType) Handles picImage.ImageRotationChanged
        RaiseEvent ImageRotationChanged(Me.picImage, imgPos, rotation)
    End Sub

#End Region

#End Region

    Public ReadOnly Property MultipageImage() As MultipageImage
        Get
            Return Me.picImage
        End Get
    End Property

    Public Sub SelectNextImage()
        ' `Invoke` runs the step on the form's UI thread and blocks the caller until it finishes.
        Me.Invoke(New MethodInvoker(Sub() INV_SelectNextImage()))
    End Sub

    Public Sub SelectPrevImage()
        Me.Invoke(New MethodInvoker(Sub() INV_SelectPrevImage()))

    End Sub

    Public Sub INV_SelectNextImage()
        Dim actPos As Integer = picImage.ActImagePosition
        ' At the last image nothing happens; browsing does not wrap around.
        If actPos + 1 < picImage.Images.Count Then
            picImage.SetActImagePosition(actPos + 1, False)
        End If
    End Sub

    Public Sub INV_SelectPrevImage()
        Dim actPos As Integer = picImage.ActImagePosition
        If actPos - 1 >= 0 Then
            picImage.SetActImagePosition(actPos - 1, False)
        End If

    End Sub

#Region "Download PDF"
    Private WithEvents btnPdf As IxsaLix.Controls.SipToolStripButtonControl = Nothing

    Private Sub btnPdf_Click(sender As Object, e As EventArgs) Handles btnPdf.Click
        ' PDF downloads are delegated to the global view handler.
        Glob.ViewHandler.DownloadPdf(True)
    End Sub

#End Region


End Class
