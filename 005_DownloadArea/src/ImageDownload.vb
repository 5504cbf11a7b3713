' Exports patent documents to PDF files, either as a batch driven by a progress form or as a
' single document in the background. The batch path runs on the caller's thread. For each member
' it builds a new Document into m_ImageLoader, shows it on the form, calls PDFCreator.CreatePdf,
' updates progress and stops once the form's running flag is cleared. The single path needs the
' Document built by the three-string constructor and runs CreatePdf on a new thread, which raises
' PDFDownloadReadyOrFailed when it is done. Both paths name the file from CC, DocNo and KD and can
' open it afterwards.
Imports System.Runtime.InteropServices
Imports WPFCommon
Imports VelneZa

Public Class ImageDownload

    Public Event PagesLoaded(ByVal pgFrom As Integer, ByVal pgTo As Integer, ByVal img()() As Byte)
    Public Event PageLoaded(ByVal page As Integer, ByVal img() As Byte)
    Public Event DocumentAvailable(ByVal isAvailable As Boolean)
    Public Event DocumentAbort(ByVal isCancel As Boolean)

    Public Event PDFDownloadReadyOrFailed()

    ''' <summary>
    ''' Only the progress-form constructor sets this. The batch export dereferences it, so batch
    ''' calls need that constructor.
    ''' </summary>
    Private m_Owner As FormPDFProgress = Nothing
    ''' <summary>
    ''' Holds the document being exported. The batch loop replaces it for each member, and the
    ''' single export needs it set by the three-string constructor.
    ''' </summary>
    Private m_ImageLoader As Document = Nothing

    Sub New(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        Me.m_ImageLoader = New Document(inCC, inDocNo, inKD)
    End Sub

    Sub New(ByVal formProgress As FormPDFProgress)
        Me.m_Owner = formProgress
    End Sub

#Region "Downlaod All PDFs"
    Public Sub StartDownloadAllPDF(ByVal pat() As VelneZa.SipPatentMember, ByVal exportPath As String, ByVal openPdf As Boolean)
        DownloadAllPDF(pat, exportPath, openPdf)
    End Sub

    Private Sub DownloadAllPDF(ByVal pat() As VelneZa.SipPatentMember, ByVal exportPath As String, ByVal openPdf As Boolean)
        Dim i As Integer = 0
        Dim isCanceled As Boolean = False
        Dim undownloadedList As New List(Of String)
        For Each pd As VelneZa.SipPatentMember In pat
            Me.m_ImageLoader = New Document(pd.CC, pd.DocNo, pd.KD)
            Me.m_Owner.SetCC_DocNo_Kd(Me.m_ImageLoader.CC, Me.m_ImageLoader.DocNo, Me.m_ImageLoader.KD)
            Me.m_Owner.Refresh()
            ' The parts are joined without separators, so CC "EP", DocNo "123" and KD "A1" give
            ' EP123A1.pdf in the export folder.
            Dim pdfPath As String = exportPath & "\" & pd.CC & pd.DocNo & pd.KD & ".pdf"
            If Me.DownloadPDF(pd.DocId, pdfPath, openPdf) Then
                ' i counts only successful exports, so the progress shows successes out of the
                ' total, not the number of items processed.
                i += 1
            Else
                undownloadedList.Add(Me.m_ImageLoader.GetCC_DocNo_Kd)
            End If
            Me.m_Owner.SetProgress(i, pat.Length)
            ' Cancellation is checked only after each document, so the current document always
            ' finishes first.
            If Not Me.m_Owner._bIsRunning Then
                isCanceled = True
                Exit For
            End If
            ' Processes pending window messages so the form can repaint and react between
            ' documents, since this loop blocks the calling thread.
            Application.DoEvents()
        Next

        If isCanceled Then
            Me.m_Owner.lblMessage.Text = "Export cancelled by user"
        ElseIf undownloadedList.Count = 0 Then
            Me.m_Owner.lblMessage.Text = "Export finished successfully"
        Else
            Me.m_Owner.lblMessage.Text = "Export finished partially"
            Dim msg As String = "The folling documents could not be exported:"
            For Each item As String In undownloadedList
                msg &= vbCrLf & item
            Next
            MsgBox(msg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Function DownloadPDF(ByVal docId As Integer, ByVal pdfPath As String, ByVal openPdf As Boolean) As Boolean
        Dim isDone As Boolean = False
        Try
            PDFCreator.CreatePdf(docId, Me.m_ImageLoader, pdfPath)
            If openPdf Then
                ' ExecuteFile reports its own errors, so a file that fails to open still counts as
                ' exported.
                ExecuteFile(pdfPath)
            End If
            isDone = True
        Catch ex As Exception
            Me.m_Owner.SetErrorMessage(m_ImageLoader.GetCC_DocNo_Kd & ": " & ex.Message)
        End Try
        Return isDone
    End Function

    Private Sub ExecuteFile(ByVal f As String)
        Try
            System.Diagnostics.Process.Start(f)
        Catch ex As Exception
            Me.m_Owner.SetErrorMessage(m_ImageLoader.GetCC_DocNo_Kd & ": " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Download One PDF"
    Public Sub StartDownloadSinglePDF(ByVal docID As Integer, ByVal openPdf As Boolean)
        ' Falls back to the user's Personal folder when the configured folder does not exist.
        Dim exportFolder As String = ExportPath.ReadPDFExportPath
        If Not System.IO.Directory.Exists(exportFolder) Then
            exportFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        Dim pdfPath As String = exportFolder & "\" & Me.m_ImageLoader.CC & Me.m_ImageLoader.DocNo & Me.m_ImageLoader.KD & ".pdf"
        Me.StartDownloadSinglePDF(docID, pdfPath, openPdf)
    End Sub

    Private Sub StartDownloadSinglePDF(ByVal docId As Integer, ByVal pdfPath As String, ByVal openPdf As Boolean)
        ' CreatePdf runs on a new thread so the caller returns at once. Completion is signalled
        ' only by the event.
        Dim thrdStartDownloadSinglePdf As New Threading.Thread( _
            New Threading.ThreadStart(Sub() Me.DownloadSinglePDF(docId, pdfPath, openPdf)))
        thrdStartDownloadSinglePdf.Start()
    End Sub

    Private Sub DownloadSinglePDF(ByVal docId As Integer, ByVal pdfPath As String, ByVal openPdf As Boolean)
        Try
            PDFCreator.CreatePdf(docId, Me.m_ImageLoader, pdfPath)
            If openPdf Then
                ExecuteSingleFile(pdfPath)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Application.Info.Title)
        End Try

        ' Raised on the worker thread for success and failure alike, so handlers that touch the UI
        ' must marshal back to the UI thread.
        RaiseEvent PDFDownloadReadyOrFailed()
    End Sub

    Private Sub ExecuteSingleFile(ByVal f As String)
        Try
            System.Diagnostics.Process.Start(f)
        Catch ex As Exception
            MsgBox(m_ImageLoader.GetCC_DocNo_Kd & ": " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, My.Application.Info.Title)
        End Try
    End Sub

#End Region

End Class
