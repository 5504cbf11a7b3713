Imports LngSelect.LocalisedControls
Imports Common.Controls

Partial Public Class SearchAreaDialog
   Inherits Common.Forms.SipSimpleForm

   Friend WithEvents btnSearchWord As LngSelect.LocalisedControls.ToolStripMenuItem
   Friend WithEvents btnSearchHistory As LngSelect.LocalisedControls.ToolStripMenuItem
   Friend WithEvents btnSrchReport As LngSelect.LocalisedControls.ToolStripMenuItem
   Friend WithEvents tabCtrlSearch As System.Windows.Forms.TabControl
   Friend WithEvents tabAdvSearch As LngSelect.LocalisedControls.TabPage
   Friend WithEvents tabSimpleSearch As LngSelect.LocalisedControls.TabPage
   Friend WithEvents btnExit As LngSelect.LocalisedControls.SipSimpleButton
   Friend WithEvents Panel8 As System.Windows.Forms.Panel
   Friend WithEvents btnFindInResult As LngSelect.LocalisedControls.SipSimpleButton
   Friend WithEvents Panel6 As System.Windows.Forms.Panel
   Friend WithEvents btnStartSearch As LngSelect.LocalisedControls.SipSimpleButton
   Friend WithEvents pnlLeftBarWithSpace As System.Windows.Forms.Panel
   Friend WithEvents pnlLeftBar As System.Windows.Forms.Panel
   Friend WithEvents btnAddFldPub As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnDocCmt As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnFamCmt As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents Panel11 As System.Windows.Forms.Panel
   Friend WithEvents pnlPublicSegment As System.Windows.Forms.Panel
   Friend WithEvents btnPubSgtSrch As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnPublicSegment As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnResultSet As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents Panel7 As System.Windows.Forms.Panel
   Friend WithEvents btnNewCont As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents Panel12 As System.Windows.Forms.Panel
   Friend WithEvents Panel10 As System.Windows.Forms.Panel
   Friend WithEvents lblAppend As LngSelect.LocalisedControls.Label
   Friend WithEvents btnShowResSetAppend As LngSelect.LocalisedControls.SipSimpleButton
   Friend WithEvents btnAppendResSet As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
   Friend WithEvents Panel9 As System.Windows.Forms.Panel
   Friend WithEvents lblSave As LngSelect.LocalisedControls.Label
   Friend WithEvents btnShowResSetSave As LngSelect.LocalisedControls.SipSimpleButton
   Friend WithEvents btnSaveResSet As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
   Friend WithEvents Panel4 As System.Windows.Forms.Panel
   Friend WithEvents btnAddSavedSearch As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnLegStatEval As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnIPC As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnLegStat As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnKindOfDoc As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnCountry As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnInventor As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnApplicant As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnPeriod As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnPhrase As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents btnPatentunit As LngSelect.LocalisedControls.SipToolStripButtonControl
   Friend WithEvents pnlLeftBorderSpace2 As System.Windows.Forms.Panel
   Friend WithEvents pnlLeftBorderSpace As System.Windows.Forms.Panel

End Class
