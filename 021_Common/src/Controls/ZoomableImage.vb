' Shows an assigned image inside a panel. The user can drag it with the mouse and zoom it with
' Ctrl plus the keypad +/- keys or Ctrl plus the mouse wheel. SetPicture makes the PictureBox fill
' the panel and starts a worker thread. That thread makes sure the handle exists and then uses
' BeginInvoke to run INVOKE_SetImage on the UI thread, which builds the displayed copy and
' disposes the previous one. Each PictureBox size change starts another thread that rebuilds the
' copy when mResizeHandler.MayHandle(200) allows it. mZoomActive is set by zooming and cleared by
' SetPicture; while it is set, panel resizes leave the box alone.
Imports System.Windows.Forms
Imports Common.Threading
Imports Common.Diagnostics

Namespace Controls
	Public Class ZoomableImage
		Inherits Panel

		''' <summary>
		''' Raised for double-clicks on either the panel or the picture box.
		''' </summary>
		Public Event DoubleClick(sender As Object, e As System.EventArgs)

#Region "UI"

		Private WithEvents imgFigure As New PictureBox

#End Region

		Private mResizeHandler As New MultipleCallHandler_Old(False)

		''' <summary>
		''' Source image. The PictureBox only ever receives a thumbnail or clone of it, so disposing
		''' the displayed image never touches this one.
		''' </summary>
		Private mImage As Image = Nothing
		Private mDown As Boolean = False
		''' <summary>
		''' Last mouse position, in the coordinates of whichever control raised MouseDown.
		''' </summary>
		Private mDownX As Integer = 0
		Private mDownY As Integer = 0

		Private mZoomActive As Boolean = False
		Private mCtrlDown As Boolean = False

		Public Sub New()
			imgFigure.SizeMode = PictureBoxSizeMode.Zoom

			Me.Controls.Add(imgFigure)
		End Sub

		Public Sub SetPicture(inImage As Image)
			imgFigure.Location = New Point(0, 0)
			' If this changes the box size, imgFigure.SizeChanged also starts a resize thread.
			imgFigure.Size = New Size(ClientSize.Width, ClientSize.Height)
			mZoomActive = False

			mImage = inImage

			SetImage()
		End Sub

		Private Sub SetImage()
			' While hidden nothing is rebuilt, so the old image stays until a later call runs
			' while visible.
			If Visible Then
				Dim t As New System.Threading.Thread(AddressOf THREAD_SetImage)
				t.Name = "ZoomableImage: SetImage"
				t.Start()
			End If
		End Sub

		Private Sub THREAD_SetImage()
			Try
				DoCreateHandle()

				BeginInvoke(Sub()
					            INVOKE_SetImage()
				            End Sub)
			Catch ex As Exception
				ErrorReporting.ReportError(ex)
			End Try
		End Sub

		Private Sub DoCreateHandle()
			Try
				' Make sure that the Handle gets created before BeginInvoke is used.
				If Not IsHandleCreated Then
					CreateHandle()
				End If
			Catch ex As Exception
				ErrorReporting.ReportError(ex)
			End Try
		End Sub

		Private Sub INVOKE_SetImage()
			SyncLock Me
				Try
					Dim oldImage As Image = imgFigure.Image
					If mImage Is Nothing Then
						imgFigure.Image = Nothing
					ElseIf imgFigure.Width <= mImage.Width And imgFigure.Height <= mImage.Height Then
						Dim preface As Double = 1
						Dim width As Integer = 1
						Dim height As Integer = 1
						Dim newsize As Integer = 1

						If mImage.Width > mImage.Height Then
							newsize = imgFigure.ClientSize.Width

							If newsize > mImage.Width Then
								newsize = mImage.Width
							End If
						Else
							newsize = imgFigure.ClientSize.Height

							If newsize > mImage.Height Then
								newsize = mImage.Height
							End If
						End If

						If mImage.Width > mImage.Height Then
							preface = mImage.Width / newsize
							width = newsize
							height = mImage.Height / preface
						Else
							preface = mImage.Height / newsize
							width = mImage.Width / preface
							height = newsize
						End If

						imgFigure.Image = mImage.GetThumbnailImage(width, height, Nothing, Nothing)
					Else
						' The image is smaller than the box in some dimension, so a full clone is
						' shown and Zoom mode scales it.
						imgFigure.Image = mImage.Clone
					End If
					' The old image was a copy made here, so disposing it leaves mImage intact.
					If oldImage IsNot Nothing Then oldImage.Dispose()
				Catch ex As Exception
					ErrorReporting.ReportError(ex)
					MsgBox("ZoomableImage::SetImage" & Environment.NewLine & ex.Message)
				End Try
			End SyncLock
		End Sub

		Private Sub ZoomableImage_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
			If Not mZoomActive Then
				imgFigure.Location = New Point(0, 0)
				imgFigure.Size = New Size(ClientSize.Width, ClientSize.Height)
			End If
		End Sub

		'http://www.vbforums.com/showthread.php?t=447931
		Private Sub pnlImage_SizeChanged(sender As Object, e As EventArgs) Handles imgFigure.SizeChanged
			StartImageResize()
		End Sub

		Private Sub StartImageResize()
			'modular thread 'to safe coding
			Dim t As New System.Threading.Thread(AddressOf THREAD_ResizeImage)
			t.Name = "ZoomableImage: ResizeImage"
			t.Start()
		End Sub

		Private Sub THREAD_ResizeImage()
			Try
				If mResizeHandler.MayHandle(200) Then
					SetImage()
				End If
			Catch ex As Exception
				ErrorReporting.ReportError(ex)
			End Try
		End Sub

		''' <summary>
		''' Clears the drag state so a double-click doesn't leave a drag running.
		''' </summary>
		Private Sub ZoomableImage_DoubleClick(sender As Object, e As System.EventArgs) Handles MyBase.DoubleClick, imgFigure.DoubleClick
			mDown = False

			RaiseEvent DoubleClick(sender, e)
		End Sub


#Region "Moving"

		Private Sub imgFigure_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, imgFigure.MouseDown
			mDown = True
			mDownX = e.X
			mDownY = e.Y

			imgFigure.Focus()
		End Sub

		Private Sub imgFigure_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, imgFigure.MouseUp
			mDown = False
		End Sub

		Private Sub imgFigure_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, imgFigure.MouseMove
			If mDown Then
				' e.X is relative to the sender. When the box raised the event, it moves with the
				' cursor, so the stored offset stays valid and only panel events update it.
				imgFigure.Left = imgFigure.Left + e.X - mDownX
				imgFigure.Top = imgFigure.Top + e.Y - mDownY
				If sender Is Me Then
					mDownX = e.X
					mDownY = e.Y
				End If
			End If
		End Sub

#End Region

#Region "Zooming"

		Private Sub FormBigFigure_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, imgFigure.KeyDown
			' Ctrl stays latched until a key other than Add or Subtract is released, so repeated
			' +/- presses keep zooming.
			If e.Control Then mCtrlDown = True
			Select Case e.KeyCode
				Case Keys.Add
					If mCtrlDown Then ZoomImage(1)
				Case Keys.Subtract
					If mCtrlDown Then ZoomImage(-1)
			End Select
		End Sub

		Private Sub FormBigFigure_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp, imgFigure.KeyUp
			If Not ((e.KeyCode = Keys.Add) Or (e.KeyCode = Keys.Subtract)) Then mCtrlDown = False
		End Sub

		Private Sub FormBigFigure_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel, imgFigure.MouseWheel
			If Not mCtrlDown Then Return
			' One wheel notch is 120, so a Delta of 240 gives 2 steps and -120 gives -1.
			Dim Steps As Integer = e.Delta / 120
			ZoomImage(Steps)
		End Sub

		Private Sub ZoomImage(ByVal Steps As Integer)
			Dim LSteps As Integer = 30
			' The step grows with height: a height of 400 gives 4 + 20 = 24 pixels per step, and a
			' height of 8000 gives 100, which stops all zooming.
			LSteps = imgFigure.Height / 100 + 20
			If LSteps >= 100 Then Return
			Dim newHeight As Integer = imgFigure.Height + Steps * LSteps
			Dim newWidth As Integer = imgFigure.Width + Steps * LSteps
			' Both new sides must exceed 20. Shifting by half the change keeps the centre in
			' place; with 24 pixels, the box grows by 24 and moves up and left by 12.
			If newHeight > 20 And newWidth > 20 Then
				imgFigure.Height = newHeight
				imgFigure.Width = newWidth
				imgFigure.Top -= Steps * LSteps / 2
				imgFigure.Left -= Steps * LSteps / 2
			End If
			mZoomActive = True
		End Sub

#End Region

	End Class

End Namespace
