Partial Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    Friend WithEvents GraphicalAnlToolStripMenuItemSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphicalAnlToolStripMenuItemVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphicalAnlToolStripMenuItemRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphicalAnlToolStripMenuItemNotRel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphicalAnlToolStripMenuItemUnread As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdministrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageProjectsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageProcessesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssignTasksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageWorkFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageAutosearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpDropdownToolStripMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Check4UpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonOpenResearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripTextBoxPatentNumber As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripButtonOpenPatentNumber As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDlgSearchPatentNumber As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCitations As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSearchHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSearchMoreSwitch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownButtonSearchMore As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripButtonMoreAmount1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMoreAmount2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMoreAmount3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMoreComplete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonFilterOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButtonFilter As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripButtonShowUnRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonShowRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonShowNotRel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonAutoPageEventSwitch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButtonAutoPageEvent As System.Windows.Forms.ToolStripDropDownButton

End Class
