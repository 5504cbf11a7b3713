' Data holder for one link: key index, display text, start and end positions, target URL, key and
' tooltip, set by fields or the two shortcut constructors.
Namespace Controls
Public Class Link
    Public Index As Int64 = 0
    Public Text As String = ""
    Public Start As Integer = 0
    Public [End] As Integer = 0
    Public URL As String = ""
    Public Key As String = ""
    Public ToolTip As String = ""

    Public Sub New()
    End Sub

    Public Sub New(idx As Int64, txt As String)
        Text = txt
        Index = idx
    End Sub

    Public Sub New(idx As Int64, txt As String, inUrl As String, inKey As String)
        Text = txt
        Index = idx
        URL = inUrl
        Key = inKey
    End Sub

End Class
End Namespace
