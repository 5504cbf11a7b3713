Imports Common.Controls
Imports LngSelect

''' <summary>
''' The top applicants of a period, filled by TopApplicantsPerYear: the applicants ticked in the
''' list are drawn per year (OkClicked, cumulated when chosen) or exported to Excel (ExcelExport);
''' the smart text box finds an applicant by the start of its name.
''' </summary>
Public Class ApplicantsOverviewForm
    Inherits Common.Forms.SipSimpleForm

    ''' <summary>
    ''' Both events carry no arguments, so a handler has to read the ticked rows of lstTopApp and
    ''' the state of chkCummulated through the Friend fields below.
    ''' </summary>
    Public Event OkClicked()
    Public Event ExcelExport()

    Friend WithEvents lstTopApp As SipExtendedView
    Friend WithEvents textBoxSmrt As SmartTextBox
    Friend WithEvents chkCummulated As CheckBox
    Private WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnExcelExport As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnClose As LngSelect.LocalisedControls.SipSimpleButton

    Public Sub New()
        MyBase.New()
        lstTopApp = New SipExtendedView
        lstTopApp.Dock = DockStyle.Fill
        lstTopApp.AllowUserToAddRows = False
        lstTopApp.AllowUserToDeleteRows = False
        lstTopApp.RowHeadersVisible = False
        lstTopApp.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        lstTopApp.BackgroundColor = Color.White

        textBoxSmrt = New SmartTextBox
        ' The typed text is matched against the grid rows in textBoxSmrt_TextChanged, so this item
        ' list stays empty.
        textBoxSmrt.ItemList = New List(Of BaseSmartTextBox.ItemTemplate)
        textBoxSmrt.Dock = DockStyle.Top
        textBoxSmrt.Height = 22

        chkCummulated = New CheckBox
        chkCummulated.Text = "Cumulated"
        chkCummulated.AutoSize = True
        chkCummulated.Location = New Point(8, 10)
        btnOk = New LngSelect.LocalisedControls.SipSimpleButton
        btnOk.LngId = 122
        btnExcelExport = New LngSelect.LocalisedControls.SipSimpleButton
        btnExcelExport.Text = "Excel"
        btnClose = New LngSelect.LocalisedControls.SipSimpleButton
        btnClose.LngId = 1999

        Dim pnl As New Panel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 38
        pnl.Controls.Add(chkCummulated)
        ' The Fill list is added first because WinForms docks the last-added controls first: the
        ' bottom panel and the top text box take their edges, and the list fills the space between
        ' them.
        Controls.Add(lstTopApp)
        Controls.Add(textBoxSmrt)
        Controls.Add(pnl)
        Size = New Size(640, 560)
        ' The panel width is read after the form's size is set, so the buttons are measured from
        ' the panel's docked width.
        Dim x As Integer = pnl.Width
        ' Buttons are placed right to left, each 118 pixels (110 wide plus 8 gap) left of the one
        ' before. For a 624-pixel panel: Close at 506, Excel at 388, Ok at 270.
        For Each btn As LngSelect.LocalisedControls.SipSimpleButton In New LngSelect.LocalisedControls.SipSimpleButton() {btnClose, btnExcelExport, btnOk}
            btn.Size = New Size(110, 24)
            x -= btn.Width + 8
            btn.Location = New Point(x, 7)
            ' The right anchor keeps the buttons at the same distance from the right edge when the
            ' form is resized.
            btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            pnl.Controls.Add(btn)
        Next
        StartPosition = FormStartPosition.CenterScreen
        RememberPosition = False
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        RaiseEvent OkClicked()
    End Sub

    Private Sub btnExcelExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcelExport.Click
        RaiseEvent ExcelExport()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Selects the first row whose applicant (column 2) starts with the typed text.
    ''' </summary>
    Private Sub textBoxSmrt_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textBoxSmrt.TextChanged
        ' Trimming means stray spaces do not block a match. Blank text trims to "", which leaves
        ' the current selection unchanged.
        TopAppRowSearch.SelectFirstStartingWith(lstTopApp, textBoxSmrt.Text.Trim)
    End Sub

End Class
