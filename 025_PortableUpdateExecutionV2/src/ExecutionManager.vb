''' <summary>
''' Runs the update on the shared execution form. It waits three seconds, clears the startup folder,
''' unpacks the archive into it, starts the executable from that folder and then exits the
''' application. Before each step it writes a status text to the form's label and calls DoEvents, so
''' the text repaints before the blocking work that follows. A failed step puts its error text in
''' the label and returns, leaving the application open so the message stays visible. The progress
''' bar is zeroed here; the extraction step sizes and advances it.
''' </summary>
Public Class ExecutionManager

    Public Sub New()

    End Sub

    Public Sub UpdatePortable()
        Dim bln As Boolean
        Dim tool As ExecutionTools
        Dim strZipFileName As String
        Dim strErr As String

        tool = New ExecutionTools
        strZipFileName = "WeldaBexStandalone.zip"
        strErr = ""

        With frmExecution
            .lblStat.Text = "waiting..."
            Application.DoEvents()
            System.Threading.Thread.Sleep(3000)

            .lblStat.Text = "removing old content..."
            Application.DoEvents()
            bln = tool.ClearPortableStandAloneDirectory(strErr)
            If bln = False Then
                .lblStat.Text = strErr
                Application.DoEvents()
                Exit Sub
            End If

            .lblStat.Text = "extracting files..."
            .progressBar.Maximum = 0
            .progressBar.Value = 0
            Application.DoEvents()
            bln = tool.ExtractingFiles(Application.StartupPath & "\" & strZipFileName, Application.StartupPath & "\", strErr)
            If bln = False Then
                .lblStat.Text = strErr
                Application.DoEvents()
                Exit Sub
            End If

            .lblStat.Text = "starting portable..."
            Application.DoEvents()
            Try
                Shell(Application.StartupPath & "\WeldaBex.exe", AppWinStyle.NormalFocus)
            Catch ex As Exception
                .lblStat.Text = "unable to start WeldaBex.exe: " & ex.Message
                Application.DoEvents()
                Exit Sub
            End Try

            .lblStat.Text = "shutting down..."
            Application.DoEvents()
            Application.Exit()

        End With
    End Sub

End Class
