' Applies a prepared update to another application's folder and then restarts that application.
' The constructor reads the target folder and the executable name from the command line. The first
' OK click runs Install, which calls ReadCommandfileList, then ProcessUpdate, then
' FindAndRemoveEmtpyFolders. That click flips m_bInstalled, so the next click calls
' RestartApplication instead. Each delete and copy is retried through kernel32 calls and logged to
' a protocol file in the update folder. The access-control helpers at the end are independent of
' this update path.
Imports System.IO
Imports System.IO.Compression
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Threading
Imports System.ComponentModel

Public Class frmUpdateExchange

    ''' <summary>
    ''' Shown in the window title together with the assembly name.
    ''' </summary>
    Const cVersion As String = "1.0.8"

    Private m_strCommandFile As String
    ''' <summary>
    ''' Folder this executable runs from. It holds Command.txt, the new files under their relative
    ''' names, and the protocol log.
    ''' </summary>
    Private m_strUpdateFolder As String
    ''' <summary>
    ''' First command-line argument; every relative name in the command file is resolved against it.
    ''' </summary>
    Private m_strTargetDirectory As String
    Private m_strApplicationName As String
    Private m_strUpdateExchangeAssemblyName As String
    Private m_bInstalled As Boolean
    Private Shared m_bHasFullrights As Boolean

    REM http://support.microsoft.com/kb/316609/en-us?fr=1
    Private Declare Sub Sleep Lib "kernel32" (ByVal _
       dwMilliseconds As Integer)

    REM http://www.syncro.co.uk/?page=Windows_API 
    Private Declare Function DeleteFile Lib "kernel32" _
      Alias "DeleteFileA" (ByVal lpFileName As String) As Boolean

    ''' <summary>
    ''' The last argument is passed as False, so an existing destination file is overwritten rather
    ''' than making the call fail.
    ''' </summary>
    Private Declare Function CopyFile Lib "kernel32.dll" Alias _
       "CopyFileA" (ByVal lpExistingFileName As String, ByVal _
       lpNewFileName As String, ByVal bFailIfExists As Boolean) As Boolean

    ''' <summary>
    ''' One line of the command file. ReadCommandfileList fills the name and type of each entry.
    ''' </summary>
    Private Structure SUpdateFileInfo
        Dim strName As String
        Dim eFileType As UpdateFileType
        Dim fileSize As Long
        Dim LastWriteTime As DateTime
        Dim strCheckSum As String
    End Structure

    ''' <summary>
    ''' The numeric values match the integer in the second tab-separated column of the command file.
    ''' </summary>
    Private Enum UpdateFileType
        eUpdateType_Unknown = -1
        eUpdateType_Delete = 0
        eUpdateType_Exchange = 1
        eUpdateType_New = 2
    End Enum

    ''' <summary>
    ''' Splits on any single character of strDelim and replaces the caller's array, so any
    ''' preallocated size is discarded. Adjacent delimiters yield empty parts: "a\\b" gives "a", "",
    ''' "b" and returns 3.
    ''' </summary>
    Private Function StringTokenize(ByVal strCheck As String, ByVal strDelim As String, ByRef strPart() As String) As Integer
        Dim i, Map() As Char
        Map = strDelim.ToCharArray()
        strPart = strCheck.Split(Map)   '' Split if found any of the delimeters in the map
        Return strPart.GetLength(0)
    End Function
    '==============================================
    'NAME:          CreateRecursiveSubFolders 
    'Parameters:    
    '               strRelFilePath...A path relative to sRootFolder, parts separated by backslash. The last part is treated as a file and omitted.
    '               sRootFolder......The folder below which the sub folders are created, without ending backslash
    'Return:        number of folders created
    Public Function CreateRecursiveSubFolders(ByVal strRelFilePath As String, ByVal sRootFolder As String) As Integer
        Dim i, k, RecursiveFoldersCreated As Integer

        Dim sCreatedPath As String
        Dim nDirectoryLevels As Integer = 0
        Dim nMask As String
        Dim strParse() As String
        i = Len(strRelFilePath)
        For k = 1 To i
            ' Each backslash marks one folder level, so the count of backslashes is the number of
            ' folders to create. Forward slashes are not counted here.
            If Mid(strRelFilePath, k, 1) = "\" Then nDirectoryLevels = nDirectoryLevels + 1
        Next
        ReDim strParse(nDirectoryLevels + 1)

        StringTokenize(strRelFilePath, "\", strParse)
        sCreatedPath = sRootFolder
        ' Example: "sub\lib\x.dll" has 2 backslashes, so root\sub and root\sub\lib are created and
        ' "x.dll" is skipped; the function returns 2 if neither folder existed.
        For k = 0 To nDirectoryLevels - 1 '' Last directory is not created because we do not know wether it is file or folder
            sCreatedPath = sCreatedPath & "\" & strParse(k)
            If Not Directory.Exists(sCreatedPath) Then
                Directory.CreateDirectory(sCreatedPath)
                RecursiveFoldersCreated = RecursiveFoldersCreated + 1
            End If
        Next
        Return RecursiveFoldersCreated
    End Function
    '=============================================================================
    'Remove last part of path
    'Input        string
    '             number of levels to reduce
    'Return        string
    Public Function ReducePathByLevels(ByVal strPath As String, ByVal nReduceDirectoryLevels As Integer) As String
        Dim strParse As String() = Nothing
        Dim i As Integer
        Dim strTemp As String = Nothing
        ' Splits on both slash kinds but rejoins with backslashes only, so "C:/a/b" reduced by 1
        ' becomes "C:\a". A trailing separator yields an empty last part, which counts as one
        ' level.
        StringTokenize(strPath, "/\", strParse)
        ' When the reduction removes every part, strTemp stays Nothing and that is returned.
        ' Example: "C:\a\b\c.txt" reduced by 1 keeps 3 of 4 parts, giving "C:\a\b".
        If strParse.GetLength(0) - nReduceDirectoryLevels > 0 Then
            strTemp = strParse(0)
            For i = 1 To strParse.GetLength(0) - nReduceDirectoryLevels - 1
                strTemp = strTemp + "\" + strParse(i)
            Next
        End If
        Return strTemp
    End Function

    Sub New()

        'This call is required by the designer.
        InitializeComponent()

        'Within new() "My.Application" command will direct to the source you intented. 
        'The main application is not yet running, so "My.Application" refers to the loader
        'application (UpdateExchange.exe) in the current directory.
        m_strUpdateFolder = My.Application.Info.DirectoryPath
        Dim strCommandLine As String = ""
        Try
            Dim mSplit As String()
            ' Element 0 is this program's own path, so the target folder is element 1 and the
            ' application name is element 2.
            mSplit = Environment.GetCommandLineArgs()
            ' Joined only so the error message can show what was actually passed.
            strCommandLine = String.Join(", ", mSplit)

            m_strTargetDirectory = Environment.GetCommandLineArgs()(1)
            m_strApplicationName = Environment.GetCommandLineArgs()(2)
        Catch e As Exception
            ' With fewer than two arguments, the index access throws and the process ends here
            ' before the form is shown.
            MsgBox(e.Message + vbCrLf + "Argument: '" + strCommandLine + "'" + vbCrLf + "UpdateExchange cannot be continued.", MsgBoxStyle.Critical)
            End
        End Try

        m_strCommandFile = m_strUpdateFolder + "\Command.txt"
        m_strUpdateExchangeAssemblyName = My.Application.Info.AssemblyName
        Me.Text = m_strUpdateExchangeAssemblyName + " - " + cVersion

        m_bInstalled = False

    End Sub

    Private Sub frmUpdateExchange_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Execute()

        ' One button does both jobs. The first click installs; after a successful install it
        ' restarts the updated application and ends this process.
        If Not m_bInstalled Then
            Install()
        Else
            If RestartApplication() Then
                End
            Else
                MsgBox("The application could not be started.", MsgBoxStyle.Critical)

            End If
        End If
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        Execute()
    End Sub

    Private Sub Install()

        Dim bRes As Boolean = False
        Dim strError As String = ""
        Dim UpdateFileList As New List(Of SUpdateFileInfo)

        ' Disabled for the whole update. It is re-enabled only on success, because a failure ends
        ' the process.
        cmdOK.Enabled = False

        If ReadCommandfileList(UpdateFileList, strError) Then
            If ProcessUpdate(UpdateFileList, strError) Then
                ' Runs after all entries are processed, so folders emptied by deletions are pruned
                ' too.
                FindAndRemoveEmtpyFolders(m_strTargetDirectory)

                LabelCmd.Text = "Update successful"
                cmdOK.Enabled = True
                cmdOK.Text = "Restart"
                m_bInstalled = True
                bRes = True

            End If
        End If

        If Not bRes Then
            ' Any failure in reading or processing ends the process, even when the target folder
            ' is left partly updated.
            MsgBox("The update could not be executed." + vbCrLf + strError, MsgBoxStyle.Critical)
            End
        End If
    End Sub

    Function RestartApplication() As Boolean

        Dim strAppPath As String = Path.Combine(m_strTargetDirectory, m_strApplicationName)
        Dim strNull As String

        strNull = Space(255)

        ' The Mid statement overwrites characters without changing the string's length. Shell
        ' therefore receives the path padded with spaces to 255 characters, and a longer path is
        ' cut at 255.
        Mid(strNull, 1, Len(strAppPath)) = strAppPath
        ' If Shell fails, control jumps to the message box and the function falls off its end,
        ' returning the default False; Execute then shows a second message.
        On Error GoTo ERROR_START_APP

        Shell(strNull)

        Return True
ERROR_START_APP:
        MsgBox(strAppPath + ": " + Err.Description, MsgBoxStyle.Critical)
    End Function

    Private Shared Function IsPathInsideFolder(ByVal strPath As String, ByVal strFolder As String) As Boolean
        If String.IsNullOrEmpty(strFolder) Then strFolder = "."
        ' The folder is normalised to a full path with exactly one trailing separator. Without
        ' that separator, "C:\App" would also match "C:\AppData\x". An empty folder argument
        ' stands for the current directory.
        Dim strBase As String = Path.GetFullPath(strFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
        Dim strFull As String = Path.GetFullPath(strPath)
        ' GetFullPath resolves ".." segments first, so "..\x.dll" under "C:\App" becomes
        ' "C:\x.dll" and fails the prefix test.
        Return strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function ProcessUpdate(ByVal UpdateFileList As List(Of SUpdateFileInfo), ByRef strErr As String) As Boolean

        Dim strTargetFilePath As String
        Dim bRes As Boolean = False
        Dim currentFile As SUpdateFileInfo = Nothing

        Dim nCount As Integer = 0

        ProgressBar1.Maximum = UpdateFileList.Count
        LabelDirectory.Text = m_strTargetDirectory
        LabelDirectory.Refresh()

        Dim strProtocolFile As String = Path.Combine(m_strUpdateFolder, "UpdateExchangeProtocol.txt")
        Dim nProtocolFile As Integer = FreeFile()
        ' Output mode truncates any protocol left by an earlier run, so the log covers only this
        ' update.
        FileOpen(nProtocolFile, strProtocolFile, OpenMode.Output)
        Try
            For Each updateFile As SUpdateFileInfo In UpdateFileList
                strTargetFilePath = Path.Combine(m_strTargetDirectory, updateFile.strName)
                currentFile = updateFile
                ' Both the destination and the source must stay inside their roots, because the
                ' same relative name is joined to each folder.
                If Not IsPathInsideFolder(strTargetFilePath, m_strTargetDirectory) OrElse
                    Not IsPathInsideFolder(Path.Combine(m_strUpdateFolder, updateFile.strName), m_strUpdateFolder) Then
                    strErr = "Invalid file name " & updateFile.strName
                    Print(nProtocolFile, strErr + vbCrLf)
                    Throw New System.Exception(strErr)
                End If
                ' Every entry type first removes an existing target. A Delete entry is therefore
                ' complete here, and Exchange or New then copies into the freed place.
                If File.Exists(strTargetFilePath) Then
                    If (File.GetAttributes(strTargetFilePath) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        ' Setting Normal clears all other attributes as well, not just ReadOnly.
                        File.SetAttributes(strTargetFilePath, FileAttributes.Normal)
                    End If
                    If Not WinApiDeleteFile(nProtocolFile, strTargetFilePath, strErr) Then
                        Print(nProtocolFile, strErr + vbCrLf)
                        Throw New System.Exception(strErr)
                    End If
                End If
                LabelItem.Text = updateFile.strName
                ' Lets the form repaint labels and the progress bar, since the loop runs on the UI
                ' thread.
                Application.DoEvents()
                REM handle updateFileList
                REM exchange file
                If updateFile.eFileType = UpdateFileType.eUpdateType_Exchange Or updateFile.eFileType = UpdateFileType.eUpdateType_New Then
                    REM Create sub folders if required
                    CreateRecursiveSubFolders(updateFile.strName, m_strTargetDirectory)
                    REM Copy file
                    Dim strSourceFilePath As String = Path.Combine(m_strUpdateFolder, updateFile.strName)
                    If Not WinApiCopyFile(nProtocolFile, strSourceFilePath, strTargetFilePath, strErr) Then
                        Print(nProtocolFile, strErr + vbCrLf)
                        Throw New System.Exception(strErr)
                    End If
                ElseIf updateFile.eFileType = UpdateFileType.eUpdateType_Delete Then
                Else
                    ' An unknown type is reached only after any existing target was already
                    ' deleted above.
                    Throw New System.Exception("Unknown update type for " & strTargetFilePath)
                End If
                nCount += 1
                ProgressBar1.Value = nCount
                ' Math.Round uses banker's rounding by default. For 8 entries, 1 done gives 12.5,
                ' shown as 12%, and 3 done gives 37.5, shown as 38%.
                LabelProgress.Text = String.Format("{0}% completed", Math.Round(CDbl(100 * nCount) / CDbl(UpdateFileList.Count), 0))
            Next
            LabelItem.Text = ""
            LabelItem.Refresh()
            bRes = True
        Catch ex As Exception
            ' Any exception, including an invalid name or a failed retry loop, ends the whole
            ' update. The message is prefixed with this function's name and suffixed with the
            ' entry being processed.
            strErr = "Error in function ProcessUpdate: " + ex.Message + " - " + currentFile.strName
        Finally
            FileClose(nProtocolFile)
        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' Expected format: one entry per line, the relative file name, a tab, then the integer type. A
    ''' missing file ends with False and an error text.
    ''' </summary>
    Private Function ReadCommandfileList(ByRef UpdateFileList As List(Of SUpdateFileInfo), ByRef strErr As String) As Boolean

        Dim bRes As Boolean = False
        Dim nFile As Integer = FreeFile()
        Try

            FileOpen(nFile, m_strCommandFile, OpenMode.Input)

            Do While Not (EOF(nFile))
                Dim strLine As String = LineInput(nFile)
                ' This preallocation is discarded, because StringTokenize assigns the array
                ' returned by Split.
                Dim strSplit() As String = New String(2) {}
                StringTokenize(strLine, ControlChars.Tab, strSplit)

                Dim updateFile As New SUpdateFileInfo
                updateFile.strName = strSplit(0)
                ' A line without a tab, including an empty line, has no element 1 and throws. A
                ' non-numeric type makes CInt throw. Either way the whole read returns False. Any
                ' integer is accepted here; values outside the enum are rejected later in
                ' ProcessUpdate.
                updateFile.eFileType = CInt(strSplit(1))
                UpdateFileList.Add(updateFile)
            Loop
            bRes = True
        Catch ex As Exception
            strErr = "Error in function ReadCommandfileList: " + ex.Message
        Finally
            FileClose(nFile)
        End Try
        Return bRes
    End Function

    Private Function WinApiCopyFile(ByVal nProtocolFile As Integer, ByVal strSourcePath As String, ByVal strDestPath As String, ByRef strErr As String) As Boolean
        Dim bRes As Boolean
        Dim nAttempt, nAttemptCount As Integer
        Dim nSleepTime As Long
        ' Paths under this program's folder are logged relative to it as ".\...", keeping the
        ' protocol readable.
        Dim strLogSource As String = strSourcePath.Replace(My.Application.Info.DirectoryPath, ".")
        Dim strLogTarget As String = strDestPath.Replace(My.Application.Info.DirectoryPath, ".")

        nAttempt = 0
        nAttemptCount = 5
        nSleepTime = 1000
        ' nAttempt is incremented before each try, so attempts 1 through 6 run. Sleeps follow
        ' attempts 1 to 4 only, giving about 4 seconds of waiting in total; attempts 5 and 6 run
        ' back to back.
        Do While nAttempt <= nAttemptCount
            nAttempt += 1
            Try
                Print(nProtocolFile, "Copy file from " + strLogSource + " to " + strLogTarget + " (" + CStr(nAttempt) + ". attempt)" + vbCrLf)
                If CopyFile(strSourcePath, strDestPath, False) Then
                    bRes = True
                    Return bRes
                End If
                If nAttempt < nAttemptCount Then
                    Sleep(nSleepTime)
                End If
            Catch ex As Exception
                ' Only an exception, not a False result from CopyFile, stops the retries early.
                strErr = ex.Message
                Return False
            End Try
        Loop
        strErr = "Failed to copy file!"
        Return False
    End Function
    ''' <summary>
    ''' Same retry pattern as WinApiCopyFile: up to 6 attempts, with a one-second pause after each
    ''' of the first 4.
    ''' </summary>
    Private Function WinApiDeleteFile(ByVal nProtocolFile As Integer, ByVal strFilePath As String, ByRef strErr As String) As Boolean
        Dim bRes As Boolean
        Dim nAttempt, nAttemptCount As Integer
        Dim nSleepTime As Long
        Dim strLogSource As String = strFilePath.Replace(My.Application.Info.DirectoryPath, ".")

        nAttempt = 0
        nAttemptCount = 5
        nSleepTime = 1000
        Do While nAttempt <= nAttemptCount
            nAttempt += 1
            Try
                Print(nProtocolFile, "Delete file " + strLogSource + " (" + CStr(nAttempt) + ". attempt)" + vbCrLf)
                If DeleteFile(strFilePath) Then
                    bRes = True
                    Return bRes
                End If
                If nAttempt < nAttemptCount Then
                    Sleep(nSleepTime)
                End If
            Catch ex As Exception
                strErr = ex.Message
                Return False
            End Try
        Loop
        strErr = "Failed to delete file!"
        Return False
    End Function

    ''' <summary>
    ''' The search root itself is deleted if it ends up with no files and no non-empty subfolders.
    ''' Only IOException is turned into a message box; other exceptions propagate to Install.
    ''' </summary>
    Public Function FindAndRemoveEmtpyFolders(ByVal strSearchDir As String) As Boolean
        Dim bRes As Boolean
        ' Collects the deleted paths, but the list is not returned to the caller.
        Dim listState As List(Of String) = New List(Of String)
        Try
            FindEmtpyFolders(strSearchDir, listState)
            bRes = True
        Catch e As IOException
            MsgBox("FindAndRemoveEmtpyFolders: " + e.Message, MsgBoxStyle.Critical)
            bRes = False
        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' Depth-first and post-order. Returns True only when strSearchDir itself was deleted, so the
    ''' parent can tell whether this child still holds content.
    ''' </summary>
    Public Function FindEmtpyFolders(ByVal strSearchDir As String, ByRef MyDirList As List(Of String)) As Boolean
        Dim bRes As Boolean

        Dim seachRootFolder = New DirectoryInfo(strSearchDir)
        Dim SearchOptions As SearchOption = SearchOption.TopDirectoryOnly

        Dim files As List(Of FileInfo) = New List(Of FileInfo)
        Dim directories As List(Of DirectoryInfo) = New List(Of DirectoryInfo)

        ' Both listings are taken before recursing, so a subfolder deleted during recursion still
        ' counts in directories but not as content.
        files.AddRange(seachRootFolder.GetFiles("*.*", SearchOptions))
        directories.AddRange(seachRootFolder.GetDirectories("*", SearchOptions))

        Dim bFilesFound As Boolean = False
        Dim bSubFolderNotEmpty As Boolean = False
        If files.Count <> 0 Then bFilesFound = True

        For Each myDirInfo As DirectoryInfo In directories
            If Not FindEmtpyFolders(myDirInfo.FullName, MyDirList) Then
                REM subfolder not empty
                bSubFolderNotEmpty = True
            End If
        Next

        ' A folder whose subfolders were all empty gets deleted too. Those subfolders are already
        ' gone, so the non-recursive Directory.Delete succeeds. Example: a\b\ with no files
        ' removes b, then a.
        If bFilesFound = False And bSubFolderNotEmpty = False Then
            Directory.Delete(strSearchDir)
            MyDirList.Add(strSearchDir)
            bRes = True
        Else
            bRes = False
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Inherited and explicit rules both count. Returns True only when some applicable Allow rule
    ''' carries all Full Control bits and no applicable Deny rule carries them all. A folder that
    ''' does not exist gives False.
    ''' </summary>
    Function HasFullRights(ByVal folder As String) As Boolean
        ' Get the current Windows user and System Principal
        Dim currentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
        ' The cast works only if the thread principal is a WindowsPrincipal; otherwise it throws.
        Dim currentPrincipal As WindowsPrincipal =
                CType(Thread.CurrentPrincipal, WindowsPrincipal)


        ' Check whether the passed folder actually exists at all.
        ' In theory, this should always be the case (if the calling code
        ' always passes or builds valid paths), but you never know.
        If (IO.Directory.Exists(folder)) Then

            ' Retrieve an object to manage the security of the folder
            Dim folderInfo As IO.DirectoryInfo = New IO.DirectoryInfo(folder)
            ' The two True arguments include explicit and inherited rules. Identities come back as
            ' SIDs so they can be tested with IsInRole.
            Dim accessRules As AuthorizationRuleCollection =
                            folderInfo.GetAccessControl().GetAccessRules(True, True,
                            GetType(System.Security.Principal.SecurityIdentifier))

            ' Initialize flags
            Dim hasFullControl As Boolean = False
            Dim blockedFullControl As Boolean = False


            ' Iterate over all rules found in the folders security settings
            For Each rule As FileSystemAccessRule In accessRules

                ' Check whether the current rule applies to the current user
                If currentUser.Equals(rule.IdentityReference) Or
                    currentPrincipal.IsInRole(CType(rule.IdentityReference, SecurityIdentifier)) Then

                    ' Only need to investigate if relevant rule is about denying or allowing access
                    If rule.AccessControlType.Equals(AccessControlType.Deny) Then

                        ' A Deny rule was found for the current user - now check if we have Full Control
                        If ((rule.FileSystemRights And FileSystemRights.FullControl) = FileSystemRights.FullControl) Then
                            blockedFullControl = True
                        End If

                    ElseIf rule.AccessControlType.Equals(AccessControlType.Allow) Then

                        ' A Allow rule was found for the current user - now check if we have Full Control
                        If ((rule.FileSystemRights And FileSystemRights.FullControl) = FileSystemRights.FullControl) Then
                            hasFullControl = True
                        End If

                    End If


                End If

            Next


            ' The user has full control if he has explicit allow fullcontrol, but is not specifically forbidden to have
            ' full control through a separate Deny rule
            If (hasFullControl And Not blockedFullControl) Then
                Return True
            Else
                Return False
            End If

        Else
            Return False

        End If

    End Function

    ' Set full rights to specified user on specfied folder
    Public Sub SetFullRightsToDirectory(ByVal folder As String, ByVal UserAccountName As String)

        ' Adds one Allow rule for the combined mask through AddDirectorySecurity, which also sets
        ' the rule's inheritance.
        AddDirectorySecurity(folder, UserAccountName, FileSystemRights.FullControl Or
                             FileSystemRights.ReadAndExecute Or
                             FileSystemRights.Read Or
                             FileSystemRights.CreateFiles Or
                             FileSystemRights.CreateDirectories,
                             AccessControlType.Allow)

    End Sub


    ' Remove full rights from specified user on specfied folder
    Public Sub RemoveFullRightsToDirectory(ByVal folder As String, ByVal UserAccountName As String)

        ' Asks for removal of Allow Full Control for the account through a rule built without
        ' inheritance flags.
        RemoveDirectorySecurity(folder, UserAccountName, FileSystemRights.FullControl, AccessControlType.Allow)

    End Sub



    Public Sub AddDirectorySecurity(ByVal DirectoryName As String, ByVal UserAccount As String, ByVal Rights As FileSystemRights, ByVal AccessType As AccessControlType)


        Dim dInfo As New IO.DirectoryInfo(DirectoryName)
        Dim dSecurity As DirectorySecurity

        ' Read outside the Try, so a failure to read the folder's security propagates instead of
        ' showing a message.
        dSecurity = dInfo.GetAccessControl()

        ' ContainerInherit plus ObjectInherit with NoPropagateInherit makes the rule apply to the
        ' folder and its direct files and subfolders, but not to deeper levels. Only access and
        ' security exceptions are shown as messages; others propagate.
        Try
            ' Add the FileSystemAccessRule to the security settings.


            dSecurity.AddAccessRule(New FileSystemAccessRule(UserAccount, Rights, InheritanceFlags.ContainerInherit Or
                                                             InheritanceFlags.ObjectInherit,
                                                             PropagationFlags.NoPropagateInherit, AccessType))
            ' Set the new access settings.

            dInfo.SetAccessControl(dSecurity)
        Catch ex As UnauthorizedAccessException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Catch ex As Security.SecurityException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike AddDirectorySecurity, this rule has no inheritance flags, so it applies to the folder
    ''' itself only.
    ''' </summary>
    Public Sub SetAccessRule(ByVal DirectoryName As String, ByVal UserAccount As String)
        'Assign Directory
        Dim dirName As String = DirectoryName
        Try
            'Get the Access control
            Dim dSecurity As DirectorySecurity = System.IO.Directory.GetAccessControl(dirName)
            'Prepare the rule
            Dim fsAccessRule As FileSystemAccessRule = New FileSystemAccessRule(UserAccount, System.Security.AccessControl.FileSystemRights.FullControl, AccessControlType.Allow)
            'Add the rule
            dSecurity.AddAccessRule(fsAccessRule)
            'Apply the new access settings
            System.IO.Directory.SetAccessControl(dirName, dSecurity)
        Catch ex As UnauthorizedAccessException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Catch ex As Security.SecurityException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Reading the security object happens before the Try, so only the removal and the write-back
    ''' have their access or security exceptions shown as messages.
    ''' </summary>
    Public Sub RemoveDirectorySecurity(ByVal DirectoryName As String, ByVal Account As String, ByVal Rights As FileSystemRights, ByVal AccessType As AccessControlType)


        Dim dInfo As New IO.DirectoryInfo(DirectoryName)
        Dim dSecurity As DirectorySecurity

        dSecurity = dInfo.GetAccessControl()

        Try
            ' Remove the FileSystemAccessRule from the security settings.


            dSecurity.RemoveAccessRule(New FileSystemAccessRule(Account, Rights, AccessType))
            ' Set the new access settings.

            dInfo.SetAccessControl(dSecurity)
        Catch ex As UnauthorizedAccessException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Catch ex As Security.SecurityException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
