Imports SearchArea
Imports VelneZa
Imports VelneZa.SipPatentMember

Public Class PdfExportStarter

    Public Shared isRunning As Boolean

    Public Sub New()

    End Sub

    Public Sub Export(pat() As SipPatentMember, usrId As Long)

        Try
            DownloadArea.PdfExportStarter.isRunning = True
            Start(pat, usrId)
            DownloadArea.PdfExportStarter.isRunning = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Public Sub Start(pat() As SipPatentMember, usrId As Long)
        Dim progress As FormPDFProgress = New FormPDFProgress(pat)
        progress.Show()
    End Sub

End Class
