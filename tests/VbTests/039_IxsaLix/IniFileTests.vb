Imports IxsaLix

Public Class IniFileTests

    <Fact>
    Public Sub ValuesWrittenAndSavedAreReadFromTheFile()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ini_" & Guid.NewGuid().ToString("N") & ".ini")
        Try
            ' Each key is created first. Setting a key that was never created (NotCreated) leaves
            ' it out of the file, so reading it back gives the default "none".
            Dim ini As IniFile = IniFile.CreateNew(path)
            ini.CreateValue("Server", "Host", "localhost")
            ' The key is created with a Long, and ValInt64 then writes to it.
            ini.CreateValue("Server", "Port", 1L)
            ini.ValStr("Server", "Host") = "127.0.0.1"
            ini.ValInt64("Server", "Port") = 18181
            ini.ValStr("Server", "NotCreated") = "x"
            Assert.True(ini.Save())

            Dim back As IniFile = IniFile.Open(path)
            ' When the key is missing, GetValue returns its third argument instead.
            Assert.Equal("127.0.0.1", back.GetValue("Server", "Host", ""))
            Assert.Equal(18181L, back.GetValue("Server", "Port", 0L))
            Assert.Equal("none", back.GetValue("Server", "NotCreated", "none"))
            Assert.Contains("[Server]", IO.File.ReadAllText(path))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub NumbersKeepTheirTextWhenTheFileIsLoadedAndSaved()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ini_" & Guid.NewGuid().ToString("N") & ".ini")
        Try
            ' A leading zero and a plus sign would be lost if numbers were re-formatted, so the
            ' saved text must keep them as written.
            IO.File.WriteAllText(path, "[Client]" & vbLf & "id = 007" & vbLf & "offset = +5" & vbLf)
            Assert.True(IniFile.Open(path).Save())

            Dim text As String = IO.File.ReadAllText(path)
            Assert.Contains("id = 007", text)
            Assert.Contains("offset = +5", text)
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub SavingWhileTheWorkingFolderIsNotWritableWritesTheFile()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ini_" & Guid.NewGuid().ToString("N") & ".ini")
        Dim cwd As String = Environment.CurrentDirectory
        Try
            IO.File.WriteAllText(path, "[Client]" & vbLf & "id = 1" & vbLf)
            Dim ini As IniFile = IniFile.Open(path)
            ' The file is changed while the working folder is still writable. Only the save itself
            ' runs with /proc as the working folder.
            ini.ValStr("Client", "id") = "2"
            ' A folder that no one, root included, can make a file in.
            Environment.CurrentDirectory = "/proc"
            Assert.True(ini.Save())
            Assert.Contains("id = 2", IO.File.ReadAllText(path))
        Finally
            ' The working folder is restored in Finally because it belongs to the whole process,
            ' not just this test.
            Environment.CurrentDirectory = cwd
            IO.File.Delete(path)
        End Try
    End Sub
End Class
