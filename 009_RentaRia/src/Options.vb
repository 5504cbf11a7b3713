Namespace Options
    ''' <summary>Names of the user options that the program reads and writes (ServerOptions keys).</summary>
    Public NotInheritable Class Options
        ''' <summary>Mark the search words in the texts of the result list and patent view.</summary>
        Public Const DownAreaMarkSrchWords As String = "DownAreaMarkSrchWords"
    End Class
End Namespace
