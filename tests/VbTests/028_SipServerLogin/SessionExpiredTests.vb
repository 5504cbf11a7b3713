Imports System.Windows.Forms
Imports VelneZa

''' <summary>
''' The handler that FormLogin installs for a session the server let expire: its dialog asks for
''' the password again and logs in anew.
''' </summary>
<Collection("SipServer")>
Public Class SessionExpiredTests

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
    End Sub

    ''' <summary>
    ''' Calls the handler on a thread of its own, as a request that meets the expired session does,
    ''' and answers its dialog with the password (Nothing: Cancel). The handler's result or
    ''' exception; Nothing when it has not returned within 20 seconds.
    ''' </summary>
    Private Shared Function Handle(ByVal handler As SessionExpiredException.ISessionExpiredHandler, ByVal password As String) As Object
        Dim result As Object = Nothing
        Dim caller As New Threading.Thread(Sub()
                                               Try
                                                   result = handler.HandleSessionExpired()
                                               Catch ex As Exception
                                                   result = ex
                                               End Try
                                           End Sub) With {.IsBackground = True}
        caller.Start()
        Dim answered As Boolean = False
        Dim giveUp As Date = Date.Now.AddSeconds(20)
        While caller.IsAlive AndAlso Date.Now < giveUp
            Dim dlg As Form = Application.OpenForms.OfType(Of SipServerLogin.SessionExpiredDialog)().FirstOrDefault(Function(f) f.Visible)
            If dlg IsNot Nothing AndAlso Not answered Then
                answered = True
                dlg.BeginInvoke(New MethodInvoker(
                    Sub()
                        If password IsNot Nothing Then dlg.Controls.Find("txtPassword", True).Single().Text = password
                        Dim button As Control = dlg.Controls.Find(If(password Is Nothing, "cmdCancel", "cmdOk"), True).Single()
                        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
                    End Sub))
            End If
            Threading.Thread.Sleep(100)
        End While
        Return result
    End Function

    ''' <summary>
    ''' A wrong password fails the new login; the next expiry asks again, and Cancel ends it with
    ''' False.
    ''' </summary>
    <Fact>
    Public Sub AfterAFailedLoginTheNextExpiryAsksAgain()
        Dim handler As New SipServerLogin.SessionExpiredHandler("demo")
        Assert.IsAssignableFrom(Of Exception)(Handle(handler, "wrong"))
        Assert.Equal(Of Object)(False, Handle(handler, Nothing))
    End Sub
End Class
