' Manages a scratch folder INAV_TEMP under the user's temp directory, with an IMAGE subfolder
' inside it. The Create methods delete the existing folder first, so each call leaves an empty
' tree. Every filesystem error is passed to ErrorReporting and not rethrown, so callers continue
' even if a folder could not be made or removed.
Imports Common.Diagnostics

Public Class TempDirectory
    Private meDirectory As String = ""
    Private meImageDirectory As String = ""

    Public Sub New()
        ' Only the paths are fixed here; nothing is touched on disk until a method is called.
        meDirectory = My.Computer.FileSystem.SpecialDirectories.Temp & "\INAV_TEMP"
        meImageDirectory = meDirectory & "\IMAGE"
    End Sub

    Public ReadOnly Property Directory() As String
        Get
            Return meDirectory
        End Get
    End Property

    Public ReadOnly Property ImageDirectory() As String
        Get
            Return meImageDirectory
        End Get
    End Property

    Public Sub CreateDirectory()
        ' Deleting the parent also removes IMAGE, so IMAGE is recreated after the parent is
        ' rebuilt.
        DeleteDirectory()
        CreatePath(meDirectory)
        CreateImageDirectory()
    End Sub
    Public Sub CreateImageDirectory()
        DeleteImageDirectory()
        CreatePath(meImageDirectory)
    End Sub
    Public Sub DeleteDirectory()
        DeletePath(meDirectory)
    End Sub
    Public Sub DeleteImageDirectory()
        DeletePath(meImageDirectory)
    End Sub

    Private Sub DeletePath(ByVal inPath As String)
        Try
            If System.IO.Directory.Exists(inPath) Then
                ' The True argument deletes all contents recursively, because deleting a non-empty
                ' folder without it throws.
                System.IO.Directory.Delete(inPath, True)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Sub CreatePath(ByVal inPath As String)
        Try
            If Not System.IO.Directory.Exists(inPath) Then
                System.IO.Directory.CreateDirectory(inPath)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
End Class
