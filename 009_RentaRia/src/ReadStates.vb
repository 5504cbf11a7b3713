' Values that designer files of other parts set on ButtonExt.ReadState (an Integer): each names
' the plain state, 0.

Public Enum FdReadstate
    Normal = 0
End Enum

Public Enum InControlReadState
    Enabled = 0
End Enum

Public NotInheritable Class ReadingProgressBar
    Public Enum eReadState
        Undefined = 0
    End Enum
End Class
