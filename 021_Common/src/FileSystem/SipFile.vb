' Wraps one file path as a SipFileSystemItem. Name, icon and attributes are filled from FileInfo
' only if the file exists; otherwise only FullPath is set and File stays Nothing.
Imports System.IO

Namespace FileSystem
    Public Class SipFile
        Inherits SipFileSystemItem
        Public File As IO.FileInfo

        Public Sub New(ByVal inFile As String)
            FullPath = inFile
            If IO.File.Exists(inFile) Then
                File = New IO.FileInfo(inFile)
                SetIcon(inFile)
                Name = File.Name
                Attributes = File.Attributes
            End If
        End Sub

        Public Sub New(ByVal inFile As IO.FileInfo)
            Me.New(inFile.FullName)
        End Sub

        Public Overrides ReadOnly Property Parent As SipFileSystemItem
            Get
                ' Each call builds a new SipFolder from the base parent's path.
                Return New SipFolder(MyBase.Parent.FullPath)
            End Get
        End Property
    End Class
End Namespace
