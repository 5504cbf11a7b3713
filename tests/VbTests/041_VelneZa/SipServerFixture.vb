Imports System.Diagnostics

''' <summary>
''' Builds and starts the stand-in servers stubs/SipServer and stubs/ImageServer on free ports and
''' writes config.ini beside the tests (the folder InavConfigIni reads it from), choosing the TCP
''' transport. One pair of servers serves every test of the collection; they are stopped at the end.
''' </summary>
Public Class SipServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly ImagePort As Integer
    Public ReadOnly ConfigPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini")
    Private ReadOnly server As Process
    Private ReadOnly imageServer As Process

    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(root, "stubs", "SipServer"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        server = Start(root, "SipServer", Port)
        imageServer = Start(root, "ImageServer", ImagePort)
        WriteConfig(2)
    End Sub

    ''' <summary>Builds and starts stubs/name on a free port; port is the one it listens on.</summary>
    Private Shared Function Start(ByVal root As String, ByVal name As String, ByRef port As Integer) As Process
        Dim project As String = Path.Combine(root, "stubs", name)
        Run("dotnet", "build """ & project & """ -nologo -v q", False).WaitForExit()
        Dim p As Process = Run("dotnet", """" & Path.Combine(project, "bin", "Debug", "net10.0", name & ".dll") & """ --port 0", True)
        Dim line As String = p.StandardOutput.ReadLine()
        While line IsNot Nothing AndAlso Not line.Contains("listening on")
            line = p.StandardOutput.ReadLine()
        End While
        Assert.NotNull(line)
        ' The rest of the output is drained on a thread of its own, so no pool thread is held for the whole run.
        Call New Threading.Thread(Sub() p.StandardOutput.ReadToEnd()) With {.IsBackground = True}.Start()
        port = Integer.Parse(line.Split(":"c)(1).Split(" "c)(0))
        Return p
    End Function

    ''' <summary>config.ini as it ships in stubs/, pointing at these servers, in the given format version.</summary>
    Public Sub WriteConfig(ByVal formatVersion As Integer)
        File.WriteAllText(ConfigPath, String.Join(vbLf, "[Format]", "Version=" & formatVersion, "", "[Server]", "Host=127.0.0.1",
                                                   "Port=" & Port, "2ndServerPort=" & (Port + 1), "gototestserver=1", "gotolocalsvrobjhatl=1", "",
                                                   "[ImageServer]", "URL=http://127.0.0.1", "Port=" & ImagePort, "ServiceName=PatentDownloadFast", ""))
    End Sub

    Private Shared Function Run(ByVal exe As String, ByVal args As String, ByVal readOutput As Boolean) As Process
        Return Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = readOutput})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In {server, imageServer}
            p.Kill()
            p.WaitForExit()
        Next
        File.Delete(ConfigPath)
    End Sub
End Class

<CollectionDefinition("SipServer")>
Public Class SipServerCollection
    Implements ICollectionFixture(Of SipServerFixture)
End Class
