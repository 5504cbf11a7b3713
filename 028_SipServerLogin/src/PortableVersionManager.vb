''' <summary>
''' Detects and applies updates of the portable build. NewClickOnceVersionAvailable stores the
''' current ClickOnce deployment in appDeploy and asks it for an update, so it must run before
''' UpdateClickOnceVersion, which shows a progress form, applies the update, waits two seconds and
''' restarts. NewVersionAvailable probes the download URL from config.ini for the manifest of the
''' running version, taken from the login form's version label with dots turned into underscores
''' ("3.2.1" becomes INavPortable_3_2_1); a readable manifest means no new version, and any failure,
''' a 404 included, reports one. GetVer strips the dots, so "3.2.1" gives 321.
''' </summary>
Public Class PortableVersionManager
    Private appDeploy As Object

    Public Function NewClickOnceVersionAvailable() As Boolean
        Try
            appDeploy = System.Deployment.Application.ApplicationDeployment.CurrentDeployment
            Dim info As System.Deployment.Application.UpdateCheckInfo = appDeploy.CheckForDetailedUpdate()
            If (info.UpdateAvailable) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

    Public Sub UpdateClickOnceVersion()
        Dim frm As FormClickOnceUpdate = Nothing
        Try
            frm = New FormClickOnceUpdate
            frm.Show()
            Application.DoEvents()
            appDeploy.Update()
            frm.lblMsg.Text = "Invention Navigator Portable has been updated." & System.Environment.NewLine & "restarting now..."
            Application.DoEvents()
            Threading.Thread.Sleep(2000)
            frm.Close()
            Application.Restart()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            If frm IsNot Nothing Then frm.Close()
            MsgBox("Update failed: " & ex.Message)
        End Try
    End Sub

    Public Function NewVersionAvailable() As Boolean
        Dim inifile As String = Windows.Forms.Application.StartupPath() & "\config.ini"
        Dim ini As New IxsaLix.IniFile
        If Not ini.TryLoad(inifile) Then
            Throw New Exception("could not read " & inifile)
        End If
        Dim url As String = ini.GetValue("Portable", "url", "http://www.vendor.example/download/inav/portable/")
        url = url & "Application%20Files/INavPortable_"
        Dim vergleichVer As String = GetCurrentVer()
        Dim client As New System.Net.WebClient
        Dim proxy As VelneZa.MessageCompClient.CustomProxyCfg = VelneZa.MessageCompClient.CustomProxyCfg.Default().GetCfg()
        client.Proxy = proxy.GetProxy()

        Try
            client.OpenRead(url & vergleichVer & "/INavPortable.application").Close()
            Return False
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            If ex.Message.Contains("404") Then Return True
            MsgBox("NewVersionAvailable: " & url & vergleichVer & "/INavPortable.application" & Environment.NewLine & Environment.NewLine & ex.Message)
            Return True
        Finally
            client.Dispose()
        End Try
    End Function

    Private Function GetCurrentVer() As String
        Dim vergleichVer As String = FormLogin.lblVersion.Text.Trim
        vergleichVer = vergleichVer.Replace(".", "_")
        Return vergleichVer
    End Function

    Public Function GetVer() As Integer
        Dim vergleichVer As String = FormLogin.lblVersion.Text.Trim
        vergleichVer = vergleichVer.Replace(".", "")
        Return Convert.ToInt32(vergleichVer)
    End Function

End Class
