''' <summary>
''' Runs the portable update. It first makes sure a proxy is set through ProxyManager, and the
''' shared proxyIsSet flag skips this on later runs. It then uses WebCall to download the package
''' from the configured Portable url into the working directory, starts
''' PortableUpdateExecutionV2.exe from the startup folder and exits the application. Each step
''' writes its status to frmUpdate.lblStat and pumps messages with DoEvents. A failed proxy setup or
''' download stops with a status message and leaves the application running. GetDownloadUrl appends
''' the file name directly, so the configured url needs a trailing slash.
''' </summary>
Public Class UpdateManager

    Public Sub UpdatePortable()

        Dim prxy As New ProxyManager
        Dim tl As New Tools
        Dim wc As New WebCall
        Dim fileNme As String = "WeldaBexStandalone.zip"
        Dim errMsg As String = ""

        If ProxyManager.proxyIsSet = False Then
            frmUpdate.lblStat.Text = "getting proxy information..."
            Application.DoEvents()

            If prxy.SetProxy() = False Then
                frmUpdate.lblStat.Text = "failed to get proxy information!"
                Application.DoEvents()
                Exit Sub
            End If
        End If

        frmUpdate.lblStat.Text = "downloading new portable version..."
        frmUpdate.progressBar.Maximum = 0
        frmUpdate.progressBar.Value = 0

        Application.DoEvents()

        If wc.DownloadFile(GetDownloadUrl(tl), fileNme, ProxyManager.proxy) = False Then
            frmUpdate.lblStat.Text = wc.errMsg
            Application.DoEvents()
            Exit Sub
        End If

        'start updateExecution
        frmUpdate.lblStat.Text = "starting PortableUpdateExecutionV2.exe"
        Application.DoEvents()
        Shell(IO.Path.Combine(Application.StartupPath, "PortableUpdateExecutionV2.exe"), AppWinStyle.NormalFocus)
        frmUpdate.lblStat.Text = "shutting down..."
        Application.DoEvents()
        Application.Exit()


    End Sub

    Private Function GetDownloadUrl(ByVal tool As Tools) As String
        Dim fPath As String = tool.GetConfigPath
        Dim url As String = tool.GetIniVal("config.ini", "Portable", "url", "http://www.updates-a.example/download/portable/", fPath)
        url = url & "WeldaBexStandalone.zip"
        Return url
    End Function

End Class
