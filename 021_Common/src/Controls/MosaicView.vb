' Shows every page of mImageList as a thumbnail PictureBox in pnlMosaic, named by its page
' position, and raises ActiveImageChanged with the full page when a thumbnail is picked. Handlers
' on the ImageList's Cleared and ImageAdded events keep the thumbnails in step with the list.
' Zooming through the buttons, Ctrl+wheel or Ctrl+plus/minus resizes the boxes at once and then
' re-renders their images on a background thread. The flags mStopMosImgQTh and mMosImgQThAlive let
' a running render be stopped before a new render starts or before the thumbnails are cleared.
Imports Common.Threading

Namespace Controls
Public Class MosaicView

    Public Event ActiveImageChanged(ByVal actImg As Image, ByVal imgPos As Integer)

    Private WithEvents mImageList As New ImageList


    Private meMosaicImageSize As New Size(80, 80)
    Private mosImageBackColor As Color = Color.LightGray
    Private mosImageActiveBackColor As Color = Color.Gray

    Private mMosCtrlDown As Boolean = False


    Private mMosImgQHndl As New MultipleCallHandler_Old(False)
    Private mMosImgQThAlive As Boolean = False
    Private mStopMosImgQTh As Boolean = False

    Public ReadOnly Property Images() As ImageList
        Get
            Return mImageList
        End Get
    End Property

    Private Sub mImageList_Cleared() Handles mImageList.Cleared
        ' The render worker is stopped first so that it does not invoke on boxes that are about to
        ' be disposed.
        StopAdjustImgQThread(1000)

        ' The boxes are copied into a list because removing them from Controls while enumerating
        ' that collection would break the enumeration.
        Dim l As New List(Of PictureBox)
        For Each pic As PictureBox In pnlMosaic.Controls
            l.Add(pic)
        Next

        For Each i In l
            pnlMosaic.Controls.Remove(i)
            i.Image = Nothing
            i.Dispose()
        Next
    End Sub

    Private Sub mImageList_ImageAdded(ByVal pos As Integer) Handles mImageList.ImageAdded
        If Not pnlMosaic.Controls.ContainsKey(pos) Then
            pnlMosaic.Controls.Add(CreatePictureBox(pos))
        End If

        ' Boxes are looked up by name, which is the position as a string.
        Dim pic As PictureBox = pnlMosaic.Controls(pos.ToString)
        pic.Image = Nothing
        pic.Image = mImageList.GetPage(pos, meMosaicImageSize)
    End Sub


    ''' <summary>
    ''' Returns Nothing if the list has no page at pos or if building the box fails. The child
    ''' handlers let clicks and zoom keys work while a thumbnail has the focus.
    ''' </summary>
    Private Function CreatePictureBox(ByVal pos As Integer) As PictureBox
        Dim pic As PictureBox = Nothing
        Try
            If Not mImageList.ContainsKey(pos) Then Return Nothing

            pic = New PictureBox()
            pic.Size = meMosaicImageSize
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.BackColor = mosImageBackColor
            pic.Name = pos.ToString
            pic.BorderStyle = BorderStyle.FixedSingle

            AddHandler pic.Click, AddressOf MosaicImage_Click
            AddHandler pic.MouseWheel, AddressOf MosaicPanel_MouseWheel
            AddHandler pic.KeyDown, AddressOf MosaicPanel_KeyDown
            AddHandler pic.KeyUp, AddressOf MosaicPanel_KeyUp
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox("GetMosaicImageControl: " & ex.Message)
        End Try

        Return pic
    End Function

    ''' <summary>
    ''' Refreshes the thumbnail by fetching the page again at the current size, and does nothing
    ''' when there is no box for pos.
    ''' </summary>
    Public Sub RotateImage(ByVal pos As Integer, ByVal rotation As RotateFlipType)
        If pnlMosaic.Controls.ContainsKey(pos.ToString) Then
            Dim pic As PictureBox = pnlMosaic.Controls(pos.ToString)
            pic.Image = mImageList.GetPage(pos, meMosaicImageSize)
        End If
    End Sub

    Private Sub btnMinus_Click(sender As System.Object, e As System.EventArgs) Handles btnMinus.Click
        SetMosaicImageSize(-10)
    End Sub

    Private Sub btnPlus_Click(sender As System.Object, e As System.EventArgs) Handles btnPlus.Click
        SetMosaicImageSize(10)
    End Sub


    Public Sub SetActImagePosition(ByVal pos As Integer)
        SetActImagePosition(pos, True)
    End Sub

    Public Sub SetActImagePosition(ByVal pos As Integer, bRaiseEvent As Boolean)
        UnselectAll()

        If pnlMosaic.Controls.ContainsKey(pos.ToString) Then pnlMosaic.Controls(pos.ToString).BackColor = mosImageActiveBackColor
        ' A position with no page raises nothing, as in MultipageImage (GetPage would throw).
        If bRaiseEvent AndAlso mImageList.ContainsKey(pos) Then RaiseEvent ActiveImageChanged(mImageList.GetPage(pos), pos)
    End Sub

    Private Sub MosaicImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UnselectAll()
        sender.BackColor = mosImageActiveBackColor
        sender.Focus()
        ' The page position comes back from the box's Name, which CreatePictureBox set.
        RaiseEvent ActiveImageChanged(mImageList.GetPage(sender.Name), sender.Name)
    End Sub

#Region "mosaic panel events"

    Private Sub MosaicPanel_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlMosaic.MouseWheel
        If Not mMosCtrlDown Then Return

        ' One wheel notch is 120, so a delta of 120 gives 1 and a change of +10 px, and -240 gives
        ' -20 px. The division yields a Double that is rounded to an Integer, so a delta of 60
        ' becomes 0 and changes nothing.
        Dim delta As Integer = e.Delta / 120
        SetMosaicImageSize(delta * 10)
    End Sub

    Private Sub MosaicPanel_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles pnlMosaic.KeyUp
        ' Any key other than plus or minus, such as releasing Ctrl, ends zoom mode, while repeated
        ' plus or minus presses keep it active.
        If Not e.KeyCode = Keys.Add And Not e.KeyCode = Keys.Subtract Then Me.mMosCtrlDown = False
    End Sub


    Private Sub MosaicPanel_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pnlMosaic.KeyDown
        If e.Control Then Me.mMosCtrlDown = True

        If e.KeyCode = Keys.Add Then
            If Me.mMosCtrlDown Then
                SetMosaicImageSize(10)
            End If
        ElseIf e.KeyCode = Keys.Subtract Then
            If Me.mMosCtrlDown Then
                SetMosaicImageSize(-10)
            End If
        End If
    End Sub


#End Region

    Private Sub UnselectAll()
        For Each pic As PictureBox In pnlMosaic.Controls
            pic.BackColor = mosImageBackColor
        Next
    End Sub


    Private Sub SetMosaicImageSize(ByVal sizePlus As Integer)
        ' Both sides change by the same amount, but only the height is checked. Starting from 80
        ' in steps of 10, the smallest accepted size is 30, and a step to 20 is rejected.
        Dim nsize As New System.Drawing.Size(meMosaicImageSize.Width + sizePlus, meMosaicImageSize.Height + sizePlus)

        If nsize.Height > 20 Then
            meMosaicImageSize = nsize

            For Each pic As PictureBox In pnlMosaic.Controls
                pic.Size = meMosaicImageSize
            Next

            ' The boxes already have the new size, and their images are re-rendered at that size
            ' in the background.
            StartAdjustImgQ()
        End If
    End Sub



#Region "adjust image parameters in new thread after a certain time without new call of the this event"

    Private Sub pnlMosaic_Click(sender As Object, e As EventArgs) Handles pnlMosaic.Click
        pnlMosaic.Focus()
    End Sub

    Private Sub StartAdjustImgQ()
        ' Runs on a separate thread so that the wait for MayHandle and for a previous render to
        ' stop never blocks the UI.
        Dim th As New System.Threading.Thread(AddressOf TH_StartAdjustImgQ)
        th.Start()
    End Sub

    Private Sub TH_StartAdjustImgQ()
        If mMosImgQHndl.MayHandle(300) Then
            ' The lock serializes starts: the old render is stopped for up to one second, then a
            ' new one is launched. The sleep keeps the lock long enough for the new worker to set
            ' mMosImgQThAlive before the next starter checks it.
            SyncLock Me
                StopAdjustImgQThread(1000)
                Dim th2 As New System.Threading.Thread(AddressOf TH_DoAdjustImgQ)
                th2.Start()
                System.Threading.Thread.Sleep(100)
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Renders each page off the UI thread and assigns it through Invoke on the box's thread. The
    ''' stop flag is checked before and after each page. An Invoke failure ends the loop, and
    ''' Finally always clears the alive flag.
    ''' </summary>
    Private Sub TH_DoAdjustImgQ()
        Try
            mMosImgQThAlive = True
            For Each pic As PictureBox In pnlMosaic.Controls
                If mStopMosImgQTh Then Exit For
                Dim imgx As Image = mImageList.GetPage(pic.Name, meMosaicImageSize)
                Try
                    pic.Invoke(Sub()
                                   SetPicImage(pic, imgx)
                               End Sub)
                Catch ex As Exception
                    Diagnostics.ErrorReporting.ReportError(ex)
                    Exit For
                End Try
                If mStopMosImgQTh Then Exit For
            Next
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        Finally
            mMosImgQThAlive = False
        End Try
    End Sub

    Private Sub SetPicImage(ByVal pic As PictureBox, ByVal img As Image)
        pic.Image = img
    End Sub

    ''' <summary>
    ''' Polls every 100 ms until the worker ends or msLimit ms have passed; a limit of zero or less
    ''' waits with no timeout. The flag is reset afterwards so that the next worker is not stopped
    ''' at once.
    ''' </summary>
    Private Sub StopAdjustImgQThread(ByVal msLimit As Integer)
        Dim st As DateTime = DateTime.Now
        mStopMosImgQTh = True

        While (mMosImgQThAlive)
            System.Threading.Thread.Sleep(100)
            ' On the UI thread, pending Invoke calls of the worker must be processed so it can see the stop flag.
            If Not pnlMosaic.InvokeRequired Then Application.DoEvents()
            If msLimit > 0 Then
                If (DateTime.Now - st).TotalMilliseconds >= msLimit Then Exit While
            End If
        End While

        mStopMosImgQTh = False
    End Sub

#End Region
End Class
End Namespace
