Imports System.IO
Imports System.IO.Compression
Imports System.Net

''' <summary>
''' Checks the update location (config.ini [Update] URL, a web or local folder) for a newer version
''' of the program and prepares its installation: the package is unpacked into an update folder
''' with a Command.txt, UpdateExchange.exe is started from there with the install folder and the
''' program's file name, and AppClose asks the running program to close.
''' The available version is the text of the file named like the package with the extension .txt.
''' </summary>
Public Class CUpdatePreparator

    Public Shared Event AppClose()

    Public m_IsDevenv As Boolean
    Public m_ClientVersion As String

    Private m_strAppDataPath As String
    Private m_strInstallPath As String
    Private m_strUpdateUrl As String
    Private m_strTemplateName As String

    Public Sub New(ByVal strAppDataPath As String, ByVal strInstallPath As String, ByVal strUpdateUrl As String, ByVal strTemplateName As String)
        m_strAppDataPath = strAppDataPath
        m_strInstallPath = strInstallPath
        m_strUpdateUrl = strUpdateUrl
        m_strTemplateName = strTemplateName
    End Sub

    ''' <summary>
    ''' A non-empty name replaces the package named in config.ini.
    ''' </summary>
    Public Sub SetSpecialUpdateTemplate(ByVal strTemplateName As String)
        If Not String.IsNullOrEmpty(strTemplateName) Then m_strTemplateName = strTemplateName
    End Sub

    ''' <summary>
    ''' At program start the check runs only with auto update on and stays silent unless a newer
    ''' version is found; a check by the user always answers.
    ''' </summary>
    Public Sub Check4Update(ByVal bAtProgramStart As Boolean, ByVal bAutoUpdate As Boolean)
        If bAtProgramStart And Not bAutoUpdate Then Exit Sub
        Try
            Dim strVersion As String
            Using wc As New WebClient
                strVersion = wc.DownloadString(GetUpdateUri(Path.ChangeExtension(m_strTemplateName, "txt"))).Trim
            End Using
            If Not IsNewerVersion(strVersion, m_ClientVersion) Then
                If Not bAtProgramStart Then MsgBox("No update available, version " & m_ClientVersion & " is up to date.", MsgBoxStyle.Information)
                Exit Sub
            End If
            If MsgBox("Version " & strVersion & " is available. The program will be closed for the update." & vbCrLf & "Install it now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub

            Dim strExchange As String = PrepareUpdateFolder()
            Dim strAppName As String = Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location)
            Process.Start(strExchange, """" & m_strInstallPath & """ """ & strAppName & """")
            RaiseEvent AppClose()
        Catch ex As Exception
            If Not bAtProgramStart Then MsgBox("Update failed: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Compares dotted versions by number, a missing part counting as 0 ("1.10" is newer than
    ''' "1.9", "2.0" equals "2.0.0.0").
    ''' </summary>
    Public Shared Function IsNewerVersion(ByVal strAvailable As String, ByVal strCurrent As String) As Boolean
        Return NormalizeVersion(strAvailable) > NormalizeVersion(strCurrent)
    End Function

    Private Shared Function NormalizeVersion(ByVal strVersion As String) As Version
        Dim v As New Version(strVersion.Trim)
        Return New Version(v.Major, v.Minor, Math.Max(v.Build, 0), Math.Max(v.Revision, 0))
    End Function

    ''' <summary>
    ''' A relative URL is taken from the program folder.
    ''' </summary>
    Private Function GetUpdateUri(ByVal strFile As String) As Uri
        Dim baseUri As New Uri(New Uri(AppDomain.CurrentDomain.BaseDirectory), m_strUpdateUrl)
        Return New Uri(baseUri, strFile)
    End Function

    ''' <summary>
    ''' Unpacks the package into [AppData]\Update the way the portable package is laid out (the
    ''' "Standalone\" prefix is stripped, options.db is skipped), lists each file in Command.txt as
    ''' exchange (1) or new (2) for the install folder, and copies UpdateExchange.exe beside them,
    ''' since frmUpdateExchange reads Command.txt and the files from its own folder.
    ''' </summary>
    Private Function PrepareUpdateFolder() As String
        Dim strUpdateFolder As String = Path.Combine(m_strAppDataPath, "Update")
        If Directory.Exists(strUpdateFolder) Then Directory.Delete(strUpdateFolder, True)
        Directory.CreateDirectory(strUpdateFolder)

        Dim strPackage As String = Path.Combine(strUpdateFolder, Path.GetFileName(m_strTemplateName))
        Using wc As New WebClient
            wc.DownloadFile(GetUpdateUri(m_strTemplateName), strPackage)
        End Using

        Dim lstCommands As New List(Of String)
        Dim strBase As String = Path.GetFullPath(strUpdateFolder) & Path.DirectorySeparatorChar
        Using zip As ZipArchive = ZipFile.OpenRead(strPackage)
            For Each entry As ZipArchiveEntry In zip.Entries
                Dim strName As String = entry.FullName.Replace("\", "/")
                If strName.StartsWith("Standalone/") Then strName = strName.Substring(11)
                If strName = "" OrElse strName.EndsWith("/") OrElse strName = "options.db" Then Continue For

                Dim strRel As String = strName.Replace("/"c, Path.DirectorySeparatorChar)
                Dim strFile As String = Path.GetFullPath(Path.Combine(strUpdateFolder, strRel))
                If Not strFile.StartsWith(strBase, StringComparison.OrdinalIgnoreCase) Then
                    Throw New IOException("Entry '" & entry.FullName & "' lies outside of '" & strUpdateFolder & "'.")
                End If
                Directory.CreateDirectory(Path.GetDirectoryName(strFile))
                entry.ExtractToFile(strFile, True)

                lstCommands.Add(strName.Replace("/", "\") & vbTab & If(File.Exists(Path.Combine(m_strInstallPath, strRel)), "1", "2"))
            Next
        End Using
        File.Delete(strPackage)
        File.WriteAllLines(Path.Combine(strUpdateFolder, "Command.txt"), lstCommands)

        Dim strSelf As String = GetType(CUpdatePreparator).Assembly.Location
        Dim strExchange As String = Path.Combine(strUpdateFolder, Path.GetFileName(strSelf))
        If Not File.Exists(strExchange) Then File.Copy(strSelf, strExchange)
        Return strExchange
    End Function

End Class
