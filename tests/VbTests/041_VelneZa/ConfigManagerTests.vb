''' <summary>
''' Each start (028 ProxySettings.InitMessageComp, from the login window's load) checks config.ini
''' beside the program against the copy it saved at the start before. Under the test runner the
''' program's folder is the runner's; the shipped config.ini is put there unless one is.
''' </summary>
Public Class ConfigManagerTests

    <Fact>
    Public Sub SecondStartComparesTheShippedConfigWithTheSavedCopy()
        Dim target As String = Path.Combine(Windows.Forms.Application.StartupPath, "config.ini")
        Dim copied As Boolean = Not File.Exists(target)
        If copied Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "stubs", "config.ini"), target)
        Dim saved As String = Path.Combine(Windows.Forms.Application.UserAppDataPath, "MsgComp", "configSve.ini")
        If File.Exists(saved) Then File.Delete(saved) ' as before the first start
        Dim ex As Exception = Record.Exception(Sub()
                                                   Call New VelneZa.ConfigManager().Check4ConfigChanges()
                                                   Call New VelneZa.ConfigManager().Check4ConfigChanges()
                                               End Sub)
        If copied Then File.Delete(target)
        Assert.Null(ex)
    End Sub
End Class
