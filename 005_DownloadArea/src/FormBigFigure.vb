Imports System.Drawing.Printing
Imports VelneZa.PatDownload
Imports Common.Controls
Imports System.IO
''' <summary>
''' Enlarged figure window that is kept in step with the other views through the global view handler
''' and its own relay events.
''' </summary>
Public Class FormBigFigure
    Inherits RentaRia.InavBaseForm

    Public Event ImageRotationChanged(sender As Control, imgPos As Integer, rotation As RotateFlipType)
    Public Event ImagePositionChanged(sender As Control, imgPos As Integer)
    Private Delegate Sub InvokeDelegate()

    ''' <summary>
    ''' Gets the multipage image control that represents the image page currently displayed. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MultipageImage() As Common.Controls.MultipageImage
        Get
            Return Me.picImage
        End Get
    End Property

    Private Sub FormBigFigure_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Restoring the old Form BackColor
        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.patentView.GetHicon)
        Me.BackColor = Color.White

        'the progress stays shown in the big figure
        picImage.ProgressBar.Visible = True
        picImage.PDFButton.Visible = True
        ' Assigning the control's PDF button to the WithEvents field attaches btnPdf_Click. Before
        ' Load runs, clicks on it are not handled here.
        btnPdf = picImage.PDFButton
    End Sub

    Private Sub FormBigFigure_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' When the user closes the window, closing is cancelled and the window is only hidden, so
        ' the instance keeps its images and its view handler subscription and can be shown again.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Removes the event handlers for image loading 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveHandlers()
        RemoveHandler MeGlob.Glob1.ViewHandler.ViewEvent, AddressOf ViewHandler_ViewEvent
    End Sub

    ''' <summary>
    ''' Adds the event handlers for image loading 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddHandlers()
        ' Each call adds another subscription, so calling this twice makes every view event run
        ' twice. Pair it with RemoveHandlers.
        AddHandler MeGlob.Glob1.ViewHandler.ViewEvent, AddressOf ViewHandler_ViewEvent
    End Sub

    ''' <summary>
    ''' Loads the images of the given document
    ''' </summary>
    ''' <param name="docid">internal SIP32 docid</param>
    ''' <remarks></remarks>
    Public Sub LoadImages(ByVal docid As Integer)
        Try

            ' The page list is cleared on the UI thread. The server query below runs on the
            ' calling thread.
            If Me.InvokeRequired Then
                Me.Invoke(New InvokeDelegate(Sub()
                                                 picImage.Images.Clear()
                                             End Sub))
            Else
                picImage.Images.Clear()
            End If

            Dim img As VelneZa.PatDownload.PatentDownloadClient = VelneZa.SimpleInterface.GetImageServer()
            Dim result As AllFiguresQueryResult = img.GetFigures(docid)
            If Me.InvokeRequired Then
                Me.Invoke(New InvokeDelegate(Sub()
                                                 picImage.TotalImageCount = result.Pages.Count
                                             End Sub))
            Else
                picImage.TotalImageCount = result.Pages.Count
            End If
            LoadAllImages(result)
        Catch ex As Exception
            ' A failure ends with the progress bar set to 0 of 0 with the error flag, and callers
            ' see no exception.
            ImageControlHandler.SetProg(Me.picImage.ProgressBar, 0, 0, True)
        End Try
    End Sub

    Private Sub LoadAllImages(ByVal result As AllFiguresQueryResult)
        ' Numbering starts at the current page count, so pages are appended. LoadImages clears
        ' first, but the SetAllImages path does not.
        Dim i As Integer = picImage.Images.Count
        Dim firstPos As Integer = i
        Dim pdfActive As Integer
        Dim ms As MemoryStream = Nothing
        For Each ip As ImagePage In result.Pages
            Dim img As Image
            ms = New MemoryStream(ip.ImageData)
            Using src As Image = Image.FromStream(ms)
                img = src.Clone()
            End Using

            If Me.InvokeRequired Then
                Me.Invoke(New InvokeDelegate(Sub()
                                                 'the clone image frees the memory stream !!!! 
                                                 picImage.Images.Add(i, img)

                                             End Sub))
            Else
                picImage.Images.Add(i, img)
            End If
            i += 1

        Next

        ' The 0/1 value sets the PDF button, and the window opens on the first page added here
        ' (after a first page already shown). For example, 5 pages give the flag 1, while no pages
        ' give 0.
        pdfActive = 0
        If (i > 0) Then
            pdfActive = 1
        End If

        ' This is an unconditional Invoke, so the window handle must already exist, even when the
        ' call comes from the UI thread.
        Me.Invoke(New InvokeDelegate(Sub()
                                         picImage.SetActImagePosition(firstPos, True)
                                     End Sub))

        ImageControlHandler.SetPDFEnabled(picImage.PDFButton, pdfActive)
        ImageControlHandler.SetProg(picImage.ProgressBar, picImage.Images.Count, picImage.Images.Count, False)

    End Sub

    ''' <summary>
    ''' Loads the images when the big figure was opend by doubleclick in big figure list view 
    ''' </summary>
    ''' <param name="imgList"></param>
    ''' <param name="actPos"></param>
    ''' <remarks></remarks>
    Public Sub LoadImages_ByDoubleClick(ByVal imgList As Common.Controls.MultipageImage, ByVal actPos As Integer)
        'First, the header has to marked immediatly (before loading images)
        Me.Invoke(New InvokeDelegate(Sub() picImage.TotalImageCount = imgList.Images.Count))
        picImage.m_bIsPictureNotAvailable = imgList.m_bIsPictureNotAvailable
        For i As Integer = 0 To imgList.Images.Count - 1
            ' Each lambda gets its own copy of the index, because lambdas in a VB For loop share
            ' the loop variable.
            Dim j As Integer = i
            Me.Invoke(New InvokeDelegate(Sub() picImage.Images.Add(j, imgList.Images.GetPage(j))))
        Next
        Me.Invoke(New InvokeDelegate(Sub() picImage.SetActImagePosition(actPos, True)))

        ImageControlHandler.SetPDFEnabled(picImage.PDFButton, If(picImage.Images.Count > 0, 1, 0))
        ImageControlHandler.SetProg(picImage.ProgressBar, picImage.Images.Count, picImage.Images.Count, False)

    End Sub

    ''' <summary>
    ''' Handles the view events 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="v"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Private Sub ViewHandler_ViewEvent(ByVal sender As Object, ByVal v As EventValue, ByVal t As EventType)
        Try
            ' Events are skipped only when there is no handle and the window is not visible; a
            ' hidden window with a handle still follows page and progress changes.
            If Not (Me.IsHandleCreated Or Me.Visible) Then Return
            ' Only senders of type ViewHandler are filtered by ID. Other senders always pass.
            If (TypeOf (sender) Is ViewHandler) AndAlso DirectCast(sender, ViewHandler).ID <> MeGlob.Glob1.ViewHandlerID Then
                Return
            ElseIf t = EventType.SetImage Then
                Dim cv As ImageChangeValue = CType(v, ImageChangeValue)
                Redundant_SetImagePageHandler.SetImagePage(Me.picImage, cv, sender)
            ElseIf t = EventType.ActImage Then
                Me.picImage.SetActImagePosition(DirectCast(v, ImageChangeValue).Page)
            ElseIf t = EventType.ImageAvailable Then
                ImageControlHandler.SetImageAvailable(Me.picImage.ProgressBar, DirectCast(v, ImageAvailableValue).IsAvailable)
            ElseIf t = EventType.Progress Then
                Dim pv As ProgressValue = CType(v, ProgressValue)
                ImageControlHandler.SetProg(Me.picImage.ProgressBar, pv)
            ElseIf t = EventType.Clear Then
                Dim cv As TextChangeValue = CType(v, TextChangeValue)
                ' The control names must match these strings exactly, or the clear request is
                ' ignored.
                If cv.Control = "prgImg" Then
                    ImageControlHandler.ClearImageProgress(Me.picImage.ProgressBar)
                ElseIf cv.Control = "picImage" Then
                    Redundant_SetImagePageHandler.ClearMultipageImage(Me.picImage)
                End If
            ElseIf t = EventType.SetPDFEnabled Then
                ImageControlHandler.SetPDFEnabled(Me.picImage.PDFButton, DirectCast(v, SetPDFValue).Action)
            ElseIf t = EventType.SetAllImages Then
                Dim siv As SetAllImagesValue = CType(v, SetAllImagesValue)
                Try
                    ' A failed bulk load resets the progress bar instead of reaching the outer
                    ' message box.
                    LoadAllImages(siv.value)
                Catch ex As Exception
                    ImageControlHandler.SetProg(Me.picImage.ProgressBar, 0, 0, True)
                End Try

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles "position changed" events: If the user changes the image page in the multipage image control,
    ''' relay the event such that other clients can handle it 
    ''' </summary>
    ''' <param name="imgPos"></param>
    ''' <remarks></remarks>
    Private Sub picImage_ActiveImageChanged(ByVal actImg As System.Drawing.Image, ByVal imgPos As Integer) Handles picImage.ActiveImageChanged
        ' picImage is relayed as the sender, not the form.
        RaiseEvent ImagePositionChanged(Me.picImage, imgPos)
    End Sub

    ''' <summary>
    ''' Handles image rotate events: If the user rotates the current image page in the multipage image control,
    ''' relay the event such that other clients can handle it too 
    ''' </summary>
    ''' <param name="newImg">PictureBox showing the rotated image</param>
    ''' <param name="imgPos">Position of the rotated image</param>
    ''' <param name="rotation">Rotate/Flip value (see MSDN)</param>
    ''' <remarks></remarks>
    Private Sub picImage_ImageRotationChanged(ByVal newImg As System.Drawing.Image, ByVal imgPos As Integer, ByVal rotation As System.Drawing.RotateFlipType) Handles picImage.ImageRotationChanged
        RaiseEvent ImageRotationChanged(Me.picImage, imgPos, rotation)
    End Sub

    Public Sub SelectNextImage()
        ' Invoke is synchronous, so the caller waits until the page has changed.
        Me.Invoke(New MethodInvoker(Sub() INV_SelectNextImage()))
    End Sub

    Public Sub SelectPrevImage()
        Me.Invoke(New MethodInvoker(Sub() INV_SelectPrevImage()))
    End Sub

    Public Sub INV_SelectNextImage()
        Dim p As Integer = picImage.ActImagePosition
        ' At the last page nothing happens, and there is no wrap-around.
        If p + 1 < picImage.Images.Count Then
            picImage.SetActImagePosition(p + 1, False)
        End If
    End Sub

    Public Sub INV_SelectPrevImage()
        Dim p As Integer = picImage.ActImagePosition
        ' At the first page nothing happens.
        If p - 1 >= 0 Then
            picImage.SetActImagePosition(p - 1, False)
        End If
    End Sub

    Private WithEvents btnPdf As Common.Controls.SipToolStripButtonControl = Nothing
    Private WithEvents m_pdfDownload As ImageDownload

    Private Sub btnPdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPdf.Click
        Try
#Disable Warning BC42016 ' Implizite Konvertierung von "Boolean" in "Integer".
            ' The patent comes from the global view parameter at click time, not from the pages
            ' shown in this window.
            Dim pm As VelneZa.SipPatentMember = MeGlob.Glob1.ViewHandler.ViewParameter.Patent
            Dim docId = pm.DocId
            ' Assigning to the WithEvents field detaches the handler from any earlier download, so
            ' only the newest download restores the cursor.
            m_pdfDownload = New ImageDownload(pm.CC, pm.DocNo, pm.KD)
#Enable Warning BC42016 ' Implizite Konvertierung von "Boolean" in "Integer".
            ' The cursor is restored when PDFDownloadReadyOrFailed is raised or the start fails.
            Me.Cursor = Cursors.WaitCursor
            m_pdfDownload.StartDownloadSinglePDF(pm.DocId, True)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OnPDFDwonloadReady() Handles m_pdfDownload.PDFDownloadReadyOrFailed
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FormBigFigure_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.picImage.ProgressBar.Refresh()
    End Sub
End Class
