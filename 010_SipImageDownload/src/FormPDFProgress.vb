' Progress dialog for a single PDF download, driven from other threads. Show sets up the label and
' the normal taskbar state. SetProgress, SetError and Hide each check Visible and then marshal
' their INVOKE_ counterpart onto the UI thread with Invoke. Cancel raises CancelDownload before
' hiding, and a hide with an error paints the bar red first.
Partial Public Class FormPDFProgress
    Inherits Common.Forms.SipSimpleForm

    Public Event CancelDownload()

    ''' <summary>
    ''' Does nothing while the form is already visible, so the label keeps the first document.
    ''' Example: "ep", "123", "b1" gives "EP 123 B1".
    ''' </summary>
    Public Overloads Sub Show(ByVal cc As String, ByVal docNo As String, ByVal kd As String)
        If Me.Visible = False Then
            TaskProgressState = Common.WindowsAPI.Constants.TBPFLAG.TBPF_NORMAL
            lblMessage.Text = "PDF download for " & (cc & " " & docNo & " " & kd).ToUpper() & " in progress . . ."
            MyBase.Show()
        End If
    End Sub
    Public Function IsVisble() As Boolean
        If Me.IsHandleCreated = False Then
            ' Invoke needs a window handle; without one the form has never been shown, so it
            ' is not visible. Otherwise the Visible result is read on the UI thread.
            Return False
        End If
        Return Me.Invoke(New IsVisbleHandler(AddressOf INVOKE_IsVisble))
    End Function
    Private Delegate Function IsVisbleHandler() As Boolean
    Private Function INVOKE_IsVisble() As Boolean
        Return Me.Visible
    End Function

    Overloads Sub Hide(ByVal isError As Boolean)
        If Me.Visible = True Then
            Me.Invoke(New MethodInvoker(Sub() INVOKE_Hide(isError)))
        End If
    End Sub
    Public Sub SetProgress(ByVal inVal As Integer, ByVal inMax As Integer)
        If Me.Visible = True Then
            Me.Invoke(New MethodInvoker(Sub() INVOKE_SetProgress(inVal, inMax)))
        End If
    End Sub

    Public Sub INVOKE_SetProgress(ByVal inVal As Integer, ByVal inMax As Integer)
        ' The / operator yields a Double, so 3 of 12 gives 25; CInt rounds halves to even, so 1 of
        ' 8 (12.5) gives 12.
        Dim val As Integer = CInt(inVal / inMax * 100)
        prgDownload.GreenPercent = val
        TaskProgressMax = inMax
        TaskProgressVal = inVal
    End Sub
    Private Sub INVOKE_Hide(ByVal isError As Boolean)
        If isError = True Then
            ' This runs on the UI thread, where SetError's Invoke executes directly; the 300 ms
            ' pause comes before the form hides.
            SetError()
            System.Threading.Thread.Sleep(300)
        End If
        MyBase.Hide(True)
    End Sub

    Public Sub SetError()
        SetError("", Nothing)
    End Sub
    Public Sub SetError(ByVal inMessage As String, ByVal inImage As System.Drawing.Image)
        If Me.Visible = True Then
            Me.Invoke(New MethodInvoker(Sub() INVOKE_SetError(inMessage, inImage)))
        End If
    End Sub
    Private Sub INVOKE_SetError(ByVal inMessage As String, ByVal inImage As System.Drawing.Image)
        prgDownload.RedPercent = 100
        TaskProgressMax = 100
        TaskProgressVal = 100
        TaskProgressState = Common.WindowsAPI.Constants.TBPFLAG.TBPF_ERROR
        ' An empty or blank message, as sent by the parameterless overload, keeps the current
        ' label text.
        If inMessage IsNot Nothing AndAlso inMessage.Trim.Length > 0 Then lblMessage.Text = inMessage
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Handlers run synchronously before the form hides.
        RaiseEvent CancelDownload()
        MyBase.Hide(True)
    End Sub

End Class
