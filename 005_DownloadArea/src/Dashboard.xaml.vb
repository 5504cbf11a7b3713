''' <summary>
''' Interaction logic for Dashboard.xaml
''' </summary>
Public Class DashBoard
End Class
