' Same wheel forwarding as ProjectDashboardControl: wheel events inside are swallowed and
' re-raised from this control.
Imports System.Windows.Input
Imports InavBasicsWPF
Imports System.Windows.Controls.DataVisualization.Charting
Imports ChartCreator
Imports System.Windows.Media.Effects
Public Class ResearchTaskDashboardControl

    Public Sub New()
        InitializeComponent()

    End Sub
    Private Sub Grid_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseWheelEventArgs)

        e.Handled = True
        Dim wheelev As New MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta)
        wheelev.RoutedEvent = MouseWheelEvent
        ' Raising from Me starts the copy's bubbling route at this control rather than at the
        ' inner element.
        Me.RaiseEvent(wheelev)

    End Sub
End Class
