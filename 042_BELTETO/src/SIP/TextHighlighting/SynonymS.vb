Namespace SIP.TextHighlighting
''' <summary>
''' A synonym taken from the terms of the last search (see Schema.AddSynonymGroup).
''' </summary>
Public Class SynonymS
    Inherits Synonym

    Public Sub New(ByVal parent As SynonymGroup, ByVal expression As String, ByVal isRegex As Boolean)
        MyBase.New(parent, expression, isRegex)
    End Sub

    Public Overrides ReadOnly Property IsFromSearch() As Boolean
        Get
            Return True
        End Get
    End Property
End Class

''' <summary>
''' A synonym shown in a style of its own instead of its group's.
''' </summary>
Public Class SynonymOwnStyle
    Inherits Synonym

    Protected m_ownStyle As New TextFormatting.FormatStyle

    Public Sub New(ByVal parent As SynonymGroup, ByVal expression As String, ByVal isRegex As Boolean)
        MyBase.New(parent, expression, isRegex)
    End Sub

    Public Overrides Property Style() As TextFormatting.FormatStyle
        Get
            Return m_ownStyle
        End Get
        Set(ByVal value As TextFormatting.FormatStyle)
            m_ownStyle = value
        End Set
    End Property
End Class

''' <summary>
''' Settings that new synonyms start with.
''' </summary>
Public Class SynonymTemplate
    Public Shared Property Priority As Integer = 0
    Public Shared Property MarkWholeWord As Boolean = True
End Class
End Namespace
