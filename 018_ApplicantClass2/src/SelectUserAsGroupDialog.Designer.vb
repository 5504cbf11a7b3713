<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectUserAssGroupDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.panelAssGroups = New System.Windows.Forms.Panel()
        Me.pbGroups = New System.Windows.Forms.ProgressBar()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.txtFilterGroups = New System.Windows.Forms.TextBox()
        Me.lblSearchGrp = New System.Windows.Forms.Label()
        Me.pictureSearchGrp = New System.Windows.Forms.PictureBox()
        Me.txtSearchGroups = New System.Windows.Forms.TextBox()
        Me.lblFilterGrp = New System.Windows.Forms.Label()
        Me.lblGroupedApplicants = New System.Windows.Forms.Label()
        Me.panelAssGroups.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(210, 13)
        Me.lblInfo.TabIndex = 2
        Me.lblInfo.Text = "Please select one or more applicant groups"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(391, 535)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(162, 22)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(241, 535)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(144, 22)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'panelAssGroups
        '
        Me.panelAssGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelAssGroups.Controls.Add(Me.pbGroups)
        Me.panelAssGroups.Location = New System.Drawing.Point(12, 110)
        Me.panelAssGroups.Name = "panelAssGroups"
        Me.panelAssGroups.Size = New System.Drawing.Size(542, 419)
        Me.panelAssGroups.TabIndex = 3
        '
        'pbGroups
        '
        Me.pbGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGroups.Location = New System.Drawing.Point(149, 152)
        Me.pbGroups.Name = "pbGroups"
        Me.pbGroups.Size = New System.Drawing.Size(245, 23)
        Me.pbGroups.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbGroups.TabIndex = 2
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cmdHelp, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFilterGroups, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSearchGrp, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pictureSearchGrp, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtSearchGroups, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFilterGrp, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblGroupedApplicants, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(542, 82)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ForeColor = System.Drawing.Color.Blue
        Me.cmdHelp.Location = New System.Drawing.Point(513, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(26, 22)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "?"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtFilterGroups
        '
        Me.txtFilterGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilterGroups.Enabled = False
        Me.txtFilterGroups.Location = New System.Drawing.Point(3, 31)
        Me.txtFilterGroups.Name = "txtFilterGroups"
        Me.txtFilterGroups.Size = New System.Drawing.Size(249, 20)
        Me.txtFilterGroups.TabIndex = 12
        '
        'lblSearchGrp
        '
        Me.lblSearchGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSearchGrp.Location = New System.Drawing.Point(258, 0)
        Me.lblSearchGrp.Name = "lblSearchGrp"
        Me.lblSearchGrp.Size = New System.Drawing.Size(249, 28)
        Me.lblSearchGrp.TabIndex = 11
        Me.lblSearchGrp.Text = "Search"
        Me.lblSearchGrp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pictureSearchGrp
        '
        Me.pictureSearchGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pictureSearchGrp.Image = My.Resources.Resources.magnifier_left
        Me.pictureSearchGrp.Location = New System.Drawing.Point(513, 31)
        Me.pictureSearchGrp.Name = "pictureSearchGrp"
        Me.pictureSearchGrp.Size = New System.Drawing.Size(26, 22)
        Me.pictureSearchGrp.TabIndex = 14
        Me.pictureSearchGrp.TabStop = False
        '
        'txtSearchGroups
        '
        Me.txtSearchGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchGroups.Enabled = False
        Me.txtSearchGroups.Location = New System.Drawing.Point(258, 31)
        Me.txtSearchGroups.Name = "txtSearchGroups"
        Me.txtSearchGroups.Size = New System.Drawing.Size(249, 20)
        Me.txtSearchGroups.TabIndex = 13
        '
        'lblFilterGrp
        '
        Me.lblFilterGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFilterGrp.Location = New System.Drawing.Point(3, 0)
        Me.lblFilterGrp.Name = "lblFilterGrp"
        Me.lblFilterGrp.Size = New System.Drawing.Size(249, 28)
        Me.lblFilterGrp.TabIndex = 10
        Me.lblFilterGrp.Text = "Filter"
        Me.lblFilterGrp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblGroupedApplicants
        '
        Me.lblGroupedApplicants.AutoSize = True
        Me.lblGroupedApplicants.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGroupedApplicants.Location = New System.Drawing.Point(3, 56)
        Me.lblGroupedApplicants.Name = "lblGroupedApplicants"
        Me.lblGroupedApplicants.Size = New System.Drawing.Size(249, 26)
        Me.lblGroupedApplicants.TabIndex = 16
        Me.lblGroupedApplicants.Text = "Grouped Applicants"
        Me.lblGroupedApplicants.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelectUserAsGroupDialog
        '
        Me.ClientSize = New System.Drawing.Size(559, 562)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.panelAssGroups)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "SelectUserAsGroupDialog"
        Me.panelAssGroups.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents panelAssGroups As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtFilterGroups As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchGrp As System.Windows.Forms.Label
    Friend WithEvents pictureSearchGrp As System.Windows.Forms.PictureBox
    Friend WithEvents txtSearchGroups As System.Windows.Forms.TextBox
    Friend WithEvents lblFilterGrp As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents pbGroups As System.Windows.Forms.ProgressBar
    Friend WithEvents lblGroupedApplicants As System.Windows.Forms.Label
End Class
