' Shows a dialog that lists the names from a caller-supplied dictionary in a combo box, next to
' four check boxes. On load it fills the list and selects the first entry, which fires the
' selection handler that resets the check boxes. OK or Cancel sets DialogResult and closes the
' dialog. The caller then reads the chosen name through GetTranslationLanguage.
Imports LngSelect
Public Class FormTranslation
    ''' <summary>
    ''' Keys are ids and values are display names. Only the values reach the combo box, so the id of
    ''' the chosen item is not kept.
    ''' </summary>
    Private _lngLst As Dictionary(Of Long, String) = Nothing

    Sub New(ByVal inLngLst As Dictionary(Of Long, String))

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        Me.InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me._lngLst = inLngLst

        Me.StartPosition = FormStartPosition.CenterParent

        Me.Text = ExtendedInterface.MachineTranslation
    End Sub


    Private Sub FormTranslation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.InitLanguages()
        Me.chkTitle.Checked = False
        Me.chkAbst.Checked = False
        Me.chkClaim.Checked = False
        Me.chkDsc.Checked = False

        ' Selecting index 0 raises cmbLng_SelectedIndexChanged. With an empty dictionary, this
        ' assignment throws ArgumentOutOfRangeException.
        Me.cmbLng.SelectedIndex = 0
    End Sub

    Private Sub InitLanguages()
        Me.cmbLng.Items.Clear()
        For Each lid As Long In Me._lngLst.Keys
            Me.cmbLng.Items.Add(Me._lngLst(lid))
        Next
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmbLng_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLng.SelectedIndexChanged
        Dim selLng As String = Me.cmbLng.Items(Me.cmbLng.SelectedIndex).ToString
        Me.chkTitle.Enabled = True
        Me.chkAbst.Enabled = True
        Me.chkClaim.Enabled = True
        Me.chkDsc.Enabled = True
        Me.chkTitle.Checked = False
        Me.chkAbst.Checked = False
        Me.chkClaim.Checked = False
        Me.chkDsc.Checked = False
        ' Because all four boxes were enabled just above, chkAbst is the only checked box after
        ' every selection change.
        If Me.chkAbst.Enabled Then
            Me.chkAbst.Checked = True
        End If
        If (Me.chkClaim.Enabled And Not chkAbst.Enabled) Then
            Me.chkClaim.Checked = True
        End If
        If (Me.chkDsc.Enabled And Not chkAbst.Enabled And Not chkClaim.Enabled) Then
            Me.chkDsc.Checked = True
        End If
    End Sub

    Public Function GetTranslationLanguage() As String
        ' Returns the display name rather than its id, read from the current selection.
        Return Me.cmbLng.Items(Me.cmbLng.SelectedIndex).ToString
    End Function
End Class
