' Lets the user pick one of three chart layouts, either through radio buttons or by clicking the
' matching picture. The Checked events record the choice in _style. Button1 then stores it as the
' standard layout option, or 0 when chkStandard is unchecked, and closes the dialog with OK.
' Callers read the choice afterwards through getDiagStyle.
Imports System.Windows.Forms
Imports LngSelect
Imports INavOptions

Public Class FormChartStyle
    ''' <summary>
    ''' Holds 0 until a radio button is checked, then 1, 2 or 3 for RadioButton1 to RadioButton3.
    ''' </summary>
    Dim _style As Int16
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Call InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = LocalisationDb.GetLng(2203)

    End Sub


    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            _style = 1
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            _style = 2
        End If

    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked Then
            _style = 3
        End If

    End Sub


    Public Function getDiagStyle() As Int16
        Return _style
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If chkStandard.Checked Then
            INavOptions.SimpleInterface.Default.OptionNum("stndFamChartLayt") = _style
        Else
            ' Stores 0 here, but getDiagStyle still returns the chosen layout.
            INavOptions.SimpleInterface.Default.OptionNum("stndFamChartLayt") = 0
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' Setting Checked raises RadioButton1_CheckedChanged first, so _style is already 1 when
        ' Button1_Click saves it and closes the form.
        RadioButton1.Checked = True
        Button1_Click(sender, e)

    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        RadioButton2.Checked = True
        Button1_Click(sender, e)

    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        RadioButton3.Checked = True
        Button1_Click(sender, e)


    End Sub
End Class
