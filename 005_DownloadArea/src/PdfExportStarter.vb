Imports SearchArea
Imports VelneZa
Imports VelneZa.SipPatentMember

Public Class PdfExportStarter

    ''' <summary>
    ''' Shared across all instances: set before the progress form opens, and cleared when that form
    ''' closes or when opening it throws.
    ''' </summary>
    Public Shared isRunning As Boolean

    Public Sub New()

    End Sub

    Public Sub Export(pat() As SipPatentMember, usrId As Long)

        Try
            DownloadArea.PdfExportStarter.isRunning = True
            Start(pat, usrId)
        Catch ex As Exception
            DownloadArea.PdfExportStarter.isRunning = False
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Public Sub Start(pat() As SipPatentMember, usrId As Long)
        Dim progress As FormPDFProgress = New FormPDFProgress(pat)
        ' Closing the progress form is the only way a successful start clears the flag.
        AddHandler progress.FormClosed, Sub(s, e) DownloadArea.PdfExportStarter.isRunning = False
        progress.Show()
    End Sub

End Class
