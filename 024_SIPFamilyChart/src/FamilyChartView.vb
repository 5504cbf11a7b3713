' Draws a family chart for a document through a DiagramBuilder that it creates lazily, and passes
' the builder's PatentChanged and Refresh events on as its own.
Imports IxsaLix.Types
Public Class FamilyChartView
    Private WithEvents _builder As DiagramBuilder
    Private _user As User

    Public Event PatentChanged(ByVal docId As String)
    Public Event Refresh()

    ''' <param name="inUser">Use this guy to get owner patents, folders...</param>
    Public Sub New(ByVal inUser As User)
        _user = inUser
    End Sub
    Public Sub ShowFamilyChart(ByVal docId As Long)
        ' The builder is created on the first call and reused afterwards, so DisableAll and
        ' EnableAll do nothing until a chart has been shown.
        If _builder Is Nothing Then
            _builder = New DiagramBuilder()
        End If
        _builder.Build(docId, _user)
    End Sub
    Public Sub DisableAll()
        If Not _builder Is Nothing Then _builder.DisableAll()
    End Sub
    Public Sub EnableAll()
        If Not _builder Is Nothing Then _builder.EnableAll()
    End Sub
    Private Sub Builder_PatentChanged(ByVal docId As String) Handles _builder.PatentChanged
        RaiseEvent PatentChanged(docId)
    End Sub
    Private Sub Builder_Refresh() Handles _builder.Refresh
        RaiseEvent Refresh()
    End Sub
End Class
