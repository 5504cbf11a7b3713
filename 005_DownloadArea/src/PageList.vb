''' <summary>
''' A page list with linear lookups by list position or by real page number, each returning the
''' first match or Nothing. GetPosition and GetRealPosition convert between the two numberings and
''' expect the given number to be present.
''' </summary>
Public Class PageList
    Inherits List(Of Page)

    Public Function GetFromPosition(ByVal pos As Integer) As Page
        For Each page As Page In Me
            If page.Position = pos Then
                Return page
            End If
        Next
        Return Nothing
    End Function

    Public Function GetFromRealPosition(ByVal pos As Integer) As Page
        For Each page As Page In Me
            If page.RealPosition = pos Then
                Return page
            End If
        Next
        Return Nothing
    End Function


    Public Function GetPosition(ByVal realPos As Integer) As Integer
        Return Me.GetFromRealPosition(realPos).Position
    End Function

    Public Function GetRealPosition(ByVal pos As Integer) As Integer
        Return Me.GetFromPosition(pos).RealPosition
    End Function
End Class
