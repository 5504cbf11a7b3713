' Citation search dialog backed by one view model that lives as long as the application, so
' options chosen in one use are still set the next time. Instance reuses the current window while
' it has a native handle; otherwise it builds a new one around the same view model. OK and Cancel
' set DialogResult, which closes a window opened with ShowDialog and becomes its return value.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for WindowCitationSearch.xaml
''' </summary>
Partial Public Class WindowCitationSearch

    ''' <summary>
    ''' View item for the window
    ''' </summary>
    Private Shared _vmInstance As CitationSearchViewModel


    Private Shared _myInstance As WindowCitationSearch

    ''' <summary>
    ''' Singleton instance for WindowCitationSearch
    ''' </summary>
    Public Shared ReadOnly Property Instance() As WindowCitationSearch
        Get
            If _vmInstance Is Nothing Then
                _vmInstance = New CitationSearchViewModel
            End If

            If _myInstance Is Nothing Then
                _myInstance = New WindowCitationSearch(_vmInstance)
            End If
            'handle destroyed windows and create a new instance
            Dim test As New System.Windows.Interop.WindowInteropHelper(_myInstance)
            ' A window not yet shown has no handle either, so a freshly built instance is replaced
            ' here once more before its first display.
            If test.Handle = IntPtr.Zero Then
                _myInstance = New WindowCitationSearch(_vmInstance)
            End If

            Return _myInstance
        End Get

    End Property

    Private Sub New(ByVal vm As CitationSearchViewModel)

        InitializeComponent()


        Me.DataContext = vm
        Me.Title = LngSelect.My.Resources.strings.citationSearch
    End Sub

    Private Sub Ok_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.DialogResult = True

    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.DialogResult = False

    End Sub


End Class
