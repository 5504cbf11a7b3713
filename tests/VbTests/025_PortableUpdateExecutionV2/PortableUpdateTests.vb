Imports ICSharpCode.SharpZipLib.Zip

Public Class PortableUpdateTests
    <Fact>
    Public Sub ExecutionUnpacksPackageOverItsFolder()
        ' WeldaBex.exe is not in the package, so the form stays open with the error once unpacked.
        Unpack({"Standalone/data/", "Standalone/data/a.txt", "Standalone/options.db"},
               Sub(dir)
                   Assert.Equal("new", File.ReadAllText(Path.Combine(dir, "data", "a.txt")))
                   Assert.False(File.Exists(Path.Combine(dir, "old.txt")))
                   Assert.False(File.Exists(Path.Combine(dir, "options.db")))
               End Sub)
    End Sub

    <Fact>
    Public Sub ExecutionUnpacksFileWhosePackageHasNoFolderEntry()
        ' Packers may leave out folder entries: the file's folder comes only from its path.
        Unpack({"Standalone/lib/b.txt"}, Sub(dir) Assert.Equal("new", File.ReadAllText(Path.Combine(dir, "lib", "b.txt"))))
    End Sub

    <Fact>
    Public Sub EntryThatCannotBeWrittenKeepsThePackageAndFails()
        ' The file entry "data" stands where the next entry needs the folder "data".
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim zipPath As String = Path.Combine(dir, "WeldaBexStandalone.zip")
        Using zip As New ZipOutputStream(File.Create(zipPath))
            For Each name In {"Standalone/data", "Standalone/data/a.txt"}
                zip.PutNextEntry(New ZipEntry(name))
                zip.Write({110, 101, 119}, 0, 3)
            Next
        End Using
        Dim shown As New List(Of String), err As String = ""
        Try
            Using close As New Windows.Forms.Timer With {.Interval = 200}
                WordExportTests.CloseMessageBoxes(close, shown)
                close.Start()
                Assert.False(New PortableUpdateExecutionV2.ExecutionTools().ExtractingFiles(zipPath, dir & "\", err))
            End Using
            Assert.True(File.Exists(zipPath))
            Assert.StartsWith("ExtractingFiles failed: ", err)
            Assert.Single(shown)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the program, a file old.txt and a package of the entries into a temp folder, runs the
    ''' program until the package is gone and hands the folder to check.
    ''' </summary>
    Private Shared Sub Unpack(entries As String(), check As Action(Of String))
        ' The program empties its own folder, so it runs as its own process from a temp folder.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        For Each f In {"PortableUpdateExecutionV2.exe", "ICSharpCode.SharpZipLib.dll", "System.Resources.Extensions.dll", "System.Memory.dll", "System.Buffers.dll", "System.Runtime.CompilerServices.Unsafe.dll", "System.Numerics.Vectors.dll"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), Path.Combine(dir, f))
        Next
        File.WriteAllText(Path.Combine(dir, "old.txt"), "old")
        Dim zipPath As String = Path.Combine(dir, "WeldaBexStandalone.zip")
        Using zip As New ZipOutputStream(File.Create(zipPath))
            For Each name In entries
                zip.PutNextEntry(New ZipEntry(name))
                If Not name.EndsWith("/") Then zip.Write({110, 101, 119}, 0, 3)
            Next
        End Using

        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(dir, "PortableUpdateExecutionV2.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = dir})
        Try
            Dim n As Integer = 0
            While File.Exists(zipPath) And n < 300
                Threading.Thread.Sleep(100)
                n += 1
            End While
            Assert.False(File.Exists(zipPath))
            check(dir)
        Finally
            If Not p.HasExited Then p.Kill()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
