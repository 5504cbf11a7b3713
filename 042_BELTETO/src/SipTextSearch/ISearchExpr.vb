Namespace SipTextSearch

    ''' <summary>
    ''' A term to find in a text: with MarkWholeWord only whole words match.
    ''' </summary>
    Public Interface ISearchExpr
        ReadOnly Property Expression() As String
        ReadOnly Property CaseSensitive() As Boolean
        ReadOnly Property MarkWholeWord() As Boolean
        ReadOnly Property IsFromSearch() As Boolean
    End Interface

End Namespace
