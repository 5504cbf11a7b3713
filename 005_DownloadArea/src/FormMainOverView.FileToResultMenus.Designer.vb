Partial Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WordExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PDFExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangePwdToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderSelectionAndAdministrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderAssignmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetReadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkReadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkAllReadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetUnReadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkUnReadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkAllUnreadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetNotRelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkNotRelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkAllNotRelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyMarkedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbstractToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FamCmtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HighlightingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OnePerFamToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenResearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageResearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PatentNumberToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CitationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CleverSearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Next50ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Next500ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
