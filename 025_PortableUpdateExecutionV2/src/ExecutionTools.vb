' Provides the two file steps of the update: emptying the startup folder and unpacking the archive
' into it. The archive, the zip library and the updater keep their files in that folder across
' both steps. Both functions report failure by returning False with a message in the ByRef errMsg.
' An error on a single file or entry is shown in a message box instead, and the loop goes on.
' Extraction reads the archive twice, first to count entries and then to write them, and drives
' the form's progress bar directly.
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Runtime.InteropServices

''' <summary>
''' Several tools useful to update portable.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class ExecutionTools

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Removes all folders and files from Standalone directory.
    ''' </summary>
    Public Function ClearPortableStandAloneDirectory(ByRef errMsg As String) As Boolean
        ' Files are handled first and subfolders second, each with its own loop.
        Dim filesPath() As String, directoriesPath() As String
        Dim i As Integer
        Dim directoryPath As String

        Try
            i = 0

            ' Fails at once when the startup folder is missing, so nothing is deleted.
            If System.IO.Directory.Exists(Application.StartupPath) = False Then
                errMsg = "ClearPortableStandAloneDirectory failed: '" & Application.StartupPath & "' does not exist!"
                Return False
            End If

            filesPath = System.IO.Directory.GetFiles(Application.StartupPath)
            For i = 0 To filesPath.Count - 1
                ' Contains matches anywhere in the full path, so any file whose path includes one
                ' of these names is kept as well.
                If filesPath(i).Contains("WeldaBexStandalone.zip") Or filesPath(i).Contains("ICSharpCode.SharpZipLib.dll") Or filesPath(i).Contains("PortableUpdateExecutionV2.exe") Then Continue For  'do not delete
                If System.IO.File.Exists(filesPath(i)) Then
                    Try
                        System.IO.File.Delete(filesPath(i))
                    Catch ex As Exception
                        ' A locked or protected file is only reported here. The loop continues and
                        ' the function still returns True.
                        MsgBox(ex.Message)
                    End Try
                End If
            Next

            directoriesPath = System.IO.Directory.GetDirectories(Application.StartupPath)
            For Each directoryPath In directoriesPath
                If System.IO.Directory.Exists(directoryPath) Then
                    Try
                        ' Recursive delete removes each subfolder with everything below it.
                        System.IO.Directory.Delete(directoryPath, True)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            Next

            Return True

        Catch ex As Exception
            errMsg = "ClearPortableStandAloneDirectory failed: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Extracts files from portable zip file.
    ''' </summary>
    ''' <param name="sourceFile">portable zip file.</param>
    ''' <param name="destPath">the current path.</param>
    Public Function ExtractingFiles(ByVal sourceFile As String, ByVal destPath As String, ByRef errMsg As String) As Boolean
        Dim zipInStream As ZipInputStream = Nothing
        Dim zBuffer As Byte()
        Dim outStream As System.IO.FileStream = Nothing
        Dim size As Integer
        Dim curFile As String
        Dim curFileCount As Integer

        Try
            curFileCount = 0
            curFile = ""
            errMsg = ""

            If System.IO.File.Exists(sourceFile) = False Then
                errMsg = "ExtractingFiles failed: '" & sourceFile & "' does not exist!"
                Return False
            End If

            ' ZipInputStream reads forward only, so this first pass just counts entries for the
            ' progress bar maximum.
            zipInStream = New ZipInputStream(System.IO.File.OpenRead(sourceFile))

            zBuffer = New Byte(2047) {}

            'get the counts of the files
            Dim entry As ZipEntry
            While (True)
                entry = zipInStream.GetNextEntry()
                If entry Is Nothing Then
                    Exit While
                End If

                curFileCount = curFileCount + 1

            End While

            ' The count pass leaves the stream at its end, so it is closed and the file is opened
            ' again for extraction.
            zipInStream.Close()

            zipInStream = New ZipInputStream(System.IO.File.OpenRead(sourceFile))
            frmExecution.progressBar.Maximum = curFileCount
            frmExecution.progressBar.Minimum = 0
            'starts to extracting the zip file
            curFileCount = 0
            Dim newFilePath As String

            While (True)
                entry = zipInStream.GetNextEntry()
                If entry Is Nothing Then
                    Exit While
                End If

                ' Entry names use forward slashes and are converted to Windows separators. For
                ' example, "Standalone/bin/a.dll" becomes "Standalone\bin\a.dll".
                curFile = entry.Name.Replace("/", "\").Trim
                If curFile.StartsWith("Standalone\") Then
                    ' 11 is the length of "Standalone\", so the example above becomes "bin\a.dll"
                    ' and lands directly under destPath.
                    curFile = curFile.Substring(11, curFile.Length - 11)
                End If

                ' These names are never written, so the running updater, its zip library and the
                ' existing options.db keep their current files. Skipped entries still advance the
                ' progress bar.
                If Not (curFile = "ICSharpCode.SharpZipLib.dll" Or _
                    curFile = "PortableUpdateExecutionV2.exe" Or _
                    curFile = "options.db") Then

                    newFilePath = destPath & "\" & curFile
                    Try

                        ' Resolves the full target path and rejects entries, such as ones
                        ' containing "..\", that would land outside destPath.
                        If Not IsPathInsideDirectory(newFilePath, destPath) Then
                            Throw New System.IO.IOException("Entry '" & entry.Name & "' lies outside of '" & destPath & "'.")
                        End If

                        ' Directory entries end with a separator. A file entry's folder is created
                        ' when it does not exist yet.
                        If curFile.EndsWith("\") Then
                            'this entry is for directory
                            If System.IO.Directory.Exists(newFilePath) = False Then
                                System.IO.Directory.CreateDirectory(newFilePath)
                            End If
                        Else
                            'this entry is for file
                            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(newFilePath))
                            ' The buffer size of 2048 matches zBuffer.
                            outStream = System.IO.File.Create(newFilePath, 2048)
                            While (True)
                                ' Read returns 0 at the end of the current entry, not at the end
                                ' of the archive.
                                size = zipInStream.Read(zBuffer, 0, 2048)
                                If size = 0 Then
                                    Exit While
                                End If
                                outStream.Write(zBuffer, 0, size)
                            End While

                            outStream.Close()
                        End If

                    Catch ex As Exception
                        ' Closes a partly written file so it is not left open. errMsg records the
                        ' failure, and the loop moves on to the next entry.
                        If outStream IsNot Nothing Then outStream.Close()
                        MsgBox(ex.Message)
                        errMsg = "ExtractingFiles failed: " & ex.Message
                    End Try
                End If

                ' Counts every entry, including skipped and failed ones, so the bar reaches the
                ' maximum set by the count pass.
                curFileCount = curFileCount + 1
                frmExecution.progressBar.Value = curFileCount
                Application.DoEvents()
            End While


            zipInStream.Close()
            ' An entry that failed keeps the archive, so the update can run again.
            If errMsg <> "" Then Return False
            ' The archive is deleted only after a run with no failed entry.
            System.IO.File.Delete(sourceFile)
            Return True

        Catch ex As Exception
            ' Covers failures outside the per-entry handler, such as opening or reading the
            ' archive.
            If zipInStream IsNot Nothing Then zipInStream.Close()
            errMsg = "ExtractingFiles failed: " & ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Appends one separator to the trimmed base so that a sibling folder does not match. For
    ''' example, with base "C:\app", "C:\app\x" passes but "C:\appX\x" fails. The comparison ignores
    ''' case.
    ''' </summary>
    Private Shared Function IsPathInsideDirectory(ByVal path As String, ByVal basePath As String) As Boolean
        Dim baseFull As String = System.IO.Path.GetFullPath(basePath).TrimEnd("\"c, "/"c) & System.IO.Path.DirectorySeparatorChar
        Dim pathFull As String = System.IO.Path.GetFullPath(path)
        Return pathFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
