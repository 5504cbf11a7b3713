''' <summary>
''' One page of a document: its real page number, its 1-based place in a PageList and the page types
''' that cover it.
''' </summary>
Public Class Page

    Public Position As Integer = -1
    Public RealPosition As Integer = -1
    Public Types As New List(Of PageType)

    Public Sub New(ByVal inPos As Integer, ByVal inRealPos As Integer)
        Me.Position = inPos
        Me.RealPosition = inRealPos
    End Sub

End Class
