' Shared helpers update the PDF button image and the figure progress bar. Each public method
' marshals its work onto the control's UI thread with Invoke. The matching private routine then
' sets images, fill percentages and localized text there.
Imports System.Windows.Forms
Imports Common.Controls

Public Class ImageControlHandler

  Public Shared Sub SetPDFEnabled(ByVal pdfButton As PictureBox, ByVal act As Integer)
    pdfButton.Invoke(New MethodInvoker(Sub() INV_SetPDFEnabled(pdfButton, act)))
  End Sub

  Public Shared Sub SetPDFEnabled(ByVal pdfButton As SipToolStripButtonControl, ByVal act As Integer)
    pdfButton.Invoke(New MethodInvoker(Sub() INV_SetPDFEnabled(pdfButton, act)))
  End Sub

  ''' <summary>
  ''' act 1 or 2 shows the normal PDF image and 3 the gray one; other values leave the image
  ''' unchanged.
  ''' </summary>
  Private Shared Sub INV_SetPDFEnabled(ByVal pdfButton As SipToolStripButtonControl, ByVal act As Integer)
    If (act = 1) Then
      pdfButton.Image = My.Resources.PDF_20
    ElseIf (act = 2) Then
      pdfButton.Image = My.Resources.PDF_20
    ElseIf (act = 3) Then
      pdfButton.Image = My.Resources.PDF_20_Gray
    End If
  End Sub

  Private Shared Sub INV_SetPDFEnabled(ByVal pdfButton As PictureBox, ByVal act As Integer)
    If (act = 1) Then
      pdfButton.Image = My.Resources.PDF_20
    ElseIf (act = 2) Then
      pdfButton.Image = My.Resources.PDF_20
    ElseIf (act = 3) Then
      pdfButton.Image = My.Resources.PDF_20_Gray
    End If
  End Sub

  Public Shared Sub ClearImageProgress(ByVal prgBar As SipProgressBar)
    prgBar.Invoke(New MethodInvoker(Sub() INV_ClearImageProgress(prgBar)))
  End Sub

  Private Shared Sub INV_ClearImageProgress(ByVal prgBar As SipProgressBar)
    prgBar.RedPercent = 0
    prgBar.GreenPercent = 0
    prgBar.GrayPercent = 0
    prgBar.Text = LngSelect.My.Resources.strings.searchingForFigures
  End Sub

  Public Shared Sub SetProg(ByVal prgBar As SipProgressBar, ByVal p As ProgressValue)
    SetProg(prgBar, p.Value, p.Max, p.IsFailedOrCancelled)
  End Sub

  ''' <summary>
  ''' The values are captured by the lambda and applied on the UI thread.
  ''' </summary>
  Public Shared Sub SetProg(ByVal prgBar As SipProgressBar, val As Integer, max As Integer, isFailedOrCancelled As Boolean)
    prgBar.Invoke(New MethodInvoker(Sub() INVOKE_SetProg(prgBar, val, max, isFailedOrCancelled)))
  End Sub

  Private Shared Sub INVOKE_SetProg(ByVal prgBar As SipProgressBar, val As Integer, max As Integer, isFailedOrCancelled As Boolean)
    Try
      If Not isFailedOrCancelled Then
        prgBar.RedPercent = 0
        prgBar.GreenPercent = 0
        prgBar.GrayPercent = 0
        prgBar.Text = val.ToString & "/" & max.ToString
        ' VB's / divides in floating point, so val 3 of max 8 gives 37.5, which Convert.ToInt32
        ' rounds to the even 38. A max of zero or less leaves green at 0 instead of dividing by
        ' it.
        If Not max <= 0 Then prgBar.GreenPercent = Convert.ToInt32((val / max) * 100)
      Else
        ' A failed or cancelled download shows the download-failed text with no green or red fill.
        prgBar.GreenPercent = 0
        prgBar.RedPercent = 0
        prgBar.Text = LngSelect.My.Resources.strings.downloadFailed
      End If
    Catch ex As Exception
      MsgBox("Error in invoke function SetProg: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub


  Public Shared Sub SetImageAvailable(ByVal prgBar As SipProgressBar, ByVal isAvailable As Boolean)
    prgBar.Invoke(New MethodInvoker(Sub() INV_SetImageAvailable(prgBar, isAvailable)))
  End Sub

  ''' <summary>
  ''' Resets all fills; the text then reports whether figures are loading or none exist.
  ''' </summary>
  Private Shared Sub INV_SetImageAvailable(ByVal prgBar As SipProgressBar, ByVal isAvailable As Boolean)
    prgBar.RedPercent = 0
    prgBar.GreenPercent = 0
    prgBar.GrayPercent = 0

    If isAvailable Then
      prgBar.Text = LngSelect.My.Resources.strings.loadingFigures
    Else
      prgBar.Text = LngSelect.My.Resources.strings.noFiguresAvailable
    End If
  End Sub

End Class
