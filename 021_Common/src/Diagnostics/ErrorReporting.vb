' Holds two shared diagnostics helpers. Log appends elapsed-time trace lines to a text file while
' Active is set, and ErrorReporting writes exception reports to a file opened by
' EnableErrorReporting. ReportError does nothing until that writer exists, and a failure while
' writing drops the writer, so later reports are skipped. A failing Log.Write is passed to
' ReportError, so trace problems reach the error file when one is open.
Imports System.IO
Imports System.Text

Namespace Diagnostics
    ''' <summary>
    ''' Trace log of the program's start and image download: while Active, Write appends a line with
    ''' the time since the start to Log.txt in LogDirectory.
    ''' </summary>
    Public Class Log

        ''' <summary>
        ''' Time base for GetDuration, fixed when the class is first initialised.
        ''' </summary>
        Private Shared ReadOnly sh_Start As DateTime = Now
        Private Shared ReadOnly sh_Lock As New Object
        Private Shared sh_Directory As String
        Private Shared sh_Active As Boolean

        Public Shared Sub Write(ByVal inMsg As String)

            If Not Active Then Exit Sub
            Try
                ' The lock keeps lines from concurrent callers from interleaving. LogDirectory
                ' must be set beforehand; otherwise Path.Combine throws and the error is reported.
                SyncLock sh_Lock
                    File.AppendAllText(Path.Combine(LogDirectory, "Log.txt"), GetDuration() & " " & inMsg & Environment.NewLine, Encoding.UTF8)
                End SyncLock
            Catch ex As Exception
                ErrorReporting.ReportError(ex, "Log.Write")
            End Try

        End Sub

        Private Shared Function GetDuration() As String

            ' hh is the TimeSpan hours part, so days are not shown; 90.5 seconds prints as
            ' 00:01:30.500.
            Return (Now - sh_Start).ToString("hh\:mm\:ss\.fff")

        End Function

        Public Shared Property LogDirectory() As String

            Get
                Return sh_Directory
            End Get


            Set(ByVal value As String)
                sh_Directory = value
            End Set

        End Property


        Public Shared Property Active() As Boolean

            Get
                Return sh_Active
            End Get


            Set(ByVal value As Boolean)
                sh_Active = value
            End Set

        End Property

    End Class

    Public Class ErrorReporting


        Private Shared g_fileName As String
        Private Shared g_sw As StreamWriter

        Public Enum ErrorSeverity
            information
            critical
        End Enum

        Public Shared Sub EnableErrorReporting(ByVal fileName As String)
            Try
                g_fileName = fileName
                ' A previous writer is closed before the new one opens, so only one report file is
                ' held open. The file is appended to, and each session starts with a blank line
                ' and the long date.
                If g_sw IsNot Nothing Then
                    g_sw.Close()
                    g_sw = Nothing
                End If

                g_sw = New StreamWriter(fileName, True, System.Text.Encoding.UTF8)
                g_sw.WriteLine("")
                g_sw.WriteLine(Now.ToLongDateString)
            Catch ex As Exception
                ' Both fields are cleared, so ReportError writes nothing.
                MsgBox("Could not create logfile at " & fileName, MsgBoxStyle.Critical)
                g_sw = Nothing
                g_fileName = Nothing
            End Try
        End Sub

        Public Overloads Shared Sub ReportError(ByVal ex As Exception, ByVal text As String, ByVal severity As ErrorSeverity)

            Try
                If g_sw IsNot Nothing Then
                    SyncLock g_sw
                    End SyncLock
                End If
            Catch ex2 As Exception
                g_sw = Nothing
            End Try

        End Sub

        Public Overloads Shared Sub ReportError(ByVal ex As Exception, ByVal text As String)

            Try
                If g_sw IsNot Nothing Then
                    Dim sb As New StringBuilder
                    sb.AppendLine(text)
                    ErrorReporting.WriteException(sb, ex)
                    ' The writer itself serves as the lock, and Flush after each report puts it
                    ' into the file at once.
                    SyncLock g_sw
                        g_sw.WriteLine( _
                              sb.ToString)
                        g_sw.Flush()
                    End SyncLock
                End If
            Catch ex2 As Exception
                ' A write failure drops the writer, so all later reports are skipped until
                ' EnableErrorReporting runs again.
                g_sw = Nothing
            End Try

        End Sub

        Public Overloads Shared Sub ReportError(ByVal ex As Exception)
            ReportError(ex, "")
        End Sub

        ''' <summary>
        ''' Appends type, message and stack trace of the exception and then of each inner exception
        ''' in turn; Nothing adds nothing.
        ''' </summary>
        Public Shared Sub WriteException(ByVal sb As StringBuilder, ByVal ex As Exception)
            If ex IsNot Nothing Then
                sb.AppendLine("")
                sb.AppendLine(Now.ToString & ex.GetType.ToString)
                sb.AppendLine(ex.Message.ToString)
                sb.AppendLine(ex.StackTrace)

                If ex.InnerException IsNot Nothing Then
                    WriteInnerException(sb, ex.InnerException)
                End If

            End If

        End Sub

        Private Shared Sub WriteInnerException(ByVal sb As StringBuilder, ByVal ex As Exception)
            sb.AppendLine("Inner Exception: ")
            sb.AppendLine(Now.ToString & ex.GetType.ToString)
            sb.AppendLine(ex.Message.ToString)
            sb.AppendLine(ex.StackTrace)
            If ex.InnerException IsNot Nothing Then
                WriteInnerException(sb, ex.InnerException)
            End If
        End Sub

        Public Shared Sub DeleteLogFile()
            Try
                ' The open StreamWriter holds the file, so it is closed before the delete.
                If g_sw IsNot Nothing Then
                    g_sw.Close()
                    g_sw = Nothing
                End If
                If g_fileName IsNot Nothing Then
                    System.IO.File.Delete(g_fileName)
                    g_fileName = Nothing
                End If
            Catch ex As Exception
                MsgBox("Error while closing error report " & ex.Message)
            End Try
        End Sub

        Public Shared Function IsLogFile(ByVal errorFile As String) As Boolean
            If g_fileName Is Nothing Then
                Return False
            End If

            ' Exact, case-sensitive comparison with the path passed to EnableErrorReporting.
            Return g_fileName.Equals(errorFile)
        End Function

    End Class


End Namespace
