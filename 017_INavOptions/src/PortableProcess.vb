Imports System.Diagnostics
Imports Common.Diagnostics.ErrorReporting
Imports System.Windows.Forms

''' <summary>
''' Provides functions for restarting the application while in the Portable environment...
''' </summary>
Public Class PortableProcess

    ''' <summary>
    ''' Restart the Invention Navigator
    ''' </summary>
    Public Sub Restart()
        ' The user is asked first; if they answer No, nothing else happens.
        If Me.NeedRestart = True Then
            Try
                Dim myCurrentProcess As Process = Process.GetCurrentProcess()
                'treat Current dir
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\WeldaBex.exe") = False Then
                    ' The restart is refused with a message if the expected executable is not in
                    ' the startup folder.
                    MessageBox.Show("unable to restart: " & System.Windows.Forms.Application.StartupPath & "\WeldaBex.exe  not found!")
                    Exit Sub
                End If
                ' Application.Restart closes the running application and starts a new instance
                ' with the same command line.
                System.Windows.Forms.Application.Restart()
            Catch ex As System.Exception
                ' Errors are reported and also shown to the user, so the running application
                ' carries on after a failed restart.
                ReportError(ex)
                MessageBox.Show("restart failed: " & ex.Message)
            End Try
        End If
    End Sub

    Private Function NeedRestart() As Boolean
        Dim myMl As String = "restart?"
        ' The prompt follows the user's ini language setting: German text when IsGerman is set,
        ' English otherwise, so the initial value is always overwritten.
        If InavUserIni.Instance.IsGerman Then
            myMl = "Um die Änderungen zu übernehmen, muss der Invention Navigator Portable neu gestartet werden." & Environment.NewLine _
                 & Environment.NewLine & "Wollen Sie jetzt neu starten?"
        Else
            myMl = "To apply changes, the Invention Navigator Portable must be restarted." & Environment.NewLine _
                 & Environment.NewLine & "Do you want to restart now?"
        End If

        ' Only a Yes answer returns True.
        If MessageBox.Show(myMl, System.Windows.Forms.Application.ProductName, MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
