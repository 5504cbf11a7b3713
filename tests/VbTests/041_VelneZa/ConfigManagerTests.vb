''' <summary>
''' Each start (028 ProxySettings.InitMessageComp, from the login window's load) checks config.ini
''' beside the program against the copy it saved at the start before. Under the test runner the
''' program's folder is the runner's; the shipped config.ini is put there unless one is.
''' </summary>
Public Class ConfigManagerTests
    Private ReadOnly target As String = Path.Combine(Windows.Forms.Application.StartupPath, "config.ini")
    Private ReadOnly shipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "stubs", "config.ini")
    Private ReadOnly saved As String = Path.Combine(Windows.Forms.Application.UserAppDataPath, "MsgComp", "configSve.ini")

    <Fact>
    Public Sub SecondStartComparesTheShippedConfigWithTheSavedCopy()
        Dim copied As Boolean = Not File.Exists(target)
        If copied Then File.Copy(shipped, target)
        If File.Exists(saved) Then File.Delete(saved) ' as before the first start
        Dim ex As Exception = Record.Exception(Sub()
                                                   Call New VelneZa.ConfigManager().Check4ConfigChanges()
                                                   Call New VelneZa.ConfigManager().Check4ConfigChanges()
                                               End Sub)
        If copied Then File.Delete(target)
        Assert.Null(ex)
    End Sub

    <Fact>
    Public Sub ANewerConfigKeepsTheSavedProxy()
        Dim before As String = If(File.Exists(target), File.ReadAllText(target), Nothing)
        File.WriteAllText(target, File.ReadAllText(shipped).Replace("version=1.0.0.0", "version=1.0.0.1"))
        Directory.CreateDirectory(Path.GetDirectoryName(saved))
        File.WriteAllText(saved, "[Portable]" & vbLf & "version=1.0.0.0" & vbLf & "[Proxy]" & vbLf & "ProxyName=proxy.local" & vbLf &
                          "ProxyPort=3128" & vbLf & "username=usr" & vbLf & "password=pwd" & vbLf)
        Try
            Call New VelneZa.ConfigManager().Check4ConfigChanges()
            Dim config As IxsaLix.IniFile = IxsaLix.IniFile.Open(target)
            Assert.Equal({"proxy.local", "3128", "usr", "pwd"},
                         {config.ValStr("Proxy", "ProxyName"), config.ValStr("Proxy", "ProxyPort"), config.ValStr("Proxy", "username"), config.ValStr("Proxy", "password")})
        Finally
            If before Is Nothing Then File.Delete(target) Else File.WriteAllText(target, before)
        End Try
    End Sub
End Class
