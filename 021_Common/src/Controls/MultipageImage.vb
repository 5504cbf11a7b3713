' A user control that shows one page at a time from a keyed image list, with buttons to move
' between pages, rotate, copy to the clipboard and save all pages as a multipage TIFF. Adding the
' first image and all navigation buttons go through SetActImagePosition, which shows the page,
' refreshes the position labels and raises ActiveImageChanged. mSelectedImage is -1 whenever
' nothing is selected, and clearing the list restores that state. Saving runs on a separate thread
' that reads the same list.
Imports System.Threading
Imports System.Drawing.Imaging

Namespace Controls

Public Class MultipageImage
#Region "Events"

    ' Fired when the active image changes

    Public Event ActiveImageChanged(ByVal actImg As Image, ByVal imgPos As Integer)
    ' Fired when the user rotates an image
    Public Event ImageRotationChanged(ByVal newImg As Image, ByVal imgPos As Integer, ByVal rotation As RotateFlipType)
    ' Fired when the user doubleclicks in a picturebox
    Public Event DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Properties"

    Public StandardSaveName As String = ""
    ''' <summary>
    ''' Declared WithEvents so the Cleared and ImageAdded handlers below keep the selection and
    ''' labels in step with the list.
    ''' </summary>
    Private WithEvents mImageList As New ImageList


    ''' <summary>
    ''' Minus one means no page selected; set back to -1 by the Cleared handler.
    ''' </summary>
    Private mSelectedImage As Integer = -1
    ''' <summary>
    ''' When above 1 it wins over the list's own count in lblCount; 1 or less falls back to
    ''' mImageList.Count.
    ''' </summary>
    Private mTotalImageCount As Integer = -1

    Public ReadOnly Property Images As ImageList
        Get
            Return mImageList
        End Get
    End Property
    Public Property TotalImageCount As Integer
        Get
            Return mTotalImageCount
        End Get
        Set(ByVal value As Integer)
            mTotalImageCount = value
        End Set
    End Property
    ''' <summary>
    ''' The setter only stores the value, without showing the page or updating the labels;
    ''' SetActImagePosition does both.
    ''' </summary>
    Public Property ActImagePosition As Integer
        Get
            Return mSelectedImage
        End Get
        Set(ByVal value As Integer)
            mSelectedImage = value
        End Set
    End Property

    Public m_bIsPictureNotAvailable As Boolean = False

#End Region

#Region "Sub-Functions"
    Public Sub SetActImagePosition(ByVal pos As Integer)
        SetActImagePosition(pos, True)
    End Sub
    ''' <summary>
    ''' Positions missing from the list are ignored. With page 0 selected, Back asks for -1,
    ''' ContainsKey is false and nothing changes, so the buttons need no bounds checks.
    ''' </summary>
    Public Sub SetActImagePosition(ByVal pos As Integer, ByVal bRaiseEvent As Boolean)
        If mImageList.ContainsKey(pos) Then

            mSelectedImage = pos
            picImage.SetPicture(mImageList.GetPage(pos))
            ' The labels are updated on the UI thread, and the update is queued there when the
            ' call comes from another thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     UpdateText()
                                                 End Sub))
            Else
                UpdateText()
            End If
            If bRaiseEvent Then
                RaiseEvent ActiveImageChanged(mImageList.GetPage(pos), pos)
            End If
        End If
    End Sub
    Private Sub UpdateText()
        ' This flag forces both labels to 0, whatever the list holds.
        If m_bIsPictureNotAvailable Then
            lblActPos.Text = "0"
            lblCount.Text = "0"
        Else

            If mSelectedImage >= 0 Then
                ' The shown position is one-based: mSelectedImage 2 displays "3".
                lblActPos.Text = (mSelectedImage + 1).ToString
            Else
                lblActPos.Text = "0"
            End If
            ' With TotalImageCount 10 and 3 pages loaded the label shows 10; with -1 and 3 loaded
            ' it shows 3.
            If mTotalImageCount > 1 Then
                lblCount.Text = mTotalImageCount.ToString
            Else
                If mImageList.Count > 0 Then
                    lblCount.Text = mImageList.Count.ToString
                Else
                    lblCount.Text = "0"
                End If
            End If
        End If
    End Sub
    Private Sub mImageList_Cleared() Handles mImageList.Cleared
        picImage.SetPicture(Nothing)
        mSelectedImage = -1
        UpdateText()
    End Sub
    Private Sub mImageList_ImageAdded(ByVal pos As Integer) Handles mImageList.ImageAdded
        ' Only the first page added after a clear or at start becomes selected on its own; later
        ' additions just refresh the count.
        If mSelectedImage < 0 Then
            SetActImagePosition(pos)
        End If
        UpdateText()
    End Sub

#Region "Button Control"

    Private Sub btnFirst_Click(sender As Object, e As EventArgs) Handles btnFirst.Click
        SetActImagePosition(0)
    End Sub

    Private Sub btnLast_Click(sender As Object, e As EventArgs) Handles btnLast.Click
        ' On an empty list this asks for -1, which SetActImagePosition ignores.
        SetActImagePosition(mImageList.Count - 1)
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        SetActImagePosition(mSelectedImage - 1)
    End Sub

    Private Sub btnForward_Click(sender As Object, e As EventArgs) Handles btnForward.Click
        SetActImagePosition(mSelectedImage + 1)
    End Sub

#End Region

#Region "Rotation Methods"

    Private Sub btnRotateLeft_Click(sender As Object, e As EventArgs) Handles btnRotateLeft.Click
        Try
            ' Rotate270FlipNone turns the page 90 degrees counter-clockwise, the mirror of
            ' Rotate90FlipNone on the right button.
            RotateImage(mSelectedImage, RotateFlipType.Rotate270FlipNone)
        Catch Ex As Exception
            MsgBox("Error: " & Ex.Message)
        End Try
    End Sub

    Private Sub btnRotateRight_Click(sender As Object, e As EventArgs) Handles btnRotateRight.Click
        Try
            RotateImage(mSelectedImage, RotateFlipType.Rotate90FlipNone)
        Catch Ex As Exception
            MsgBox("Error: " & Ex.Message)
        End Try
    End Sub

    Public Sub RotateImage(ByVal pos As Integer, ByVal rotation As RotateFlipType, Optional ByVal bRaiseEvent As Boolean = True)
        ' The stored page itself is rotated and then displayed, so passing a position other than
        ' the selected one shows that page without changing mSelectedImage.
        mImageList.Rotate(pos, rotation)
        picImage.SetPicture(mImageList.GetPage(pos))
        If bRaiseEvent Then
            RaiseEvent ImageRotationChanged(mImageList.GetPage(pos), pos, rotation)
        End If

    End Sub

#End Region

#Region "Save / Copy Busings"

    Private Sub btnSaveTiff_Click(sender As Object, e As EventArgs) Handles btnSaveTiff.Click
        SaveImage()
    End Sub

    Private Sub SaveImage()
        Dim save As New SaveFileDialog
        Dim sFilePath As String = ""
        save.DefaultExt = ".tif"
        save.Filter = "Multipage-TIFF | *.tif"
        save.FileName = StandardSaveName
        ' A cancelled dialog saves nothing.
        If save.ShowDialog = Windows.Forms.DialogResult.OK Then
            sFilePath = save.FileName
            CreateTiffFile(sFilePath)
        End If
    End Sub

    Private Sub CreateTiffFile(ByVal filePath As String)

        ' The file is written off the UI thread; errors there are caught and reported inside the
        ' thread method.
        Dim newTaskThr As New Threading.Thread(AddressOf THREAD_CreateTiffFile)
        newTaskThr.Name = "CreateTiffFile"
        newTaskThr.Start(filePath)

    End Sub
    Private Sub THREAD_CreateTiffFile(ByVal filePath As String)
        Try
            Dim list As New List(Of Image)
            ' The loop runs to Count inclusive, so a list keyed 1 to Count is saved in full.
            ' Position 0 is included whenever it exists.
            For i = 0 To mImageList.Count
                If mImageList.ContainsKey(i) Then
                    list.Add(mImageList.GetPage(i))
                End If
            Next
            ' Pages are written in ascending key order.
            Imaging.SipMultipageTiffCreator.SaveToFile(list.ToArray(), filePath)
        Catch Ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(Ex)
        End Try
    End Sub

    Private Sub btnCopyImg_Click(sender As Object, e As EventArgs) Handles btnCopyImg.Click
        Try
            ' Copies the page at the current selection; any failure goes to error reporting
            ' instead of a message box.
            Clipboard.SetImage(mImageList.GetPage(mSelectedImage))
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub


#End Region

    Private Sub picImage_DoubleClick(sender As Object, e As EventArgs) Handles picImage.DoubleClick
        ' Re-raised with this control as sender, so listeners see the control rather than the
        ' inner picture box.
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Public ReadOnly Property ProgressBar As SipProgressBar
        Get
            Return prgBar
        End Get
    End Property
    Public ReadOnly Property PDFButton As SipToolStripButtonControl
        Get
            Return btnPDF
        End Get
    End Property

    Public Sub DisableSaveButton()
        ' Invoke blocks the caller until the UI thread has applied the change, so these methods
        ' can be called from any thread.
        Me.Invoke(Sub()
                      btnSaveTiff.Enabled = False
                  End Sub)
    End Sub
    Public Sub EnableSaveButton()
        Me.Invoke(Sub()
                      btnSaveTiff.Enabled = True
                  End Sub)
    End Sub

#End Region
End Class
End Namespace
