Imports System.Drawing
Imports System.Reflection
Imports Common.Controls

''' <summary>
''' The drawing viewer of 005's patent view and big-figure window: the page viewer
''' (MultipageImage) and the thumbnail mosaic (MosaicView), filled through their Images lists as
''' the windows fill them.
''' </summary>
Public Class ImageViewerTests

    Private Shared Function Page(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim bmp As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' The other views of a rotation (Glob1.Image_RotationChanged) rotate the page by its position.
    ''' </summary>
    <Fact>
    Public Sub RotatingAPageTurnsThatPageAndNotTheShownOne()
        Using viewer As New MultipageImage
            viewer.Images.Add(0, Page(30, 40))
            viewer.Images.Add(1, Page(50, 20))
            Assert.Equal(0, viewer.ActImagePosition)

            viewer.RotateImage(1, RotateFlipType.Rotate90FlipNone, False)

            Assert.Equal(New Size(20, 50), viewer.Images.GetPage(1).Size)
            Assert.Equal(New Size(30, 40), viewer.Images.GetPage(0).Size)
        End Using
    End Sub

    ''' <summary>
    ''' The save button's file (the dialog is left out): the TIFF starts with the first page.
    ''' </summary>
    <Fact>
    Public Sub SavedTiffStartsWithTheFirstPage()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImageViewerTests_" & Guid.NewGuid().ToString("N") & ".tif")
        Try
            Using viewer As New MultipageImage
                viewer.Images.Add(0, Page(30, 40))
                viewer.Images.Add(1, Page(50, 20))

                GetType(MultipageImage).GetMethod("THREAD_CreateTiffFile", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(viewer, {path})
            End Using

            Using tiff As Image = Image.FromFile(path)
                Assert.Equal(New Size(30, 40), tiff.Size)
            End Using
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    ''' <summary>
    ''' The patent view keeps its viewer and other windows on the page chosen in the mosaic; after
    ''' loading it asks the mosaic for page 1, which a one-page document lacks.
    ''' </summary>
    <Fact>
    Public Sub MosaicReportsTheChosenPageAndIgnoresAPositionWithoutPage()
        Using mosaic As New MosaicView
            mosaic.Images.Add(0, Page(30, 40))
            Dim raised As New List(Of Integer)
            AddHandler mosaic.ActiveImageChanged, Sub(img, pos) raised.Add(pos)

            mosaic.SetActImagePosition(0)
            mosaic.SetActImagePosition(1)

            Assert.Equal(New Integer() {0}, raised.ToArray())
        End Using
    End Sub
End Class
