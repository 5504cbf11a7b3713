' Lets the user pick one result set from the default result set list, and exposes both the choices
' and the pick as dependency properties for binding. The constructor fills the list once and
' preselects the first entry when nothing is selected.
Imports IxsaLix.Types

Public Partial Class SelectResultSetControl
    Inherits System.Windows.Controls.UserControl
    Public Shared AvailableResultSetsProperty As System.Windows.DependencyProperty = System.Windows.DependencyProperty.Register(
        "AvailableResultSets", GetType(List(Of ResultSetViewModel)), GetType(SelectResultSetControl))

    Public Shared SelectedResultSetProperty As System.Windows.DependencyProperty = System.Windows.DependencyProperty.Register(
        "SelectedResultSet", GetType(ResultSetViewModel), GetType(SelectResultSetControl))

    Public Sub New()
        InitializeComponent()

        Me.AvailableResultSets = New List(Of Core.ResultSetViewModel)

        For Each t As TypeResult In VelneZa.ResultSet.ResultSetList.Default.List
            ' Entries with a pms below zero are left out, and 0 or higher are kept.
            If t.pms > -1 Then
                Me.AvailableResultSets.Add(New ResultSetViewModel(t))
            End If
        Next

        ' The first kept entry becomes the default only if at least one entry passed the filter.
        If Me.SelectedResultSet Is Nothing AndAlso Me.AvailableResultSets.Count > 0 Then
            Me.SelectedResultSet = Me.AvailableResultSets.Item(0)
        End If
    End Sub

    Public Property AvailableResultSets As List(Of Core.ResultSetViewModel)
        Get
            Return GetValue(AvailableResultSetsProperty)
        End Get
        Set(ByVal value As List(Of Core.ResultSetViewModel))
            Me.SetValue(AvailableResultSetsProperty, value)
        End Set
    End Property

        Public Property SelectedResultSet As Core.ResultSetViewModel
        Get
            Return GetValue(SelectedResultSetProperty)
        End Get
        Set(ByVal value As Core.ResultSetViewModel)
            Me.SetValue(SelectedResultSetProperty, value)
        End Set
    End Property
End Class
