Namespace Threading

    ''' <summary>
    ''' The name under which the program's parts use Common.MultipleCallHandler_Old: only the last of
    ''' a burst of MayHandle calls is let through.
    ''' </summary>
    Public Class MultipleCallHandler
        Inherits Common.MultipleCallHandler_Old

        Public Sub New(Optional ByVal doEvents As Boolean = True)
            MyBase.New(doEvents)
        End Sub
    End Class

End Namespace
