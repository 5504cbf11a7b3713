' A dashboard user control that swallows wheel events inside it and re-raises a copy from itself,
' so scrolling reaches the enclosing elements.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports InavBasicsWPF
Imports System.Windows.Controls.DataVisualization.Charting
Imports ChartCreator
Imports System.Windows.Media.Effects
'''<summary>
'''Interaction logic for ProjectDashboardControl.xaml
'''</summary>
Partial Public Class ProjectDashboardControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()

    End Sub
    Private Sub Grid_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseWheelEventArgs)

        e.Handled = True
        ' The copy keeps the device, timestamp and delta, so the parents scroll by the same
        ' amount.
        Dim wheelev As New MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta)
        wheelev.RoutedEvent = MouseWheelEvent
        Me.RaiseEvent(wheelev)

    End Sub
End Class
