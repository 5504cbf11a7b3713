' Opens online help for a block under its HelpLinkKey plus an underscore, and reports and shows
' any error.
Imports VelneZa.HelpLink

Public Class SearchBlockHelpViewer

    Public Shared Sub ShowOnlineHelp(ByVal sender As BaseBlock)
        Try
            OpenHelp(sender.HelpLinkKey & "_")
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
