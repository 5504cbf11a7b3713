<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSemantikSearch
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSemantikSearch))
        Me.lstWords = New Common.Controls.SipExtendedView()
        Me.cmdStrtSearch = New System.Windows.Forms.Button()
        Me.pnl = New System.Windows.Forms.Panel()
        Me.lblSrchPhrase = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        CType(Me.lstWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstWords
        '
        Me.lstWords.AllowUserToAddRows = False
        Me.lstWords.AllowUserToDeleteRows = False
        Me.lstWords.AllowUserToResizeRows = False
        Me.lstWords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstWords.AutoResizeCols = True
        Me.lstWords.BackgroundColor = System.Drawing.Color.White
        Me.lstWords.BorderColor = System.Drawing.Color.Gray
        Me.lstWords.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstWords.ColorGradientSelection = True
        Me.lstWords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstWords.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstWords.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstWords.GridColor = System.Drawing.Color.White
        Me.lstWords.Location = New System.Drawing.Point(12, 12)
        Me.lstWords.Name = "lstWords"
        Me.lstWords.ResizeColumn = -1
        Me.lstWords.RowHeadersVisible = False
        Me.lstWords.RowHeight = 20
        Me.lstWords.ScrollPosition = 0
        Me.lstWords.SelectedKeys = CType(resources.GetObject("lstWords.SelectedKeys"), System.Collections.ArrayList)
        Me.lstWords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstWords.ShowSubText = False
        Me.lstWords.Size = New System.Drawing.Size(321, 441)
        Me.lstWords.SubTextEndColumn = 0
        Me.lstWords.SubTextHeight = 0
        Me.lstWords.SubTextMultiline = False
        Me.lstWords.SubTextPositionY = 0
        Me.lstWords.SubTextStartColumn = 0
        Me.lstWords.TabIndex = 2
        Me.lstWords.VariantRowMarking = False
        '
        'cmdStrtSearch
        '
        Me.cmdStrtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStrtSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStrtSearch.Text = "Semantische Suche"
        Me.cmdStrtSearch.Image = Nothing
        Me.cmdStrtSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStrtSearch.Location = New System.Drawing.Point(206, 596)
        Me.cmdStrtSearch.Name = "cmdStrtSearch"
        Me.cmdStrtSearch.Size = New System.Drawing.Size(127, 27)
        Me.cmdStrtSearch.TabIndex = 3
        Me.cmdStrtSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl
        '
        Me.pnl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl.Location = New System.Drawing.Point(12, 479)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(321, 111)
        Me.pnl.TabIndex = 5
        '
        'lblSrchPhrase
        '
        Me.lblSrchPhrase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSrchPhrase.AutoSize = True
        Me.lblSrchPhrase.Location = New System.Drawing.Point(12, 459)
        Me.lblSrchPhrase.Name = "lblSrchPhrase"
        Me.lblSrchPhrase.Size = New System.Drawing.Size(98, 14)
        Me.lblSrchPhrase.TabIndex = 0
        Me.lblSrchPhrase.Text = "Search Phrase"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(12, 596)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(29, 27)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormSemantikSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 633)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblSrchPhrase)
        Me.Controls.Add(Me.pnl)
        Me.Controls.Add(Me.cmdStrtSearch)
        Me.Controls.Add(Me.lstWords)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormSemantikSearch"
        Me.Text = "Semantik Search"
        CType(Me.lstWords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstWords As Common.Controls.SipExtendedView
    Friend WithEvents cmdStrtSearch As System.Windows.Forms.Button
    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents lblSrchPhrase As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
