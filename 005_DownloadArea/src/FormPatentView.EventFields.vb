' Declares two WithEvents fields, letting Handles clauses elsewhere in the form bind to their
' events.
Partial Public Class FormPatentView
    Inherits RentaRia.InavBaseForm

    Private WithEvents _familyChart As SIPFamilyChart.FamilyChart_Itf
    Private WithEvents mDocNoMenu As Common.Controls.SipContextMenu

End Class
