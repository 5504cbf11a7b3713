Imports LngSelect
Imports INavOptions
Public Class frmSelectLayout

    Public Sub New()

        InitializeComponent()
        Me.Text = LocalisationDb.GetLng(2203)
    End Sub
    Private Sub frmSelectLayout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking the horizontal option here fires its CheckedChanged handler, so treeLayout is 1
        ' each time the form opens.
        Me.optHori.Checked = True
    End Sub


    Private Sub optHori_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optHori.CheckedChanged
        If optHori.Checked = True Then
            treeLayout = 1
            ' Clearing the other option keeps just one layout selected; the vertical handler does
            ' the mirror step with value 2.
            optVerti.Checked = False
        End If
    End Sub

    Private Sub optVerti_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optVerti.CheckedChanged
        If optVerti.Checked = True Then
            treeLayout = 2
            optHori.Checked = False
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The saved option gets the chosen layout (1 horizontal, 2 vertical) only when this box is
        ' ticked; otherwise 0 is stored instead.
        If chkSetStnd.Checked Then
            SimpleInterface.Default.OptionNum("stndCitTreeLayt") = treeLayout
        Else
            SimpleInterface.Default.OptionNum("stndCitTreeLayt") = 0
        End If
        Me.Close()
    End Sub
End Class
