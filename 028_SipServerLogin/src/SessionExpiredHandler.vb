' Lets one thread re-authenticate through a dialog when the session expires while concurrent
' callers wait. The first caller creates the reset event and shows the dialog; later ones block on
' it and return True whatever the outcome.
Imports System.Threading

Public Class SessionExpiredHandler
    Implements VelneZa.SessionExpiredException.ISessionExpiredHandler

    Protected m_username As String
    Protected m_rst As Threading.ManualResetEvent
    Private ReadOnly m_lock As New Object()

    Public Sub New(ByVal username As String)
        m_username = username
    End Sub

    Public Function HandleSessionExpired() As Boolean Implements VelneZa.SessionExpiredException.ISessionExpiredHandler.HandleSessionExpired
        Dim rst As Threading.ManualResetEvent = Nothing
        SyncLock m_lock
            If (m_rst Is Nothing) Then
                m_rst = New Threading.ManualResetEvent(False)
            Else
                rst = m_rst
            End If
        End SyncLock
        If rst IsNot Nothing Then
            rst.WaitOne()
            Return True
        End If
        Try
            Dim dlg As New SessionExpiredDialog()
            dlg.UserName = m_username
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Version "3.2.1" is sent as 321.
                Dim version As Integer = Integer.Parse(Replace(IxsaLix.ActualVersion.VersionNumber, ".", ""))
                VelneZa.ServerLogin.GetUserInfo(dlg.UserName, dlg.Password, Nothing, version, "")
                HandleSessionExpired = True
            End If
        Finally
            ' Setting and clearing the event in Finally releases waiters and lets the next expiry
            ' show a fresh dialog, even if login throws.
            SyncLock m_lock
                m_rst.Set()
                m_rst = Nothing
            End SyncLock
        End Try
    End Function

End Class
