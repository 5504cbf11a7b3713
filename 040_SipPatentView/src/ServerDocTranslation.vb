Imports VelneZa
Imports IxsaLix.Diagnostics
Imports IxsaLix.Constants

''' <summary>Class is used to get document translation.</summary>
Public Class Translation

    ''' <summary>Interval for calling translation server.</summary>
    Private mCallInterval As Integer = 5000
    ''' <summary>The time limit for getting translation.</summary>
    Private mTimeLimit As Integer = 180000
    ''' <summary>Translation is cancelled.</summary>
    Private mIsCancelled As Boolean = False

    ''' <summary>Translation has been downloaded.</summary>
    ''' <param name="docTrans">Document translations (title, abstract, claims, description) with status and error message if it exists.</param>
    ''' <param name="getTitle">Translation of title.</param>
    ''' <param name="getAbst">Translation of abstract.</param>
    ''' <param name="getClm">Translation of claims.</param>
    ''' <param name="getDsc">Translation of description.</param>
    Public Event GotTranslation(docTrans As DocumentTranslation, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean)

    ''' <summary>Starts a thread getting translation.</summary>
    ''' <param name="docId">Document number.</param>
    ''' <param name="targetLng">Language of translation.</param>
    ''' <param name="getTitle">Translation of title.</param>
    ''' <param name="getAbst">Translation of abstract.</param>
    ''' <param name="getClm">Translation of claims.</param>
    ''' <param name="getDsc">Translation of description.</param>
    Public Sub StartDownloadTranslation(docId As Long, targetLng As String, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
        Dim TH As Threading.Thread
        mIsCancelled = False
        ' The thread is a background thread, so it does not keep the process alive when the
        ' application closes.
        TH = New Threading.Thread(Sub() TH_DownloadTranslation(docId, targetLng, getTitle, getAbst, getClm, getDsc, doc))
        TH.IsBackground = True
        TH.Name = "DownloadTranslation"
        TH.Start()
    End Sub

    ''' <summary>Starts processing called by the thread.</summary>
    Private Sub TH_DownloadTranslation(docId As Long, targetLng As String, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String)
        Dim outTrans As DocumentTranslation
        Dim startTime As DateTime
        Try
            outTrans = New DocumentTranslation
            'if translation does not exist, request translation until it is prepared
            startTime = Date.Now
            ' Only the first request passes reloadIfFailed True; every later poll passes False.
            Dim reloadIfFailed As Boolean = True
            ' GetTranslation returns outTrans.Status, and the loop ends as soon as it is True.
            While Not GetTranslation(docId, targetLng, outTrans, reloadIfFailed, getTitle, getAbst, getClm, getDsc, doc)
                reloadIfFailed = False
                ' A non-empty ErrMsg ends polling, and the final event below then delivers that
                ' error.
                If Not String.IsNullOrEmpty(outTrans.ErrMsg) Then Exit While
                If mIsCancelled Then Exit While
                ' Interim results are raised on this worker thread, so Windows Forms handlers must
                ' marshal to the UI thread.
                RaiseEvent GotTranslation(outTrans, getTitle, getAbst, getClm, getDsc)
                If mIsCancelled Then Exit While
                Threading.Thread.Sleep(mCallInterval)
                If mIsCancelled Then Exit While
                ' The limit is checked only after each sleep. With 5000 ms and 180000 ms, that
                ' allows at most about 37 requests.
                If (Date.Now - startTime).TotalMilliseconds > mTimeLimit Then
                    ' The last partial result is discarded, so the timeout event carries only
                    ' Status False and ErrMsg "Timeout".
                    outTrans = New DocumentTranslation
                    outTrans.Status = False
                    outTrans.ErrMsg = "Timeout"
                    Exit While
                End If
            End While
            ' A cancelled download raises no final event.
            If mIsCancelled Then Exit Sub
            RaiseEvent GotTranslation(outTrans, getTitle, getAbst, getClm, getDsc)
        Catch ex As Exception
            ' Exceptions are reported and not rethrown; listeners receive an event carrying the
            ' error message.
            ErrorReporting.ReportError(ex)
            If mIsCancelled Then Exit Sub
            Dim errTrans As New DocumentTranslation
            errTrans.Status = False
            errTrans.ErrMsg = ex.Message
            RaiseEvent GotTranslation(errTrans, getTitle, getAbst, getClm, getDsc)
        End Try
    End Sub

    ''' <summary>Makes a request to the translation server to get translation.</summary>
    Private Function GetTranslation(docId As Long, targetLng As String, _
                                    ByRef outTrans As DocumentTranslation, reloadIfFailed As Boolean, getTitle As Boolean, getAbst As Boolean, getClm As Boolean, getDsc As Boolean, doc As String) As Boolean
        outTrans = New ServerDocTranslation(GlobMain.Glob.User).GetTranslation(docId, targetLng, reloadIfFailed, getTitle, getAbst, getClm, getDsc, doc)
        Return outTrans.Status
    End Function

    ''' <summary>Cancels translation getting.</summary>
    Public Sub Cancel()
        ' The flag is read only between steps, so a running request or sleep finishes first. The
        ' flag is reset when a new download starts on this instance.
        mIsCancelled = True
    End Sub
End Class
