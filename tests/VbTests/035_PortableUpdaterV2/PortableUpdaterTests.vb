Imports System.Net
Imports System.Net.Sockets
Imports ICSharpCode.SharpZipLib.Zip

Public Class PortableUpdaterTests
    ''' <summary>
    ''' PortableUpdaterV2.exe started as the README says: in (a copy of) the program's folder with
    ''' stubs/config.ini beside it and python3's HTTP server over a folder with downMsg.txt and a
    ''' package. It fetches the package and hands on to PortableUpdateExecutionV2.exe, which
    ''' unpacks it over the folder and starts the program in it.
    ''' </summary>
    <Fact>
    Public Sub UpdaterFetchesThePackageFromTheLocalServerAndHandsOn()
        ' Walks up from the test binary's folder until it finds one holding stubs/updates.
        ' Trimming the trailing slash makes each GetDirectoryName step drop a whole folder.
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(root, "stubs", "updates"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        ' A fresh random temp folder holds two parts: app, a copy of the built program, and srv,
        ' the folder the HTTP server publishes.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim app As String = Path.Combine(dir, "app"), srv As String = Path.Combine(dir, "srv")
        Directory.CreateDirectory(app)
        Directory.CreateDirectory(srv)
        For Each f In Directory.GetFiles(Path.Combine(root, "bin"))
            File.Copy(f, Path.Combine(app, Path.GetFileName(f)))
        Next
        File.Copy(Path.Combine(root, "stubs", "updates", "downMsg.txt"), Path.Combine(srv, "downMsg.txt"))
        ' The package holds new.txt, whose three bytes are read back as the text new once the
        ' update ran, together with the program's executable.
        Using zip As New ZipOutputStream(File.Create(Path.Combine(srv, "WeldaBexStandalone.zip")))
            zip.PutNextEntry(New ZipEntry("new.txt"))
            zip.Write({110, 101, 119}, 0, 3)
            zip.PutNextEntry(New ZipEntry("WeldaBex.exe"))
            Dim exe As Byte() = File.ReadAllBytes(Path.Combine(root, "bin", "WeldaBex.exe"))
            zip.Write(exe, 0, exe.Length)
        End Using
        ' Binding to port 0 lets the system choose a free port. The listener is stopped straight
        ' away so that the Python server can bind to that same port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' The stub config.ini gets its port replaced by the chosen one, so the updater fetches
        ' from this test's server.
        File.WriteAllText(Path.Combine(app, "config.ini"), File.ReadAllText(Path.Combine(root, "stubs", "config.ini")).Replace(":18184/", ":" & port & "/"))

        ' With -u Python writes its output unbuffered, so the redirected "Serving HTTP" line can
        ' be read as soon as the server listens.
        Dim server As Process = Process.Start(New ProcessStartInfo("python3", "-u -m http.server " & port & " --bind 127.0.0.1 --directory """ & srv & """") With
                                              {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim updater As Process = Nothing
        ' The processes that run from the folder: the updater, then PortableUpdateExecutionV2 and the program it starts.
        Dim running = Function() Directory.GetDirectories("/proc").Where(
            Function(d)
                Try
                    Return File.ReadAllText(Path.Combine(d, "cmdline")).Contains(app)
                Catch
                    Return False
                End Try
            End Function).ToList()
        Try
            ' Blocking on the server's first output line keeps the updater from starting before
            ' anything answers on the port.
            Assert.Contains("Serving HTTP", server.StandardOutput.ReadLine())
            updater = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(app, "PortableUpdaterV2.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = app})
            Dim n As Integer = 0
            ' Polls every 100 ms, for at most 600 rounds (60 seconds), until config.ini is gone
            ' and no process from the folder still runs.
            While (File.Exists(Path.Combine(app, "config.ini")) OrElse running().Count > 0) And n < 600
                Threading.Thread.Sleep(100)
                n += 1
            End While
            ' After the wait no process may still run from the folder. The package must have been
            ' unpacked over it, and the downloaded zip must have been removed.
            Assert.Empty(running())
            Assert.Equal("new", File.ReadAllText(Path.Combine(app, "new.txt")))
            Assert.False(File.Exists(Path.Combine(app, "WeldaBexStandalone.zip")))
        Finally
            ' Anything still running is killed by the pid taken from its /proc folder name. The
            ' server is killed and waited for before the temp folder is deleted.
            If updater IsNot Nothing AndAlso Not updater.HasExited Then updater.Kill()
            For Each d In running()
                Process.GetProcessById(CInt(Path.GetFileName(d))).Kill()
            Next
            server.Kill()
            server.WaitForExit()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
