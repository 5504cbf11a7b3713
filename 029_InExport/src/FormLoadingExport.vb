' 019's import shows this window too and sets its path label, a Friend control of the designer.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("InImport")>

''' <summary>
''' The progress window of ResultListData's download: ShowWindow runs it on its own thread, the
''' download thread reports through SetText and SetProgress and ends it with CloseWindow. Closing it
''' by hand before that cancels the download.
''' </summary>
Partial Public Class FormLoading

    Private mCancelled As Boolean = False
    Private mClosing As Boolean = False

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mCancelled
        End Get
    End Property

    Public Sub SetText(text As String)
        OnOwnThread(Sub()
                        lblHead.Text = text
                        lblPath.Text = ""
                    End Sub)
    End Sub

    Public Sub SetProgress(percent As Integer)
        OnOwnThread(Sub()
                        progBar.GrayPercent = percent
                        progBar.Refresh()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Shows the window on the calling thread until CloseWindow or the user closes it.
    ''' </summary>
    Public Sub ShowWindow()
        ShowDialog()
    End Sub

    Public Sub CloseWindow()
        mClosing = True
        ' Before the window has a handle, Shown closes it.
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

    Private Sub OnOwnThread(act As MethodInvoker)
        If IsHandleCreated AndAlso InvokeRequired Then
            BeginInvoke(act)
        Else
            act()
        End If
    End Sub

    Private Sub FormLoading_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If mClosing Then Close()
    End Sub

    Private Sub FormLoading_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not mClosing Then mCancelled = True
    End Sub
End Class
