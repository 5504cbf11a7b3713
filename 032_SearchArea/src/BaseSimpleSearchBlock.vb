' Builds a search block whose content panel holds a grey multiline placeholder text box, a blue
' title label, an image label and a right-hand column with clear and help buttons. InitBlock
' creates the placeholder before the base initialisation, fixes the height at 85, adds the title,
' image and button column, then passes the placeholder to SetExampleText and raises it. Clicking
' or dragging onto the placeholder hides it and hands control to the subclass through the two
' required hooks. Subclasses toggle it back with ShowExampleText and HideExampleText, and the
' clear button routes to ClearBlock.
Partial Public MustInherit Class BaseSimpleSearchBlock
    Inherits BaseSearchBlock
    Protected pnlRight As Panel = Nothing
    Protected pnlTop As Panel = Nothing
    Protected pnlRightMargin As Panel = Nothing
    Protected pnlTopMargin As Panel = Nothing
    Protected lblTitle As Label = Nothing
    Protected lblImg As Label = Nothing
    Private WithEvents ctrlExampleText As TextBox = Nothing
    Private WithEvents btnClear As LngSelect.LocalisedControls.SipSimpleButton

    Public Sub New()
        MyBase.New(True)
    End Sub

    Public Overrides Sub InitBlock()
        ' The placeholder must exist before the rest of this method, since SetExampleText and
        ' BringToFront at the end dereference it.
        InitExampleText()
        MyBase.InitBlock()
        SetSize(0, 85)
        OnExpand()

        InitTitle()
        InitImg()
        InitTopMenu()

        ' The subclass hook runs only after the layout is complete, and BringToFront raises the
        ' placeholder above the controls added earlier in this method.
        SetExampleText(ctrlExampleText)
        ctrlExampleText.BringToFront()
    End Sub

    Protected Overrides Sub DrawBorderLine(sender As Control, g As Graphics)
        MyBase.DrawBorderLine(sender, g)
        ' After the base border, a grey rule is drawn 4 pixels below the top, inset 4 pixels at
        ' each end.
        g.DrawLine(Pens.Gray, 4, 4, sender.Width - 4, 4)
    End Sub

    Private Sub InitTitle()
        lblTitle = CType(MakeCtrl(New Label, "lblTitle", New Size(100, 25), New Point(28, 8), 0), Label)
        lblTitle.Font = New Drawing.Font(lblTitle.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Pixel)
        lblTitle.ForeColor = Color.Blue
        pnlContent.Controls.Add(lblTitle)
    End Sub

    Private Sub InitBtnHelp()
        ' The button is created as the localised type but cast to the field's type.
        btnHelp = CType(MakeCtrl(New LngSelect.LocalisedControls.SipSimpleButton, "btnHelp", New Size(20, 20), New Point(0, 0), 0), Common.Controls.SipSimpleButton)
        btnHelp.Text = "?"
        btnHelp.Font = New Drawing.Font(btnHelp.Font, FontStyle.Bold)
        btnHelp.ForeColor = Color.Blue
        btnHelp.ToolTip = LngSelect.LocalisationDb.GetLng(2511)
        btnHelp.Dock = DockStyle.Left
        pnlTop.Controls.Add(btnHelp)
        btnHelp.BringToFront()
    End Sub

    Private Sub InitBtnClear()
        btnClear = CType(MakeCtrl(New LngSelect.LocalisedControls.SipSimpleButton, "btnClear", New Size(20, 20), New Point(0, 0), 0), LngSelect.LocalisedControls.SipSimpleButton)
        btnClear.ToolTip = LngSelect.LocalisationDb.GetLng(270)
        btnClear.Image = My.Resources.Resources.eraser
        btnClear.ImageAlign = Common.Controls.SipSimpleButton.SipButtonImageAlign.Center

        btnClear.Dock = DockStyle.Left
        pnlTop.Controls.Add(btnClear)
        btnClear.BringToFront()
    End Sub

    Private Sub InitImg()
        lblImg = CType(MakeCtrl(New Label, "lblImg", New Size(25, 25), New Point(6, 6), 0), Label)
        pnlContent.Controls.Add(lblImg)
    End Sub

    Protected Sub InitTopMenu()
        ' The width of 47 fits two 20-pixel buttons plus the 7-pixel right margin; pnlTop is 25
        ' high, giving a 5-pixel top strip above the 20-pixel buttons.
        pnlRight = CType(MakeCtrl(New Panel, "pnlRight", New Size(47, 0), New Point(0, 0), 0), Panel)
        pnlTop = CType(MakeCtrl(New Panel, "pnlTop", New Size(0, 25), New Point(0, 0), 0), Panel)
        pnlRightMargin = CType(MakeCtrl(New Panel, "pnlRightMargin", New Size(7, 0), New Point(0, 0), 0), Panel)
        pnlTopMargin = CType(MakeCtrl(New Panel, "pnlTopMargin", New Size(0, 5), New Point(0, 0), 0), Panel)

        pnlRight.Dock = DockStyle.Right
        pnlTop.Dock = DockStyle.Top
        pnlRightMargin.Dock = DockStyle.Right
        pnlTopMargin.Dock = DockStyle.Top
        pnlContent.Controls.Add(pnlRight)
        pnlRight.Controls.Add(pnlTop)
        pnlTop.Controls.Add(pnlRightMargin)
        pnlTop.Controls.Add(pnlTopMargin)

        pnlRight.BackColor = Color.Transparent
        ' Each button is brought to front after it is added. Docking runs from the back of the
        ' z-order, so the top strip docks first, then the right strip, then Clear at the left
        ' edge, with Help to its right.
        InitBtnClear()
        InitBtnHelp()
    End Sub

    Private Sub InitExampleText()
        ' The zero size has no effect because Fill docking sizes the box.
        ctrlExampleText = CType(MakeCtrl(New TextBox, "ctrlExampleText", New Size(0, 0), New Point(0, 0), 0), TextBox)
        ctrlExampleText.ForeColor = Color.Gray
        ctrlExampleText.Dock = DockStyle.Fill
        ctrlExampleText.Multiline = True
    End Sub

    ''' <summary>
    ''' Empty by default; overrides set the text and look of the placeholder.
    ''' </summary>
    Protected Overridable Sub SetExampleText(ByVal ctrlExampleText As TextBox)
    End Sub

    Private Sub ctrlExampleText_Click() Handles ctrlExampleText.Click
        ' The placeholder is hidden before the hook runs, so the subclass sees it gone.
        ctrlExampleText.Visible = False
        onExampleTextClick()
    End Sub


    Private Sub btnClear_Click() Handles btnClear.Click
        ClearBlock()
    End Sub

    Private Sub ctrlExampleText_DragEnter() Handles ctrlExampleText.DragEnter
        ctrlExampleText.Visible = False
        onExampleTextDragEnter()
        ' Processing pending messages here lets the hide take effect on screen while the drag is
        ' still in progress.
        Windows.Forms.Application.DoEvents()
    End Sub

    Protected Overridable Sub ShowExampleText()
        ctrlExampleText.Visible = True
        ctrlExampleText.BringToFront()
    End Sub


    Protected Sub HideExampleText()
        ctrlExampleText.Visible = False
    End Sub

    Protected MustOverride Sub onExampleTextDragEnter()
    Protected MustOverride Sub onExampleTextClick()
End Class
