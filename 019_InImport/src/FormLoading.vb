''' <summary>
''' Shows loading progress as a percentage on the form's progress bar.
''' </summary>
Public Class FormLoading

    Public Sub SetProgBarVal(ByVal val As Long, ByVal maxVal As Long)
        ' maxVal must be nonzero; for example, 25 of 200 gives 12.5, which CInt rounds to 12.
        progBar.GrayPercent = CInt(val / maxVal * 100)
        progBar.Refresh()
        ' Lets the form repaint while long work holds the UI thread.
        Application.DoEvents()
    End Sub

End Class
