' Binary node of a parsed search tree: Type chooses and, or, not or xor, and Search1 and Search2
' hold the operands. The parser sets the operands and then calls Transform, which rewrites xor as
' an or of two nots, leaving later code with only the other three types. The node prints itself as
' bracketed infix text but throws when asked for XML.
Imports System.Text
Public Class SearchOperator
    Inherits SearchBase
    Public Enum SearchOperatorType
        notset
        oroperator
        andoperator
        notoperator
        xoroperator
    End Enum

    Public Type As SearchOperatorType
    Public Search1 As SearchBase
    Public Search2 As SearchBase
    Public Sub New()
        Type = SearchOperatorType.notset
    End Sub
    Public Sub Transform()
        ' A XOR B becomes (A NOT B) OR (B NOT A). Both new not nodes share the original operand
        ' objects, with the order swapped in the second.
        If Type = SearchOperatorType.xoroperator Then
            Dim tmpNotSearch As New SearchOperator()
            tmpNotSearch.Type = SearchOperatorType.notoperator
            tmpNotSearch.Search1 = Search1
            tmpNotSearch.Search2 = Search2
            Dim tmpNotSearch1 As New SearchOperator()
            tmpNotSearch1.Type = SearchOperatorType.notoperator
            tmpNotSearch1.Search1 = Search2
            tmpNotSearch1.Search2 = Search1

            Type = SearchOperatorType.oroperator
            Search1 = tmpNotSearch
            Search2 = tmpNotSearch1
        End If
    End Sub
    Public Overrides Function ToString() As String
        ' Recursive, giving for example "(A AND (B OR C))"; an unset type prints the two operands
        ' with nothing between them.
        Dim content As New StringBuilder
        content.Append("(")
        content.Append(Search1.ToString())
        If Type = SearchOperatorType.andoperator Then
            content.Append(" AND ")
        End If
        If Type = SearchOperatorType.oroperator Then
            content.Append(" OR ")
        End If
        If Type = SearchOperatorType.notoperator Then
            content.Append(" NOT ")
        End If
        If Type = SearchOperatorType.xoroperator Then
            content.Append(" XOR ")
        End If
        content.Append(Search2.ToString())
        content.Append(")")
        Return content.ToString
    End Function

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        Throw New InvalidOperationException("This Operator cannot create inavxml")
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            ' Only and, or and not have names; an untransformed xor and notset both throw.
            If (Type = SearchOperatorType.andoperator) Then
                Return "AND"
            ElseIf (Type = SearchOperatorType.oroperator) Then
                Return "OR"
            ElseIf (Type = SearchOperatorType.notoperator) Then
                Return "NOT"
            End If
            Throw New InvalidOperationException
        End Get
    End Property

    Public Overrides Function IsOperator() As Boolean
        Return True
    End Function
End Class
