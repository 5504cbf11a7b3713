Imports Common.Controls
Imports VelneZa.Analyse
Imports LngSelect

''' <summary>
''' The ranked applicant groups of the program's automatic grouping in a result table, filled by
''' TopAppBuilderAutoClass (rows keyed by their place in its list). Ticked groups are added to the
''' search, the list can be reloaded with more groups, and the applicant grouping dialog opened;
''' the smart text box finds a group by the start of its name.
''' </summary>
Public Class FormTopAppAutoClass
    Inherits Common.Forms.SipSimpleForm

    Public Event AddToSearch(ByVal lst As Dictionary(Of Integer, String))
    Public Event UpdateList(ByVal cnt As Integer)
    Public Event OpenApplicantClassification()

    Friend WithEvents lstTopApp As SipExtendedView
    Friend WithEvents smrtTxtBox As SmartTextBox
    Protected WithEvents cmbTop As ComboBox
    Protected WithEvents btnChange As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnAddToSearch As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnGrouping As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnClose As LngSelect.LocalisedControls.SipSimpleButton
    Protected TitleLngId As Long = 5021

    ''' <summary>
    ''' The builder's list, in the order of the row keys.
    ''' </summary>
    Private _entries As List(Of AnalyseEntry)

    Public Sub New()
        MyBase.New()
        lstTopApp = New SipExtendedView
        lstTopApp.Dock = DockStyle.Fill
        lstTopApp.AllowUserToAddRows = False
        lstTopApp.AllowUserToDeleteRows = False
        lstTopApp.RowHeadersVisible = False
        lstTopApp.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        lstTopApp.BackgroundColor = Color.White

        smrtTxtBox = New SmartTextBox
        smrtTxtBox.ItemList = New List(Of BaseSmartTextBox.ItemTemplate)
        smrtTxtBox.Dock = DockStyle.Top
        smrtTxtBox.Height = 22

        cmbTop = New ComboBox
        cmbTop.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTop.Items.AddRange(New Object() {"Show Top100", "Show Top500", "Show Top1000", "Show Top5000", "Show All"})
        cmbTop.SelectedIndex = 0
        cmbTop.Location = New Point(8, 8)
        cmbTop.Width = 160
        btnChange = NewButton(7, New Point(176, 7))
        btnChange.Width = 80
        btnAddToSearch = NewButton(2631, New Point(0, 7))
        btnAddToSearch.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnGrouping = NewButton(5022, New Point(0, 7))
        btnGrouping.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnGrouping.Width = 170
        btnClose = NewButton(1999, New Point(0, 7))
        btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        Dim pnl As New Panel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 38
        pnl.Controls.AddRange(New Control() {cmbTop, btnChange, btnAddToSearch, btnGrouping, btnClose})
        Controls.Add(lstTopApp)
        Controls.Add(smrtTxtBox)
        Controls.Add(pnl)
        Size = New Size(760, 560)
        btnClose.Left = pnl.Width - btnClose.Width - 8
        btnGrouping.Left = btnClose.Left - btnGrouping.Width - 8
        btnAddToSearch.Left = btnGrouping.Left - btnAddToSearch.Width - 8
        StartPosition = FormStartPosition.CenterScreen
        RememberPosition = False
        Translate()
    End Sub

    Private Function NewButton(ByVal lngId As Long, ByVal location As Point) As LngSelect.LocalisedControls.SipSimpleButton
        Dim btn As New LngSelect.LocalisedControls.SipSimpleButton
        btn.LngId = lngId
        btn.Size = New Size(120, 24)
        btn.Location = location
        Return btn
    End Function

    ''' <summary>
    ''' Sets the texts in the language chosen now.
    ''' </summary>
    Public Sub Translate()
        Text = LocalisationDb.GetLng(TitleLngId)
        For Each btn As LngSelect.LocalisedControls.SipSimpleButton In New LngSelect.LocalisedControls.SipSimpleButton() {btnChange, btnAddToSearch, btnGrouping, btnClose}
            btn.LngId = btn.LngId
        Next
    End Sub

    Public Overloads Sub Show(ByVal lst As List(Of AnalyseEntry))
        _entries = lst
        Show()
    End Sub

    Public Overloads Sub BringToFront(ByVal lst As List(Of AnalyseEntry))
        _entries = lst
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        BringToFront()
    End Sub

    ''' <summary>
    ''' The ticked groups by id; each group once.
    ''' </summary>
    Private Sub btnAddToSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddToSearch.Click
        Dim lst As New Dictionary(Of Integer, String)
        For Each row As SipViewRow In lstTopApp.Rows
            If CBool(row.Cells(0).Value) Then
                Dim ety As AnalyseEntry = _entries(CInt(row.Key))
                If Not lst.ContainsKey(CInt(ety.Id)) Then lst.Add(CInt(ety.Id), ety.Name)
            End If
        Next
        If lst.Count = 0 Then
            Dim dlg As New Common.Forms.DialogBox
            dlg.ShowError(LocalisationDb.GetLng(4973))
            Return
        End If
        RaiseEvent AddToSearch(lst)
    End Sub

    ''' <summary>
    ''' Top 100 to 5000, or -1 for all groups.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChange.Click
        Dim counts() As Integer = {100, 500, 1000, 5000, -1}
        RaiseEvent UpdateList(counts(cmbTop.SelectedIndex))
    End Sub

    Private Sub btnGrouping_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGrouping.Click
        RaiseEvent OpenApplicantClassification()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Selects the first row whose name (column 2) starts with the typed text.
    ''' </summary>
    Private Sub smrtTxtBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles smrtTxtBox.TextChanged
        TopAppRowSearch.SelectFirstStartingWith(lstTopApp, smrtTxtBox.Text.Trim)
    End Sub

End Class
