' Per-row state; each new row starts unselected with height 70.
Namespace Controls
Public Class SipRowInfo
    Public Selected As Boolean
    Public Height As Integer

    Sub New()
        Selected = False
        Height = 70
    End Sub
End Class
End Namespace
