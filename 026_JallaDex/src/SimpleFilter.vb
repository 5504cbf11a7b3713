' Plain substring filter that lowercases both sides when case-insensitive. Test has nothing to
' prepare.
Imports System
Public Class SimpleFilter
    Inherits Filter

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DoesMatch(ByVal str As String) As Boolean
        If Me.m_caseSensitive Then
            Return str.Contains(m_expression)
        Else
            Return str.ToLower.Contains(m_expression.ToLower)
        End If

    End Function

    Public Overrides Sub Test()
    End Sub
End Class
