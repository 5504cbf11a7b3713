Imports System.IO
Imports System.Net
Imports System.Threading

Public Class WebCall
    ''' <summary>
    ''' Filled by wc_OpenReadCompleted and read by the poll loop in DownloadStringData once
    ''' readComplete is set.
    ''' </summary>
    Private result As String
    ''' <summary>
    ''' Set by the completion and progress callbacks. DownloadFile clears it before starting, and
    ''' callers read it after a False return.
    ''' </summary>
    Public errMsg As String
    ''' <summary>
    ''' The two flags end the waiting loops. Each is set by a callback on the UI thread while the
    ''' loop pumps messages.
    ''' </summary>
    Private readComplete As Boolean
    Private downloadComplete As Boolean

    ''' <summary>
    ''' Starts an asynchronous download and polls once a second for up to 3600 seconds, one hour. It
    ''' pumps messages so the progress handler can update frmUpdate. Success needs the completed
    ''' flag, an idle client and an empty errMsg.
    ''' </summary>
    Public Function DownloadFile(ByVal url As String, ByVal fileNme As String, ByVal proxy As IWebProxy) As Boolean
        Dim wC As New WebClient
        Dim wCAdr As Uri = Nothing
        Dim n As Integer = 0

        AddHandler wC.DownloadProgressChanged, AddressOf wc_DownloadProgessChanged
        AddHandler wC.DownloadFileCompleted, AddressOf wc_DownloadFileCompleted

        Try
            downloadComplete = False
            errMsg = ""
            If Uri.TryCreate(url, UriKind.Absolute, wCAdr) = False Then
                errMsg = "DownloadFile: unable to create uri: " & url
                Return False
            End If

            wC.Proxy = proxy
            wC.DownloadFileAsync(wCAdr, fileNme)

            While n < 3600 And downloadComplete = False
                Thread.Sleep(1000)
                n = n + 1
                Application.DoEvents()
            End While


            ' A client still busy, or no completion flag, counts as a timeout even if bytes
            ' arrived.
            If wC.IsBusy = True Or downloadComplete = False Then
                errMsg = "DownloadFile: " & url & " failed: timeout reached!"
                Return False
            End If

            If errMsg <> "" Then
                errMsg = "DownloadFile: " & url & " failed: " & errMsg
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            errMsg = "DownloadFile: " & url & " failed: " & ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' tmeout counts 100 ms polls, so 50 waits about five seconds. It returns True with the
    ''' response text in ret. On failure ret holds an error description instead, which CheckTxtFile
    ''' searches for "(407)".
    ''' </summary>
    Public Function DownloadStringData(ByVal url As String, ByVal proxy As IWebProxy, ByVal tmeout As Integer, ByRef ret As String) As Boolean

        Dim wC As New WebClient
        Dim wCAdr As Uri = Nothing
        Dim n As Integer = 0
        AddHandler wC.OpenReadCompleted, AddressOf wc_OpenReadCompleted
        Try
            If Uri.TryCreate(url, UriKind.Absolute, wCAdr) = False Then
                ret = "DownloadStringData: unable to create uri: " & url
                Return False
            End If
            readComplete = False
            wC.Proxy = proxy
            wC.OpenReadAsync(wCAdr)

            While n < tmeout And readComplete = False
                Thread.Sleep(100)
                n = n + 1
                Application.DoEvents()
            End While

            If wC.IsBusy = True Or readComplete = False Then
                ' Cancels the pending read so the client stops after the caller has given up.
                wC.CancelAsync()
                ret = "DownloadStringData: " & url & " timed out!"
                Return False
            End If

            ' Any non-null errMsg counts as failure here.
            If errMsg IsNot Nothing Then
                ret = "DownloadStringData: " & url & " failed: " & errMsg
                Return False
            End If

            If result Is Nothing Then
                ret = "DownloadStringData: " & url & " failed: unable to get result"
                Return False
            End If

            ret = result
            Return True
        Catch ex As Exception
            ret = "DownloadStringData: " & url & " failed: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs when the read finishes. It either records an error message or reads the whole stream
    ''' into result. The message is taken from an inner exception where one exists and otherwise
    ''' from the exception itself. readComplete is set last, so the poll loop sees result or errMsg
    ''' already filled.
    ''' </summary>
    Private Sub wc_OpenReadCompleted(ByVal sender As Object, ByVal e As System.Net.OpenReadCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                errMsg = e.Error.InnerException.Message
            End If
        Catch

        End Try
        Try
            If errMsg Is Nothing Then
                Using st As New StreamReader(e.Result)
                    result = st.ReadToEnd
                End Using
            Else
                errMsg = e.[Error].InnerException.Message
            End If
        Catch ex As Exception
            Try
                errMsg = ex.InnerException.Message
            Catch

            End Try
            If errMsg Is Nothing Then errMsg = ex.Message
        End Try
        readComplete = True
    End Sub

    ''' <summary>
    ''' The first report with a known total sets the progress bar maximum, which UpdateManager
    ''' resets to 0 before each download. Later reports only move the value. An exception here ends
    ''' the wait by marking the download complete with the error.
    ''' </summary>
    Private Sub wc_DownloadProgessChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        Try
            If e.TotalBytesToReceive > 0 Then
                If frmUpdate.progressBar.Maximum = 0 Then frmUpdate.progressBar.Maximum = e.TotalBytesToReceive
                frmUpdate.progressBar.Value = e.BytesReceived
            End If


        Catch ex As Exception
            errMsg = ex.Message
            downloadComplete = True
        End Try

    End Sub

    ''' <summary>
    ''' Network errors and cancellations arrive as e.Error. Setting the flag releases DownloadFile's
    ''' polling loop.
    ''' </summary>
    Private Sub wc_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If e.Error IsNot Nothing Then errMsg = e.Error.Message
        downloadComplete = True
    End Sub
End Class
