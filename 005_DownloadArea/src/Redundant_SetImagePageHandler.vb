' Delivers page images to a MultipageImage or MosaicView from a caller that may be off the UI
' thread. SetImagePage uses a ready image or decodes the bytes, falling back to a blank page. It
' then invokes the UI-thread routine, which adds the page only when the sender's ID matches
' MeGlob.Glob1.ViewHandlerID. ClearMultipageImage resets a control before a new set of pages
' arrives.
Imports System.Windows.Forms
Imports Common.Controls

Public Class Redundant_SetImagePageHandler

  Public Shared Sub SetImagePage(ByVal ctrl As Control, ByVal i As ImageChangeValue, ByVal vh As ViewHandler)
    If TypeOf ctrl Is MultipageImage Then
      ' Set on the calling thread, before any Invoke.
      CType(ctrl, MultipageImage).m_bIsPictureNotAvailable = i.bIsPictureNotAvailable
    End If
    Try
      If Not i.ImageObject Is Nothing Then
        ctrl.Invoke(New MethodInvoker(Sub() INV_SetImagePage(ctrl, i.Page, i.PageCount, i.ImageObject, vh.ID)))
      Else
        Dim newImage As Image
        ' Decoding happens on the calling thread, not inside Invoke; null bytes give a blank page.
        If i.Image Is Nothing Then newImage = CreateEmptyPage() Else newImage = ImageFromByte(i.Image, i.Page, vh)
        ctrl.Invoke(New MethodInvoker(Sub() INV_SetImagePage(ctrl, i.Page, i.PageCount, newImage, vh.ID)))
      End If
    Catch ex As Exception
      MsgBox("Error in method SetImagePageHandler.SetImagePage: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  Private Shared Function CreateImage(ByVal img As Byte(), ByVal page As Integer, ByVal vh As ViewHandler) As Image

    If img Is Nothing Then
      Return CreateEmptyPage()
    Else
      Return ImageFromByte(img, page, vh)
    End If
  End Function

  Private Shared Function ImageFromByte(ByVal img As Byte(), ByVal page As Integer, ByVal vh As ViewHandler) As Image
    Try
      ' The stream stays open for the lifetime of the image, which reads from it when drawn
      ' or when another frame is selected.
      Dim ms As New IO.MemoryStream(img)
      Return Image.FromStream(ms)
    Catch ex As Exception
      ' Bytes that fail to decode yield a blank page rather than an error.
      Return CreateEmptyPage()
    End Try
  End Function

  Private Shared Function CreateEmptyPage() As Image
    Dim returnImg As New Bitmap(59, 79)
    Dim g As Graphics = Graphics.FromImage(returnImg)
    g.Clear(Color.White)
    g.Dispose()

    Return returnImg
  End Function

  Private Shared Sub INV_SetImagePage(ByVal ctrl As Object, ByVal page As Integer, ByVal pageCount As Integer, ByVal img As Image, ByVal senderId As Integer)
    ' Pages from a view handler other than the current one are dropped, so late results of an
    ' earlier load do not mix in.
    If senderId = MeGlob.Glob1.ViewHandlerID Then
      If TypeOf ctrl Is MultipageImage Then
        Dim myPic As MultipageImage = CType(ctrl, MultipageImage)
        ' A count of -1 or below leaves the total as it is; ClearMultipageImage resets the total
        ' to -1.
        If Not pageCount <= -1 Then myPic.TotalImageCount = pageCount
        myPic.Images.Add(page, img)
        ' Adding page 0 also selects the first page.
        If page = 0 Then myPic.SetActImagePosition(0, False)
      ElseIf TypeOf ctrl Is MosaicView Then
        Dim myPic As MosaicView = CType(ctrl, MosaicView)
        myPic.Images.Add(page, img)
        If page = 0 Then myPic.SetActImagePosition(0, False)
      End If
      ' Pumps pending messages so the control can repaint between pages.
      Application.DoEvents()
    End If
  End Sub

  Public Shared Sub ClearMultipageImage(ByVal picImage As MultipageImage)
    picImage.Invoke(New MethodInvoker(Sub() INV_ClearMultipageImage(picImage)))
  End Sub

  Private Shared Sub INV_ClearMultipageImage(ByVal picImage As MultipageImage)
    SyncLock picImage
      picImage.TotalImageCount = -1
      picImage.Images.Clear()
    End SyncLock
  End Sub

End Class
