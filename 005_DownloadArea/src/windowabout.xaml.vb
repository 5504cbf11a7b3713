' About window whose read-only properties supply bound texts: client version, product line with an
' optional Plus suffix, licence tier, service expiry lines and server connection. Every value is
' computed from the active user's login and the client interface on each read, so nothing is
' cached. The hyperlink handler opens the clicked link with the system's default handler, and the
' button closes the window.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Navigation
Imports VelneZa

''' <summary>
''' Window About
''' </summary>
Partial Public Class WindowAbout

    Public ReadOnly Property Version() As String
        Get
            Return VelneZa.ClientVersion.Version
        End Get
    End Property

    Public ReadOnly Property Portable() As String
        Get
            Dim str As String = "Invention Navigator Portable"
            If User.Login.ActiveUser.PlusServiceActive Then str += " Plus"
            Return str
        End Get
    End Property

    Public ReadOnly Property VersionType() As String
        Get
            ' Tiers are checked from highest down, so a licence flagged as several tiers reports
            ' the first match; a licence with no tier gives an empty string.
            If User.Login.ActiveUser.License.IsPremium Then
                Return "Premium"
            ElseIf User.Login.ActiveUser.License.IsProfessional Then
                Return "Professional"
            ElseIf User.Login.ActiveUser.License.IsStandard Then
                Return "Standard"
            Else : Return ""
            End If

        End Get
    End Property

    Public ReadOnly Property Services() As String
        Get
            Dim str As String = ""
            If User.Login.ActiveUser.SearchActive Then
                ' Dates are built as day.month.year with no zero padding (for example, day 5 and
                ' month 3 give "5.3."), and each line ends with a line break; with neither service
                ' active the result is empty.
                str &= LngSelect.My.Resources.strings.searchServiceValidUntil & ": " &
                    User.Login.ActiveUser.SearchValid.Day & "." &
                    User.Login.ActiveUser.SearchValid.Month & "." &
                    User.Login.ActiveUser.SearchValid.Year & vbCrLf

            End If

            If User.Login.ActiveUser.LSActive Then
                str &= LngSelect.My.Resources.strings.automaticLegalStatusServiceValidUntil & ": " &
                     User.Login.ActiveUser.LSValid.Date.Day & "." &
                     User.Login.ActiveUser.LSValid.Month & "." &
                     User.Login.ActiveUser.LSValid.Year & vbCrLf

            End If
            Return str
        End Get
    End Property


    Private Sub Hyperlink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs)
        System.Diagnostics.Process.Start(e.Uri.ToString())
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Close()

    End Sub

    ''' <summary>
    ''' Connection to server
    ''' </summary>
    Public ReadOnly Property ServiceConnection() As String
        Get
            Dim h = VelneZa.SimpleInterface._HostNamePort
            ' Formats host and port as "Service: host,port", separated by a comma with no space.
            Return String.Format("Service: {0},{1}",
                                 VelneZa.SimpleInterface.SipServerHost,
                                 VelneZa.SimpleInterface.SipServerPort)
        End Get
    End Property


End Class
