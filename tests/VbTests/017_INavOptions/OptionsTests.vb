Imports INavOptions

''' <summary>
''' Points the user's application data folder (XDG_CONFIG_HOME under Mono) at one fresh folder for
''' the whole test run, so the options database and user.ini start from nothing. It is set once:
''' the option singletons keep the paths they first read.
''' </summary>
Public Class UserAppDataFixture
    Private Shared ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "inavopt_" & Guid.NewGuid().ToString("N"))

    Shared Sub New()
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
    End Sub
End Class

Public Class OptionsTests
    Implements IClassFixture(Of UserAppDataFixture)

    <Fact>
    Public Sub OptionsDatabaseIsCreatedOnceAndKeepsOptions()
        Dim ei As ExtendedInterface = ExtendedInterface.Default
        ei.InitOptionsDB()
        Assert.True(File.Exists(ei.OptionsDbPath))

        ei.SvePw = True
        SimpleInterface.Default.OptionText("lastSearch") = "it's new"
        ei.InitOptionsDB()

        Assert.True(Stored("SvePw").ValBool)
        Assert.Equal("it's new", Stored("lastSearch").ValText)
        ei.SvePw = False
        Assert.False(Stored("SvePw").ValBool)
    End Sub

    ''' <summary>
    ''' Reads through a fresh list, which has no cache and asks the database itself.
    ''' </summary>
    Private Shared Function Stored(ByVal name As String) As OptionValue
        Dim lst As New OptionList(OptionList.DatabaseType.Options)
        Return lst(name)
    End Function

    <Fact>
    Public Sub UserIniKeepsSettingsInItsFile()
        Dim ini As InavUserIni = InavUserIni.Instance
        Assert.Equal(5, ini.TimeOut)
        ini.Language = "DE"
        ini.TimeOut = 12
        ini.AutoLogin = True
        Assert.True(ini.IsGerman())
        Assert.Equal(12, ini.TimeOut)
        Assert.True(ini.AutoLogin)
        Assert.False(ini.OneTimeAutoLogin)
        Dim text As String = File.ReadAllText(Path.Combine(ExtendedInterface.AppDataPath, "user.ini"))
        Assert.Contains("timeout = 12", text)
        Assert.Contains("language = DE", text)
    End Sub

    <Fact>
    Public Sub CredentialStoreKeepsNameAndClearsPasswordWhenNotSaved()
        ExtendedInterface.Default.InitOptionsDB()
        Dim cs As New CredentialStore
        cs.SetLoginUsrNmePw("anna", "secret")
        cs.SetLoginUsrNmePw("bert", "pw2")
        cs.SetLoginUsrNmePw("anna", "")

        Dim last As CredentialStore.Credential = Nothing
        cs.Open()
        Dim lst As List(Of CredentialStore.Credential) = cs.GetCredentials(last)
        cs.Close()
        Assert.Equal(2, lst.Count)
        Assert.Equal("anna", last.UserName)
        Assert.Equal("", last.Password)
        Assert.Equal("pw2", lst.Find(Function(c) c.UserName = "bert").Password)
    End Sub
End Class
