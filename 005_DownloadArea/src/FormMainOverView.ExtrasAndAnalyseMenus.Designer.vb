Partial Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    Friend WithEvents Next5000ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NextCompleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ResultSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultSetSortOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoLoginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LngDEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LngENToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowPatentViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetToTopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowHighlightingMenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicantGroupingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicantRelationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenKeyWordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalyseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIPCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIpcToolStripMenuItemAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIpcToolStripMenuItemSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIpcToolStripMenuItemVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIpcToolStripMenuItemRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIpcToolStripMenuItemNotRel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopIpcToolStripMenuItemUnread As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItemAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItemSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItemVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItemRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItemNotRel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopCPCToolStripMenuItemUnread As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopAppToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopAppUserClassToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GraphicalAnlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphicalAnlToolStripMenuItemAll As System.Windows.Forms.ToolStripMenuItem

End Class
