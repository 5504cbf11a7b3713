''' <summary>
''' A typed, inclusive range of real page numbers, where -1 marks an unset start or end. Count gives
''' a page count only for a positive, ordered range, for example Start 3 and End 5 give 3, and
''' Contains tests inclusive bounds.
''' </summary>
Public Class PageSection

#Region "Properties"
    Public Start As Integer = -1
    Public [End] As Integer = -1
    Public Type As PageType = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal inStart As Integer, ByVal inType As PageType)
        Me.Start = inStart
        Me.Type = inType
    End Sub

    Public Sub New(ByVal inStart As Integer, ByVal inEnd As Integer, ByVal inType As PageType)
        Me.Start = inStart
        Me.End = inEnd
        Me.Type = inType
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            If Me.End > 0 And Me.Start > 0 And Me.End >= Me.Start Then
                Return (Me.End - Me.Start + 1)
            Else
                Return 0
            End If
        End Get
    End Property
#End Region

    Public Function Contains(ByVal pos As Integer) As Boolean
        Return (pos >= Me.Start And pos <= Me.End)
    End Function

End Class
