Imports System.Windows.Forms
Imports DownloadArea

''' <summary>
''' Windows whose table layouts hold 009's ButtonExt, LabelExt and RadioButtonExt, which set their
''' own height on each size change: each is shown as its caller shows it, its layout settles, and it
''' closes again.
''' </summary>
<Collection("SipServer")>
Public Class ExtControlWindowTests
    Implements IClassFixture(Of UserAppDataFixture)

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
        INavOptions.ExtendedInterface.Default.InitOptionsDB()
        LngSelect.LocalisationDb.Load(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")))
    End Sub

    ''' <summary>
    ''' Shows form by show and closes it by close when the message loop first runs idle with the
    ''' window shown. A layout that never settles keeps the loop busy: then the window is closed
    ''' after ten seconds and the test fails.
    ''' </summary>
    Private Shared Sub ShowAndClose(ByVal form As Form, ByVal show As Action, ByVal close As Action)
        Dim settled As Boolean = False
        Dim closed As Boolean = False
        Dim closeOnce = Sub()
                            If Not closed Then
                                closed = True
                                close()
                            End If
                        End Sub
        Dim onIdle As EventHandler = Sub()
                                         If form.Visible Then
                                             settled = True
                                             closeOnce()
                                         End If
                                     End Sub
        Using timer As New Timer With {.Interval = 10000}
            AddHandler timer.Tick, Sub() closeOnce()
            AddHandler Application.Idle, onIdle
            timer.Start()
            Try
                show()
                ' A modeless window: the loop has run idle once DoEvents returns.
                While Not closed
                    Application.DoEvents()
                    onIdle(Nothing, EventArgs.Empty)
                End While
            Finally
                RemoveHandler Application.Idle, onIdle
            End Try
        End Using
        Assert.True(settled, form.Name & " never settled")
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub WindowsWithExtControlsShowAndClose()
        ' 005's menu: password change, patent number search (modal).
        Using change As New FormChangePw
            change.usrNme = VelneZa.User.Login.ActiveUser.Name
            ShowAndClose(change, Sub() change.ShowDialog(), AddressOf change.Close)
        End Using
        ShowAndClose(FormSearchPatentNumber.Instance, Sub() FormSearchPatentNumber.Instance.ShowDialog(), AddressOf FormSearchPatentNumber.Instance.Close)

        ' 005's applicant relation (FormMainOverView.OpenApplicantRelation), modeless.
        Using relation As New ApplicantClass2.SelectSipStdDialog With {.AddToSearch = New AddApplicantToSearch}
            ShowAndClose(relation, AddressOf relation.Show, AddressOf relation.Close)
        End Using

        ' 005's graphical analysis (FormMainOverView.ShowGraphicalAnalyse). Its closing handler
        ' clears MeGlob.Glob1, which holds WPF types and does not load under Mono: it is disposed.
        Dim analyse As New Forms.FormAnalyse
        ShowAndClose(analyse, AddressOf analyse.Show, AddressOf analyse.Dispose)
    End Sub
End Class
