' ConfigManager keeps a copy of config.ini from the program's startup folder in a per-user
' application data folder, named configSve.ini. The constructor must run first: it resolves both
' paths and creates the copy's folder. Check4ConfigChanges then compares the dotted "version"
' value under "Portable" in both files. When the startup file is newer, the proxy settings saved
' in the copy are written into it. Afterwards the copy is refreshed. IniDefaultValues hands out
' fixed string defaults for connection settings.
Imports IxsaLix
Public Class ConfigManager

    ''' <summary>
    ''' Path to the config.ini file
    ''' </summary>
    Private pathConfig As String

    ''' <summary>
    ''' Path to the backupped configSve.ini file
    ''' </summary>
    Private pathConfigBackup As String


    ''' <summary>
    ''' initialise the object
    ''' </summary>
    Sub New()
        ' Both paths are fixed here, so Check4ConfigChanges always works on the same pair of files
        ' for the object's lifetime.
        Me.pathConfig = GetConfigPath()
        Me.pathConfigBackup = GetConfigBackupPath()

    End Sub


    ''' <summary>
    ''' get path to config.ini
    ''' </summary>
    Private Function GetConfigPath() As String

        GetConfigPath = System.Windows.Forms.Application.StartupPath & "\config.ini"

    End Function


    ''' <summary>
    ''' get path to configSve.ini
    ''' </summary>
    Private Function GetConfigBackupPath() As String
        Dim dir As String
        Dim version As String

        dir = System.Windows.Forms.Application.UserAppDataPath & "\MsgComp"
        ' If UserAppDataPath does not lie under the roaming ApplicationData folder, the path is
        ' rebuilt under ApplicationData. The rebuilt path includes the executing assembly's full
        ' version as a folder level.
        If dir.Contains(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)) = False Then
            version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
            dir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & "BELTETO GmbH\INavPortable\" & version & "\" & "MsgComp"
        End If

        ' The folder is created as soon as the path is resolved. File.Copy in Check4ConfigChanges
        ' needs an existing target directory.
        If Not System.IO.Directory.Exists(dir) Then
            System.IO.Directory.CreateDirectory(dir)
        End If

        GetConfigBackupPath = dir & "\configSve.ini"

    End Function


    ''' <summary>
    ''' check for changed config.ini and copy configuration if newer
    ''' </summary>
    Public Sub Check4ConfigChanges()

        ' Without config.ini nothing happens, and any existing copy stays as it is.
        If System.IO.File.Exists(pathConfig) Then

            If System.IO.File.Exists(pathConfigBackup) Then
                ' Values are merged only when both files exist and the startup file reports a
                ' higher version. Otherwise the startup file's values stand unchanged.
                If IsNewConfig() Then
                    ApplyChangedConfigValues(pathConfig, pathConfigBackup)
                End If
            End If

            ' The copy is overwritten on every call where config.ini exists. The next run
            ' therefore compares against the file as it is now, including any merged proxy values.
            System.IO.File.Copy(pathConfig, pathConfigBackup, True)
        End If
    End Sub


    ''' <summary>
    ''' has the config.ini a newer app version?
    ''' </summary>
    Private Function IsNewConfig() As Boolean
        Dim iniConfig As New IxsaLix.IniFile
        Dim vConfig As Integer, vConfigBak As Integer

        iniConfig = IniFile.Open(pathConfig)
        ' Dots are removed and the rest is parsed as one integer. For example, "2.1" becomes 21
        ' and "2.0" becomes 20.
        vConfig = Convert.ToInt32(iniConfig.GetValue("Portable", "version", "").Replace(".", "").Trim)

        iniConfig = IniFile.Open(pathConfigBackup)
        vConfigBak = Convert.ToInt32(iniConfig.GetValue("Portable", "version", "").Replace(".", "").Trim)

        ' Only a strictly greater number counts as new. With 21 against 20 the result is True,
        ' while equal versions give False.
        If vConfig > vConfigBak Then
            IsNewConfig = True
        Else
            IsNewConfig = False
        End If

    End Function


    ''' <summary>
    ''' overwrite all changed config values
    ''' </summary>
    ''' <param name="pathConfig">path to config.ini</param>
    ''' <param name="pathConfigBackup">path to configSve.ini</param>
    Private Sub ApplyChangedConfigValues(ByVal pathConfig As String, ByVal pathConfigBackup As String)
        Dim newVal(3) As String
        Dim iniConfigBak As New IxsaLix.IniFile
        Dim iniConfig As New IxsaLix.IniFile

        ' A copy that fails to load leaves config.ini untouched.
        If iniConfigBak.TryLoad(pathConfigBackup) Then

            ' try to load settings from configSve.ini
            newVal(0) = iniConfigBak.GetValue("Proxy", "ProxyName", "")
            newVal(1) = iniConfigBak.GetValue("Proxy", "ProxyPort", "")
            newVal(2) = iniConfigBak.GetValue("Proxy", "username", "")
            newVal(3) = iniConfigBak.GetValue("Proxy", "password", "")

            ' if there are no values under proxy then try it under the obsolete client section 
            If newVal(0) = "" And newVal(1) = "" And newVal(2) = "" And newVal(3) = "" Then
                newVal(0) = iniConfigBak.GetValue("Client", "ProxyName", "")
                newVal(1) = iniConfigBak.GetValue("Client", "ProxyPort", "")
                newVal(2) = iniConfigBak.GetValue("Client", "username", "")
                newVal(3) = iniConfigBak.GetValue("Client", "password", "")
            End If

            ' All four values are written under "Proxy", even empty ones, replacing whatever the
            ' new config.ini held there.
            If iniConfig.TryLoad(pathConfig) Then
                iniConfig.ValStr("Proxy", "ProxyName") = newVal(0)
                iniConfig.ValStr("Proxy", "ProxyPort") = newVal(1)
                iniConfig.ValStr("Proxy", "username") = newVal(2)
                iniConfig.ValStr("Proxy", "password") = newVal(3)
                iniConfig.Save()
            End If
        End If

    End Sub
End Class

''' <summary>
''' Every value is returned as a string, matching the form in which INI values are read and written.
''' </summary>
Public Class IniDefaultValues

    Sub New()

    End Sub

    ''' <summary>
    '''     default values for all connection specific values in the config.ini
    ''' </summary>
    Public Function GetTries2getSnStr() As String
        GetTries2getSnStr = "2"
    End Function

    Public Function GetTime2getSnStr() As String
        GetTime2getSnStr = "3"
    End Function

    Public Function GetTries2getPubKey() As String
        GetTries2getPubKey = "3"
    End Function

    Public Function GetTime2getPubKey() As String
        GetTime2getPubKey = "2"
    End Function

    Public Function GetTries2getMessage() As String
        GetTries2getMessage = "3"
    End Function

    Public Function GetTime2getMessage() As String
        GetTime2getMessage = "20"
    End Function

    Public Function GetSvrAdr() As String
        GetSvrAdr = "www.server.example"
    End Function
    Public Function GetWCFSvrAdr() As String
        GetWCFSvrAdr = "www.server.example"
    End Function

    Public Function GetPortNmbr() As String
        GetPortNmbr = "80"
    End Function
    Public Function GetWCFPortNmbr() As String
        GetWCFPortNmbr = "443"
    End Function

    Public Function GetResetConnection() As String
        GetResetConnection = "0"
    End Function

    Public Function GetResetConnectionTime() As String
        GetResetConnectionTime = "0"
    End Function

    Public Function GetTestConTimeout() As String
        GetTestConTimeout = "15"
    End Function

End Class
