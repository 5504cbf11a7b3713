Imports System.Threading

Public Class SessionExpiredHandler
    Implements VelneZa.SessionExpiredException.ISessionExpiredHandler

    Protected m_username As String
    Protected m_rst As Threading.ManualResetEvent

    Public Sub New(ByVal username As String)
        m_username = username
    End Sub

    Public Function HandleSessionExpired() As Boolean Implements VelneZa.SessionExpiredException.ISessionExpiredHandler.HandleSessionExpired
        ' The first caller creates the event and shows the dialog. Callers arriving meanwhile wait
        ' and then return True whatever the user chose.
        If (m_rst Is Nothing) Then
            m_rst = New Threading.ManualResetEvent(False)
        Else
            m_rst.WaitOne()
            Return True
        End If
        Dim dlg As New SessionExpiredDialog()
        dlg.UserName = m_username
        ' On Cancel the function returns its default, False.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' "1.2.3" becomes 123.
            Dim version As Integer = Integer.Parse(Replace(IxsaLix.ActualVersion.VersionNumber, ".", ""))
            VelneZa.ServerLogin.GetUserInfo(dlg.UserName, dlg.Password, Nothing, version, "")
            HandleSessionExpired = True
        End If
        m_rst.Set()
        ' Clearing the event makes the next expiry prompt again.
        m_rst = Nothing
    End Function

End Class
