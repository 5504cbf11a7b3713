Imports System.IO
Imports Common.Diagnostics

Namespace FileSystem
    Public Class SipFolder
        Inherits SipFileSystemItem
        Public Folder As DirectoryInfo
        Public IsComputer As Boolean = False
        Public IsDrive As Boolean = False

        Public Sub New(ByVal inFolder As String)
            FullPath = inFolder
            Try
                ' The match ignores case and surrounding spaces, but FullPath keeps the untrimmed
                ' text.
                If inFolder.Trim.ToLower.Equals("file://") Then
                    IsComputer = True
                    Name = "Computer"
                    SetIcon(inFolder)
                    Attributes = 0
                Else
                    IsComputer = False
                    ' For a missing path, Folder stays Nothing, so GetDirectories and GetFiles end
                    ' in the catch and return empty arrays.
                    If Directory.Exists(inFolder) Then
                        Folder = New IO.DirectoryInfo(inFolder)
                        SetIcon(inFolder)
                        Name = Folder.Name
                        Attributes = Folder.Attributes
                    End If
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        End Sub

        Public Sub New(ByVal inDrive As DriveInfo)
            Name = inDrive.Name
            FullPath = inDrive.Name
            Attributes = 0
            IsDrive = True

            ' CD and RAM drives take their icons from SystemIcons through shell32, and other
            ' drives get theirs from the root path.
            If DriveTypeContains(inDrive.DriveType, DriveType.CDRom) Then
                SetIconFromShell32(SystemIcons.CDRom)
            ElseIf DriveTypeContains(inDrive.DriveType, DriveType.Ram) Then
                SetIconFromShell32(SystemIcons.RAM)
            Else
                SetIcon(inDrive.Name)
            End If


            ' A drive that is not ready, such as an empty CD drive, fails this check and keeps
            ' Folder as Nothing.
            If Directory.Exists(FullPath) Then
                Folder = New IO.DirectoryInfo(FullPath)
            End If
        End Sub

        ''' <summary>
        ''' For the defined DriveType values, the And test matches only the same value: Fixed (3)
        ''' And CDRom (5) gives 1, not 5.
        ''' </summary>
        Private Function DriveTypeContains(ByVal inType1 As System.IO.DriveType, ByVal inType2 As System.IO.DriveType) As Boolean
            Return ((inType1 And inType2) = inType2)
        End Function

        Public Function GetDirectories() As SipFolder()
            Try
                If IsComputer Then
                    Dim tmpList As New List(Of SipFolder)
                    ' Children of the computer node go through the drive constructor, so IsDrive
                    ' is set on them.
                    For Each tmpDrive As IO.DriveInfo In IO.DriveInfo.GetDrives
                        tmpList.Add(New SipFolder(tmpDrive))
                    Next
                    Return tmpList.ToArray
                Else
                    Dim tmpArray() As DirectoryInfo = Folder.GetDirectories
                    Dim tmpList As New List(Of SipFolder)
                    For Each tmpDirectory As IO.DirectoryInfo In tmpArray
                        tmpList.Add(New SipFolder(tmpDirectory.FullName))
                    Next
                    Return tmpList.ToArray
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return New SipFolder() {}
            End Try
        End Function

        Public Function GetFiles() As SipFile()
            Try
                ' The computer node has no Folder and holds only drives, so it returns no files.
                If IsComputer Then
                    Return New SipFile() {}
                End If
                Dim tmpArray() As System.IO.FileInfo = Folder.GetFiles()
                Dim tmpList As New List(Of SipFile)
                For Each tmpFile As System.IO.FileInfo In tmpArray
                    tmpList.Add(New SipFile(tmpFile.FullName))
                Next
                Return tmpList.ToArray
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return New SipFile() {}
            End Try
        End Function

        Public Overrides ReadOnly Property Parent As SipFileSystemItem
            Get
                ' When there is no base parent, the result is Nothing and no SipFolder is built.
                If MyBase.Parent Is Nothing Then
                    Return Nothing
                End If
                Return New SipFolder(MyBase.Parent.FullPath)
            End Get
        End Property
    End Class
End Namespace
