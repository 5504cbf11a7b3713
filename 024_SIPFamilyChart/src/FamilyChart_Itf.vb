' Creates one DiagramBuilder on first use, passes it the stored user for each chart build, and
' re-raises its PatentChanged and Refresh events.
Imports VelneZa

Public Class FamilyChart_Itf

    Private WithEvents _builder As DiagramBuilder
    Private _user As User.Model

    Public Sub New(ByVal inUser As User.Model)

        _user = inUser
    End Sub

    Public Sub ShowFamilyChart(ByVal docId As Long)

        ' Made once and then reused, so the WithEvents handlers below stay wired to that one
        ' builder.
        If _builder Is Nothing Then
            _builder = New DiagramBuilder()
        End If

        _builder.Build(docId, _user)

    End Sub

    Public Sub DisableAll()

        ' Before the first ShowFamilyChart there is no builder, so this does nothing.
        If _builder IsNot Nothing Then
            _builder.DisableAll()
        End If
    End Sub

    Public Sub EnableAll()

        If _builder IsNot Nothing Then
            _builder.EnableAll()
        End If
    End Sub


    Public Event PatentChanged(ByVal docId As Integer)
    Private Sub Builder_PatentChanged(ByVal docId As Integer) Handles _builder.PatentChanged
        RaiseEvent PatentChanged(docId)
    End Sub

    Public Event Refresh()
    Private Sub Builder_Refresh() Handles _builder.Refresh
        RaiseEvent Refresh()
    End Sub

End Class
