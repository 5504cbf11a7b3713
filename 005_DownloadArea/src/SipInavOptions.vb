Imports RentaRia.Options
Imports VelneZa

Public Class SipInavOptions
    ''' <summary>
    ''' Gets/sets the option for marking search words in the text of images
    ''' </summary>
    Public Shared Property MarkSearchWords() As Boolean
        Get
            ' Reads and writes the user options store on every access; nothing is cached in this
            ' class.
            Return ServerUserOptions.UserOptions.ValBool(Options.DownAreaMarkSrchWords)
        End Get
        Set(ByVal value As Boolean)
            ServerUserOptions.UserOptions.ValBool(Options.DownAreaMarkSrchWords) = value
        End Set
    End Property

End Class
