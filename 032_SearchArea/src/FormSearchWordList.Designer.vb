<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearchWordList
    Inherits IxsaLix.Forms.SipSimpleForm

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSearchWordList))
        Me.optHalfTransparent = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.optLimitText = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.optLimit = New IxsaLix.Controls.SipMenuTrackItem()
        Me.pnlTopBar = New System.Windows.Forms.Panel()
        Me.btnOptions = New LngSelect.LocalisedControls.SipToolStripDropDownButtonControl()
        Me.txtSearchWord = New System.Windows.Forms.TextBox()
        Me.btnSearch = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.txtWordList = New IxsaLix.Controls.SipFlatTextBox()
        Me.lstWordList = New IxsaLix.Controls.SipExtendedView()
        Me.colWord = New IxsaLix.Controls.SipRTFColumn()
        Me.pnlTopBar.SuspendLayout()
        CType(Me.btnOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstWordList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optHalfTransparent
        '
        Me.optHalfTransparent.Name = "optHalfTransparent"
        Me.optHalfTransparent.Size = New System.Drawing.Size(214, 22)
        Me.optHalfTransparent.LngId = 2324
        '
        'optLimitText
        '
        Me.optLimitText.Checked = True
        Me.optLimitText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optLimitText.Name = "optLimitText"
        Me.optLimitText.Size = New System.Drawing.Size(214, 22)
        Me.optLimitText.Text = "Result Limit"
        '
        'optLimit
        '
        Me.optLimit.MaxValue = CType(100000, Long)
        Me.optLimit.Name = "optLimit"
        Me.optLimit.ShowCheck = False
        Me.optLimit.Size = New System.Drawing.Size(214, 22)
        Me.optLimit.Value = CType(3, Long)
        '
        'pnlTopBar
        '
        Me.pnlTopBar.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTopBar.Controls.Add(Me.btnOptions)
        Me.pnlTopBar.Location = New System.Drawing.Point(482, 135)
        Me.pnlTopBar.Name = "pnlTopBar"
        Me.pnlTopBar.Size = New System.Drawing.Size(134, 20)
        Me.pnlTopBar.TabIndex = 4
        Me.pnlTopBar.Text = "ToolStrip2"
        Me.pnlTopBar.Visible = False
        '
        'btnOptions
        '
        Me.btnOptions.AllowDrag = False
        Me.btnOptions.BackColor = System.Drawing.Color.Transparent
        Me.btnOptions.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOptions.BackGroundStyle = IxsaLix.Controls.SipToolStripDropDownButtonControl.SipToolButtonBGStyle.Transparent
        Me.btnOptions.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Border_DontDrawBackground
        Me.btnOptions.ButtonText = "8"
        Me.btnOptions.Checked = False
        Me.btnOptions.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.ColorCheck
        Me.btnOptions.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.DarkBlue
        Me.btnOptions.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnOptions.DrawEdge = True
        Me.btnOptions.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.MakeItAll
        Me.btnOptions.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOptions.FixedMStat = IxsaLix.Controls.Constants.MouseState.None
        Me.btnOptions.FixedText = True
        Me.btnOptions.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOptions.GlowEnabled = False
        Me.btnOptions.Image = Nothing
        Me.btnOptions.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleLeft
        Me.btnOptions.IsForToolStrip = True
        Me.btnOptions.Location = New System.Drawing.Point(0, 0)
        Me.btnOptions.Margin = New System.Windows.Forms.Padding(0)
        Me.btnOptions.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.PaintBorder = True
        Me.btnOptions.SelectedItem = "8"
        Me.btnOptions.SelectedKey = ""
        Me.btnOptions.ShowArrow = True
        Me.btnOptions.ShowCheck = True
        Me.btnOptions.ShowFocus = True
        Me.btnOptions.ShowImage = False
        Me.btnOptions.Size = New System.Drawing.Size(90, 20)
        Me.btnOptions.TabIndex = 13
        Me.btnOptions.LngId = 8
        Me.btnOptions.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
        Me.btnOptions.ToolTip = ""
        Me.btnOptions.UseFixedBackColor = False
        '
        'txtSearchWord
        '
        Me.txtSearchWord.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchWord.Location = New System.Drawing.Point(7, 6)
        Me.txtSearchWord.Name = "txtSearchWord"
        Me.txtSearchWord.Size = New System.Drawing.Size(217, 21)
        Me.txtSearchWord.TabIndex = 16
        '
        'btnSearch
        '
        Me.btnSearch.AllowDrag = False
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSearch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Border_DontDrawBackground
        Me.btnSearch.ButtonText = "305"
        Me.btnSearch.Checked = False
        Me.btnSearch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.DarkBlue
        Me.btnSearch.DrawEdge = True
        Me.btnSearch.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSearch.FixedMStat = IxsaLix.Controls.Constants.MouseState.None
        Me.btnSearch.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.GlowEnabled = False
        Me.btnSearch.Image = Nothing
        Me.btnSearch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleLeft
        Me.btnSearch.Location = New System.Drawing.Point(229, 6)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.PaintBorder = True
        Me.btnSearch.ShowFocus = True
        Me.btnSearch.Size = New System.Drawing.Size(68, 20)
        Me.btnSearch.TabIndex = 15
        Me.btnSearch.LngId = 305
        Me.btnSearch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.MiddleCenter
        Me.btnSearch.ToolTip = ""
        Me.btnSearch.UseFixedBackColor = False
        '
        'txtWordList
        '
        Me.txtWordList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWordList.AutomatikScrollManagment = True
        Me.txtWordList.AutoUpdateLinks = True
        Me.txtWordList.BackColor = System.Drawing.Color.White
        Me.txtWordList.BorderColor = System.Drawing.Color.Gray
        Me.txtWordList.DetectUrls = True
        Me.txtWordList.DrawBorder = True
        Me.txtWordList.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWordList.HideSelection = False
        Me.txtWordList.Location = New System.Drawing.Point(7, 32)
        Me.txtWordList.Multiline = True
        Me.txtWordList.Name = "txtWordList"
        Me.txtWordList.ReadOnly = True
        Me.txtWordList.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtWordList.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.ScrollBar_Vertical
        Me.txtWordList.ScrollPosition = 0
        Me.txtWordList.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtWordList.SelectedText = ""
        Me.txtWordList.SelectionBackColor = System.Drawing.Color.White
        Me.txtWordList.SelectionColor = System.Drawing.Color.Black
        Me.txtWordList.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWordList.SelectionLength = 0
        Me.txtWordList.SelectionStart = 0
        Me.txtWordList.SimpleSearchEnabled = False
        Me.txtWordList.Size = New System.Drawing.Size(289, 286)
        Me.txtWordList.TabIndex = 6
        Me.txtWordList.TextBoxWhiteBorder = CType(3, Long)
        '
        'lstWordList
        '
        Me.lstWordList.AllowUserToAddRows = False
        Me.lstWordList.AllowUserToDeleteRows = False
        Me.lstWordList.AllowUserToResizeRows = False
        Me.lstWordList.AutoResizeCols = True
        Me.lstWordList.BackgroundColor = System.Drawing.Color.White
        Me.lstWordList.BorderColor = System.Drawing.Color.Gray
        Me.lstWordList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstWordList.ColorGradientSelection = True
        Me.lstWordList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstWordList.ColumnHeadersVisible = False
        Me.lstWordList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colWord})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstWordList.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstWordList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstWordList.GridColor = System.Drawing.Color.White
        Me.lstWordList.Location = New System.Drawing.Point(504, 178)
        Me.lstWordList.Name = "lstWordList"
        Me.lstWordList.ResizeColumn = 0
        Me.lstWordList.RowHeadersVisible = False
        Me.lstWordList.RowHeight = 20
        Me.lstWordList.ScrollPosition = 0
        Me.lstWordList.SelectedKeys = CType(resources.GetObject("lstWordList.SelectedKeys"), System.Collections.ArrayList)
        Me.lstWordList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstWordList.ShowSubText = False
        Me.lstWordList.Size = New System.Drawing.Size(126, 140)
        Me.lstWordList.SubTextEndColumn = 0
        Me.lstWordList.SubTextHeight = 0
        Me.lstWordList.SubTextMultiline = False
        Me.lstWordList.SubTextPositionY = 0
        Me.lstWordList.SubTextStartColumn = 0
        Me.lstWordList.TabIndex = 7
        Me.lstWordList.VariantRowMarking = False
        Me.lstWordList.Visible = False
        '
        'colWord
        '
        Me.colWord.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colWord.ForeColor = System.Drawing.Color.Black
        Me.colWord.HeaderText = "Word"
        Me.colWord.Name = "colWord"
        Me.colWord.ReadOnlyForeColor = System.Drawing.Color.Gray
        Me.colWord.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colWord.SelectionForeColor = System.Drawing.Color.Black
        Me.colWord.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colWord.WholeTextBold = False
        '
        'FormSearchWordList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 324)
        Me.Controls.Add(Me.txtSearchWord)
        Me.Controls.Add(Me.lstWordList)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtWordList)
        Me.Controls.Add(Me.pnlTopBar)
        Me.DoNotUnloadOnClose = True
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormSearchWordList"
        Me.pnlTopBar.ResumeLayout(False)
        CType(Me.btnOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstWordList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlTopBar As System.Windows.Forms.Panel
    Friend WithEvents btnOptions As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
    Friend WithEvents btnSearch As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents txtSearchWord As System.Windows.Forms.TextBox
    Friend WithEvents txtWordList As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents optHalfTransparent As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents optLimitText As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents optLimit As IxsaLix.Controls.SipMenuTrackItem
    Friend WithEvents lstWordList As IxsaLix.Controls.SipExtendedView
    Friend WithEvents colWord As IxsaLix.Controls.SipRTFColumn

End Class
