Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class Tools

    ''' <summary>
    ''' The config always sits beside the executable as config.ini. CreateIniFile depends on this
    ''' exact file name length.
    ''' </summary>
    Public Function GetConfigPath() As String
        Return Application.StartupPath & "\config.ini"
    End Function

    ''' <summary>
    ''' For "ip:" and "msg:" text, val is shortened from the front in place and trimmed, and only
    ''' "ip:" gives True. Other text is left unchanged and gives False.
    ''' </summary>
    Public Function IsIpAdr(ByRef val As String) As Boolean
        If val.StartsWith("ip:") = True Then
            val = val.Substring(4, val.Length - 4).Trim
            Return True
        ElseIf val.StartsWith("msg:") = True Then
            val = val.Substring(5, val.Length - 5).Trim
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads from the file at path and creates it with the default template if it is absent. A
    ''' blank or whitespace value, or any exception, gives defaultVal.
    ''' </summary>
    Public Function GetIniVal(ByVal fileNme As String, ByVal section As String, ByVal keyword As String, ByVal defaultVal As String, ByVal path As String) As String

        Try
            If File.Exists(path) = False Then CreateIniFile(path)

            Dim iniFile As New Org.Mentalis.Files.IniReader(path)
            Dim val As String = iniFile.ReadString(section, keyword)

            If val.Trim = "" Or val = Nothing Then
                Return defaultVal
            Else
                Return val
            End If
        Catch ex As Exception
            Return defaultVal
        End Try
    End Function

    ''' <summary>
    ''' Returns the IniReader's write result, or False on any exception, after creating the file if
    ''' needed.
    ''' </summary>
    Public Function SetIniVal(ByVal fileNme As String, ByVal section As String, ByVal keyword As String, ByVal val As String, ByVal path As String) As Boolean
        Try
            If File.Exists(path) = False Then CreateIniFile(path)
            Dim iniFile As New Org.Mentalis.Files.IniReader(path)
            Return iniFile.Write(section, keyword, val)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub CreateIniFile(ByVal fileName As String)
        ' Removes the last 10 characters, the "config.ini" name from GetConfigPath, to get the
        ' folder.
        Dim path As String = fileName.Substring(0, fileName.Length - 10)
        If Directory.Exists(path) = False Then Directory.CreateDirectory(path)

        ' CreateNew throws if the file already exists, which is why callers check File.Exists
        ' first.
        Using stream As New FileStream(fileName, FileMode.CreateNew, FileAccess.Write)
            Using writer As New StreamWriter(stream, System.Text.Encoding.ASCII)
                ' The default template holds the Server host and port, empty Proxy entries, and
                ' the Portable download base.
                writer.WriteLine("[Server]")
                writer.WriteLine("Host = appserver.example")
                writer.WriteLine("Port = 80")
                writer.WriteLine("")
                writer.WriteLine("[Proxy]")
                writer.WriteLine("ProxyName = ")
                writer.WriteLine("ProxyPort = ")
                writer.WriteLine("")
                writer.WriteLine("username = ")
                writer.WriteLine("password = ")
                writer.WriteLine("")
                writer.WriteLine("[Portable]")
                writer.WriteLine("url = http://www.updates-a.example/download/portable/")
                writer.WriteLine("version = ")
                writer.Close()
            End Using
            stream.Close()
        End Using


    End Sub

End Class
