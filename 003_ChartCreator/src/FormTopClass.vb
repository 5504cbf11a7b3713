Imports Common.Controls
Imports LngSelect

''' <summary>
''' The ranked IPC or CPC classes of a result table, filled by ClassificationAnalyse. The ticked
''' classes are charted (OkClicked; per year also cumulated when chosen); cmdChange reloads the list
''' with another number of classes and, for IPC, another level, which is raised as IpcLvlChanged
''' or, for a list of chosen members, IpcLvlChangedMemLst.
''' </summary>
Public Class FormTopClass
    Inherits Common.Forms.SipSimpleForm

    ''' <summary>
    ''' OkClicked carries nothing, so its handler reads the ticked rows and chkCummulated itself.
    ''' The two reload events carry the level, table and range chosen in cmdChange_Click.
    ''' </summary>
    Public Event OkClicked()
    Public Event IpcLvlChanged(ByVal lvl As Short, ByVal svrTabId As Long, ByVal range As Long)
    Public Event IpcLvlChangedMemLst(ByVal lvl As Short, ByVal memLst As Integer(), ByVal svrTabId As Long, ByVal range As Long)

    Friend WithEvents lstClass As SipExtendedView
    Friend WithEvents progressbar As SipProgressBar
    Friend WithEvents lblLoading As LngSelect.LocalisedControls.Label
    Friend WithEvents chkUseLvl As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmbIpcLvl As ComboBox
    Friend WithEvents cmbTop As ComboBox
    Friend WithEvents chkCummulated As CheckBox
    Friend WithEvents cmdChange As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents btnClose As LngSelect.LocalisedControls.SipSimpleButton

    ''' <summary>
    ''' These are set only by SetParams. Until it is called they are False, 0 and Nothing, so
    ''' SetParams must run before the user can press cmdChange.
    ''' </summary>
    Private _isMemLst As Boolean
    Private _memLst As Integer()
    Private _svrTabId As Long

    Public Sub New()
        MyBase.New()
        lstClass = New SipExtendedView
        lstClass.Dock = DockStyle.Fill
        lstClass.AllowUserToAddRows = False
        lstClass.AllowUserToDeleteRows = False
        lstClass.RowHeadersVisible = False
        lstClass.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        lstClass.BackgroundColor = Color.White
        progressbar = New SipProgressBar
        progressbar.Size = New Size(300, 24)
        ' The progress bar and loading label start hidden. They are undocked and are raised above
        ' the list further down.
        progressbar.Visible = False
        lblLoading = New LngSelect.LocalisedControls.Label
        lblLoading.AutoSize = True
        lblLoading.Font = New Font("Verdana", 15.75!)
        lblLoading.LngId = 2358
        lblLoading.Visible = False

        chkUseLvl = New LngSelect.LocalisedControls.CheckBox
        chkUseLvl.LngId = 2796
        chkUseLvl.AutoSize = True
        chkUseLvl.Location = New Point(12, 8)
        cmbIpcLvl = New ComboBox
        cmbIpcLvl.DropDownStyle = ComboBoxStyle.DropDownList
        ' The five level texts come from ids 2797 to 2801, so combo index 0 to 4 becomes level 1
        ' to 5 in cmdChange_Click.
        For lngId As Long = 2797 To 2801
            cmbIpcLvl.Items.Add(LocalisationDb.GetLng(lngId))
        Next
        cmbIpcLvl.SelectedIndex = 0
        ' The combo stays disabled until chkUseLvl is ticked. cmdChange_Click checks this Enabled
        ' state, not the check box, to decide whether a level is sent.
        cmbIpcLvl.Enabled = False
        cmbIpcLvl.Location = New Point(180, 6)
        cmbIpcLvl.Width = 180
        chkCummulated = New CheckBox
        chkCummulated.Text = "Cumulated"
        chkCummulated.AutoSize = True
        chkCummulated.Location = New Point(12, 36)
        cmbTop = New ComboBox
        cmbTop.DropDownStyle = ComboBoxStyle.DropDownList
        ' These five entries match the ranges array in cmdChange_Click by index. A sixth entry
        ' without a sixth range would throw an IndexOutOfRangeException there.
        cmbTop.Items.AddRange(New Object() {"Show Top100", "Show Top500", "Show Top1000", "Show Top5000", "Show All"})
        cmbTop.SelectedIndex = 0
        cmbTop.Location = New Point(180, 34)
        cmbTop.Width = 180
        cmdChange = New LngSelect.LocalisedControls.SipSimpleButton
        cmdChange.LngId = 7
        cmdChange.Location = New Point(370, 6)
        cmdChange.Size = New Size(75, 50)
        btnOk = New LngSelect.LocalisedControls.SipSimpleButton
        btnOk.LngId = 122
        btnClose = New LngSelect.LocalisedControls.SipSimpleButton
        btnClose.LngId = 1999

        Dim pnl As New Panel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 64
        pnl.Controls.AddRange(New Control() {chkUseLvl, cmbIpcLvl, chkCummulated, cmbTop, cmdChange})
        ' The undocked overlays are added before the Fill list, and the bottom panel is added
        ' last, so the panel docks first and the list fills the rest.
        Controls.Add(progressbar)
        Controls.Add(lblLoading)
        Controls.Add(lstClass)
        Controls.Add(pnl)
        Size = New Size(800, 571)
        ' Close and Ok sit on the panel's second row (y 32), right to left, 118 pixels apart. For
        ' a 784-pixel panel: Close at 666, Ok at 548.
        Dim x As Integer = pnl.Width
        For Each btn As LngSelect.LocalisedControls.SipSimpleButton In New LngSelect.LocalisedControls.SipSimpleButton() {btnClose, btnOk}
            btn.Size = New Size(110, 24)
            x -= btn.Width + 8
            btn.Location = New Point(x, 32)
            btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            pnl.Controls.Add(btn)
        Next
        ' Bringing the bar and label to the front keeps them drawn over the list whenever they are
        ' made visible.
        progressbar.BringToFront()
        lblLoading.BringToFront()
        StartPosition = FormStartPosition.CenterScreen
        RememberPosition = False
    End Sub

    ''' <summary>
    ''' The title and what a reload asks for: the result table, or the chosen members of it.
    ''' </summary>
    Public Sub SetParams(ByVal title As String, ByVal isMemLst As Boolean, ByVal svrTabId As Long, ByVal memLst As Integer())
        Text = title
        _isMemLst = isMemLst
        _svrTabId = svrTabId
        _memLst = memLst
    End Sub

    Private Sub chkUseLvl_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseLvl.CheckedChanged
        ' The level combo is enabled only while its box is ticked, so an unticked box always sends
        ' level 0.
        cmbIpcLvl.Enabled = chkUseLvl.Checked
    End Sub

    ''' <summary>
    ''' Top range 100 to 5000, or -1 for all; level 1 to 5, or 0 when no level is chosen.
    ''' </summary>
    Private Sub cmdChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdChange.Click
        ' Example: with "Show Top1000" (index 2) and the third level chosen with the box ticked,
        ' range is 1000 and lvl is 3. With the box unticked, lvl stays 0.
        Dim ranges() As Long = {100L, 500L, 1000L, 5000L, -1L}
        Dim range As Long = ranges(cmbTop.SelectedIndex)
        Dim lvl As Short = 0
        If cmbIpcLvl.Enabled Then lvl = CShort(cmbIpcLvl.SelectedIndex + 1)
        ' The event is chosen by the flag from SetParams. Only the member-list event passes the
        ' stored members along.
        If _isMemLst Then
            RaiseEvent IpcLvlChangedMemLst(lvl, _memLst, _svrTabId, range)
        Else
            RaiseEvent IpcLvlChanged(lvl, _svrTabId, range)
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        RaiseEvent OkClicked()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

End Class
