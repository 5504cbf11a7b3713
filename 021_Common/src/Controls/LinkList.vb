' Dictionary of Link objects keyed by their Index that raises LinkAdded after each insertion
' through Add.
Imports System
Imports System.Runtime.InteropServices

Namespace Controls
<ComVisible(False)> _
Public Class LinkList
    Inherits Dictionary(Of Int64, Link)

    Public Event LinkAdded(ByVal l As Link)

    Public Overloads Sub Add(ByVal inLink As Link)
        ' A duplicate Index makes the dictionary throw before the event is raised. Base insertions
        ' that bypass this Add raise no event.
        MyBase.Add(inLink.Index, inLink)
        RaiseEvent LinkAdded(inLink)
    End Sub

End Class
End Namespace
