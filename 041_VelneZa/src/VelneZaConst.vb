''' <summary>
''' Constants of the server client.
''' </summary>
Public NotInheritable Class VelneZaConst
    ''' <summary>
    ''' State of the last request of a message component; the WCF component keeps the server's
    ''' operation result (1 OK, 0 and below errors), NOCALL stands before any such result.
    ''' </summary>
    Public Enum ReturnState
        NOCALL = 2
    End Enum
End Class
