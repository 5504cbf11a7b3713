Imports System.Windows.Forms
Imports SipServerLogin

<Collection("SipServer")>
Public Class FormLoginTests
    Implements IClassFixture(Of UserAppDataFixture)

    Public Sub New(ByVal fixture As SipServerFixture)
    End Sub

    ''' <summary>
    ''' Opening the login window asks the server for its planned down times and shows them; closed
    ''' without a login, the window answers NotSet. Message boxes (here: no logo beside the test
    ''' runner) are closed as they come.
    ''' </summary>
    <Fact>
    Public Sub LoginWindowShowsTheServersPlannedMaintenance()
        INavOptions.ExtendedInterface.Default.InitOptionsDB()
        INavOptions.ExtendedInterface.Default.AutoLogin = False
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lng.db"), True)
        Dim info As String = Nothing
        Using f As New FormLogin, closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        Dim others = Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot f).ToList()
                                        others.ForEach(Sub(o) o.Close())
                                        If others.Count = 0 AndAlso f.Visible Then
                                            info = f.Controls.Find("lblInfo", True)(0).Text
                                            f.Close()
                                        End If
                                    End Sub
            closer.Start()
            Assert.Equal(LoginResult.NotSet, f.ShowDialog(Nothing, False))
        End Using
        Assert.Contains("Planned maintenance", info)
    End Sub
End Class
