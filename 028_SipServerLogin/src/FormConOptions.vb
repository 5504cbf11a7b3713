' Lets the user view and edit the proxy settings held in the shared CustomProxyCfg.Default. On
' load, the text boxes are filled from the stored configuration. On OK, their values are written
' back into that instance, and a proxy is built and tested. Only a passing test makes it the
' global proxy.
Option Explicit On
Option Strict On

Imports VelneZa.MessageCompClient
Imports System.Net

Public Class FormConOptions

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Form eventhandling"
    Private Sub Form_Load() Handles Me.Load
        GetProxyOptionsFromConfigFile()
    End Sub

    Private Sub GetProxyOptionsFromConfigFile()
        Dim _proxOptions As CustomProxyCfg = CustomProxyCfg.Default().GetCfg()

        ' When both the address and the user name are empty, the boxes keep their designer values,
        ' so the port and password are not loaded either.
        If Not String.IsNullOrEmpty(_proxOptions.ProxyAddress) Or Not String.IsNullOrEmpty(_proxOptions.ProxyUserName) Then
            txtProxyAdr.Text = _proxOptions.ProxyAddress
            txtProxyPort.Text = _proxOptions.ProxyPort.ToString
            txtProxyPwd.Text = _proxOptions.ProxyPassword
            txtProxyUsr.Text = _proxOptions.ProxyUserName
        End If
    End Sub

    Public Sub SetProxyOptions(ByVal _proxyOptions As CustomProxyCfg)
        Me.txtProxyAdr.Text = _proxyOptions.ProxyAddress
        Me.txtProxyPort.Text = _proxyOptions.ProxyPort.ToString
        Me.txtProxyPwd.Text = _proxyOptions.ProxyPassword
        Me.txtProxyUsr.Text = _proxyOptions.ProxyUserName
    End Sub

    Public Function GetProxyOptions() As CustomProxyCfg
        ' The values go into the shared CustomProxyCfg.Default, so the returned object is that
        ' same instance.
        CustomProxyCfg.Default.ProxyAddress = Me.txtProxyAdr.Text
        CustomProxyCfg.Default.UseProxy = Me.txtProxyAdr.Text <> ""
        ' Throws on an empty or non-integer port, and btnOk_Click catches this.
        CustomProxyCfg.Default.ProxyPort = Integer.Parse(Me.txtProxyPort.Text)
        CustomProxyCfg.Default.ProxyPassword = Me.txtProxyPwd.Text
        CustomProxyCfg.Default.ProxyUserName = Me.txtProxyUsr.Text
        Return CustomProxyCfg.Default
    End Function

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Try
            Dim _proxy As IWebProxy
            Dim _conOptions As CustomProxyCfg = GetProxyOptions()
            _proxy = _conOptions.GetProxy()
            ' The dialog still closes with OK when the test fails; only the global proxy is left
            ' unchanged.
            If CustomProxyCfg.Default.TestProxy(_proxy, "") Then
                CustomProxyCfg.Default.SetGlobalProxy(_proxy)
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Catch ex As Exception
            ' On any failure the dialog stays open and the exception text appears in the status
            ' label.
            lblStat.LngId = 0
            lblStat.Text = ex.Message
        End Try
    End Sub

    Private Sub btnAbort_Click(sender As System.Object, e As System.EventArgs) Handles btnAbort.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtProxyPort_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtProxyPort.TextChanged
        ' Clears the whole entry, so typing "80a" leaves an empty box.
        If Not IsNumeric(txtProxyPort.Text) Then
            txtProxyPort.Text = ""
        End If
    End Sub
#End Region

End Class
