' Dialog that exports PDFs for a set of patent members into a chosen folder and reports progress.
' The constructor preloads the saved export folder. OK validates and saves that folder, disables
' the inputs, hands the members to ImageDownload together with this form, then re-enables the
' inputs and optionally opens the folder in Explorer. _bIsRunning is the flag shared between the
' running export and the Cancel button, and SetCC_DocNo_Kd, SetProgress and SetErrorMessage update
' the status controls.
Imports System.Windows.Forms
Imports System.IO
Imports Common

Public Class FormPDFProgress

    Public Sub New(pat() As VelneZa.SipPatentMember)

        InitializeComponent()

        LabelCount.Text = ""
        lblMessage.Text = ""

        btnOK.Text = LngSelect.My.Resources.strings.execute
        chkOpenPDF.Checked = False
        chkOpenFolder.Checked = True

        _patentMembers = pat
        _exportpath = ExportPath.ReadPDFExportPath()
        txtFolderSelected.Text = _exportpath
    End Sub


    Dim _exportpath As String
    Dim _openPdf As Boolean
    Dim _openFolder As Boolean
    Dim _patentMembers() As VelneZa.SipPatentMember

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        _openPdf = chkOpenPDF.Checked
        _openFolder = chkOpenFolder.Checked

        StartDownload()

        ' This check runs after StartDownload returns, when _exportpath holds the textbox value,
        ' so a missing folder skips Explorer.
        If _openFolder AndAlso Directory.Exists(_exportpath) Then
            System.Diagnostics.Process.Start("explorer.exe", _exportpath)
        End If

    End Sub
    Private Sub StartDownload()

        _exportpath = txtFolderSelected.Text
        ' A blank or missing folder stops here, without saving the path or changing the surface.
        If _exportpath.Trim = "" OrElse Not Directory.Exists(_exportpath) Then
            MsgBox("Folder not found!", MsgBoxStyle.Information)
            Return
        End If

        ExportPath.SavePDFExportPath(_exportpath)

        Dim download As ImageDownload = New ImageDownload(Me)

        _bIsRunning = True
        AdaptSurface()

        download.StartDownloadAllPDF(_patentMembers, _exportpath, _openPdf)

        _bIsRunning = False
        AdaptSurface()
    End Sub

    Private _bAvoidNesting As Boolean
    Public _bIsRunning As Boolean
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        ' Blocks a second click while the confirmation box is still open.
        If _bAvoidNesting Then Return

        _bAvoidNesting = True

        If _bIsRunning Then

            If MsgBox("Do you really want to cancel the export?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Cancelling only clears the flag; the form stays open, and nothing here stops the
                ' export directly.
                _bIsRunning = False
            End If

        Else

            Me.Close()

        End If

        _bAvoidNesting = False

    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        ' On OK, GetFolderPath already updates the field and the textbox; on cancel, it returns
        ' the current path unchanged.
        _exportpath = GetFolderPath()
    End Sub
    Private Function GetFolderPath() As String
        ' Show the FolderBrowserDialog.
        Try

            Dim folderBrowserDialog1 As FolderBrowserDialog = New FolderBrowserDialog
            With folderBrowserDialog1

                .Description = "Export PDF files to:"
                .RootFolder = Environment.SpecialFolder.Desktop
                .SelectedPath = _exportpath

                If (.ShowDialog() = DialogResult.OK) Then
                    _exportpath = .SelectedPath
                    Me.txtFolderSelected.Text = _exportpath
                End If

            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        If String.IsNullOrEmpty(_exportpath) Then Return ""
        Return _exportpath

    End Function

    Private Sub AdaptSurface()

        btnOK.Enabled = Not _bIsRunning
        chkOpenPDF.Enabled = Not _bIsRunning
        chkOpenFolder.Enabled = Not _bIsRunning
        txtFolderSelected.Enabled = Not _bIsRunning

        If _bIsRunning Then
            btnCancel.Text = "Stop"
        Else
            btnCancel.Text = LngSelect.LocalisationDb.GetLng(1999)
        End If

        Me.Refresh()
    End Sub

    Public Sub SetCC_DocNo_Kd(ByVal cc As String, ByVal docNo As String, ByVal kd As String)
        lblMessage.Text = "PDF download for " + (cc & " " & docNo & " " & kd).ToUpper + " in progress . . ."
    End Sub

    Public Sub SetProgress(ByVal nCount As Integer, ByVal nMaxCount As Integer)

        ' Floating division rounded to Integer: 1 of 3 gives 33, and 2 of 3 gives 67. nMaxCount
        ' must be non-zero, because zero gives a non-finite value that cannot convert to Integer.
        Dim nPercentage As Integer = (nCount / nMaxCount) * 100
        prgDownload.Value = nPercentage

        Dim strCount As String = LngSelect.LocalisationDb.GetLng(1050)
        LabelCount.Text = String.Format("{0}: {1} / {2}", strCount, nCount, nMaxCount)
    End Sub

    Public Sub SetErrorMessage(ByVal strErrMsg As String)

        ' Blank messages are ignored; otherwise the bar is forced to 100 and the status text is
        ' replaced.
        If strErrMsg Is Nothing OrElse strErrMsg.Trim.Length = 0 Then Return

        prgDownload.Value = 100
        lblMessage.Text = strErrMsg
    End Sub

End Class
