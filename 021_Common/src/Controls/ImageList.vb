' Keeps a thread-locked map of page images keyed by position, filling any gaps below a newly added
' position with blank white bitmaps and raising ImageAdded for each position filled. Pages are
' read back either as a clone or as a thumbnail scaled to fit a requested box. Each thumbnail is
' built on a helper thread that is waited on for up to two seconds. Clear empties the map and
' raises Cleared after the lock is released.
Namespace Controls
Public Class ImageList

    Private mList As New Dictionary(Of Integer, Image)

    Public Event Cleared()
    Public Event ImageAdded(ByVal pos As Integer)

#Region "Base functionality"
    Public Sub Add(ByVal pos As Integer, ByVal img As Image)
        SyncLock Me
            ' Walking 0..pos keeps the keys contiguous; e.g. Add(3, img) on an empty list stores
            ' blanks at 0, 1 and 2 and img at 3, raising ImageAdded four times, while a negative
            ' pos adds nothing.
            For rowIdx As Integer = 0 To pos
                If (rowIdx = pos) Then
                    If (mList.ContainsKey(rowIdx)) Then
                        mList.Item(rowIdx) = img
                    Else
                        mList.Add(rowIdx, img)
                    End If
                    ' Raised for the target position even when it replaces an existing image.
                    RaiseImageAdded(rowIdx)
                Else
                    If Not (mList.ContainsKey(rowIdx)) Then
                        mList.Add(rowIdx, CreateEmptyImage)
                        RaiseImageAdded(rowIdx)
                    End If
                End If
            Next rowIdx
        End SyncLock
    End Sub

    Public Sub Clear()
        SyncLock Me
            mList.Clear()
        End SyncLock
        RaiseEvent Cleared()
    End Sub

    Public Sub Rotate(ByVal imgPos As Integer, ByVal rotation As RotateFlipType)
        SyncLock Me
            mList.Item(imgPos).RotateFlip(rotation)
        End SyncLock
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Public Function ContainsKey(ByVal pos As Integer) As Boolean
        Return mList.ContainsKey(pos)
    End Function

    Public Function GetPage(ByVal pos As Integer) As Image
        ' The zero size is ignored because no thumbnail is requested.
        Return GetPage(pos, New Size(0, 0), False)
    End Function
    Public Function GetPage(ByVal pos As Integer, ByVal size As Size) As Image
        Return GetPage(pos, size, True)
    End Function
    Public Function GetPage(ByVal pos As Integer, ByVal size As Size, ByVal bCreateThumbNail As Boolean) As Image

        Dim tmp As Image = Nothing

        SyncLock Me
            If bCreateThumbNail Then

                Dim realsize As Integer = size.Width
                Dim value As Image = mList.Item(pos)

                ' The smaller side of the requested box, capped by the image's matching dimension,
                ' becomes the longest thumbnail edge; e.g. a 100x200 box on an 80x600 image gives
                ' 80.
                If (size.Width < size.Height) Then
                    realsize = size.Width
                    If (realsize > value.Width) Then
                        realsize = value.Width
                    End If
                Else
                    realsize = size.Height
                    If (realsize > value.Height) Then
                        realsize = value.Height
                    End If
                End If

                tmp = CreateValidThumbnail(value, realsize)
            Else
                ' Returns a copy, so the caller can use it outside the lock without touching the
                ' stored image.
                tmp = CType(mList.Item(pos), Image).Clone
            End If
        End SyncLock

        Return tmp
    End Function
#End Region

#Region "Thread_CreateValidThumbnail"
    Private Shared Function CreateValidThumbnail(ByVal iImg As Image, ByVal maxSize As Integer) As Image

        Dim img As Image = Nothing

        Dim _cvt As New Threading.ThreadStart(Sub() Common.Controls.ImageList.THREAD_CreateValidThumbnail(iImg, maxSize, img))

        Dim thrd As New Threading.Thread(_cvt)
        thrd.Name = "CreateValidThumbnail"
        thrd.Start()

        ' On a timeout or a missing result the function still falls through and returns img, which
        ' may be Nothing.
        If (Not thrd.Join(2000) Or img Is Nothing) Then
            Debug.Assert(False)
        Else
            Return img
        End If

        Return img
    End Function
    Private Shared Sub THREAD_CreateValidThumbnail(ByVal iImg As Image, ByVal maxSize As Integer, ByRef outImg As Image)
        Try
            Dim ratio As Double = 1
            Dim width As Integer = 1
            Dim height As Integer = 1

            ' The longer side is set to maxSize and the other side is scaled by the same ratio;
            ' e.g. 400x200 with maxSize 100 gives ratio 4 and a 100x50 thumbnail.
            If (iImg.Width > iImg.Height) Then
                ratio = iImg.Width / maxSize
                width = maxSize
                height = iImg.Height / ratio
            Else
                ratio = iImg.Height / maxSize
                width = iImg.Width / ratio
                height = maxSize
            End If

            outImg = iImg.GetThumbnailImage(width, height, Nothing, Nothing)

        Catch ex As Exception
            ' A failure is only reported, so outImg stays Nothing for the waiting caller.
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
#End Region

#Region "Support functions"
    Private Sub RaiseImageAdded(ByVal pos As Integer)
        RaiseEvent ImageAdded(pos)
    End Sub
    Private Function CreateEmptyImage() As Image
        ' The placeholder used for padded gaps is always a fixed 59x79 white bitmap.
        Dim bmp As New Bitmap(59, 79)
        Dim g As Graphics = g.FromImage(bmp)
        g.Clear(Color.White)
        g.Dispose()
        Return bmp
    End Function
#End Region

End Class
End Namespace
