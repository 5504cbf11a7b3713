''' <summary>
''' Holds a case-sensitivity flag and an expression string through plain properties. The base
''' DoesMatch returns True for every input without consulting either setting, and Test does nothing;
''' subclasses may override both.
''' </summary>
Public Class Filter
    Protected m_caseSensitive As Boolean
    Protected m_expression As String

    Public Sub New()

    End Sub

    Public Property CaseSensitive() As Boolean
        Get
            Return m_caseSensitive
        End Get
        Set(ByVal value As Boolean)
            m_caseSensitive = value
        End Set
    End Property

    Public Property Expression() As String
        Get
            Return m_expression
        End Get
        Set(ByVal value As String)
            m_expression = value
        End Set
    End Property

    Public Overridable Function DoesMatch(ByVal str As String) As Boolean

        Return True
    End Function

    Public Overridable Sub Test()

    End Sub

End Class
