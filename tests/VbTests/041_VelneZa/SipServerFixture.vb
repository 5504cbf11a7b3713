Imports System.Diagnostics

''' <summary>
''' Builds and starts the stand-in server stubs/SipServer on a free port and writes config.ini
''' beside the tests (the folder InavConfigIni reads it from), choosing the TCP transport. One
''' server serves every test of the collection; it is stopped at the end.
''' </summary>
Public Class SipServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly ConfigPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini")
    Private ReadOnly server As Process

    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(root, "stubs", "SipServer"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        Dim project As String = Path.Combine(root, "stubs", "SipServer")
        Run("dotnet", "build """ & project & """ -nologo -v q", False).WaitForExit()
        server = Run("dotnet", """" & Path.Combine(project, "bin", "Debug", "net10.0", "SipServer.dll") & """ --port 0", True)
        Dim line As String = server.StandardOutput.ReadLine()
        While line IsNot Nothing AndAlso Not line.Contains("listening on")
            line = server.StandardOutput.ReadLine()
        End While
        Assert.NotNull(line)
        Threading.Tasks.Task.Run(Function() server.StandardOutput.ReadToEnd())
        Port = Integer.Parse(line.Split(":"c)(1).Split(" "c)(0))
        WriteConfig(2)
    End Sub

    ''' <summary>config.ini as it ships in stubs/, pointing at this server, in the given format version.</summary>
    Public Sub WriteConfig(ByVal formatVersion As Integer)
        File.WriteAllText(ConfigPath, String.Join(vbLf, "[Format]", "Version=" & formatVersion, "", "[Server]", "Host=127.0.0.1",
                                                   "Port=" & Port, "2ndServerPort=" & (Port + 1), "gototestserver=1", "gotolocalsvrobjhatl=1", ""))
    End Sub

    Private Shared Function Run(ByVal exe As String, ByVal args As String, ByVal readOutput As Boolean) As Process
        Return Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = readOutput})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
        File.Delete(ConfigPath)
    End Sub
End Class

<CollectionDefinition("SipServer")>
Public Class SipServerCollection
    Implements ICollectionFixture(Of SipServerFixture)
End Class
