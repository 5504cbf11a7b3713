Imports System.Reflection

<Assembly: AssemblyVersion("1.0.0.0")>

''' <summary>
''' The client's version, the version of this assembly, as a dotted string such as "1.0.0.0". It
''' is sent with every request (INavInfo), at login and with help requests, and shown in the
''' main window.
''' </summary>
Public NotInheritable Class ClientVersion
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Version As String
        Get
            Return GetType(ClientVersion).Assembly.GetName().Version.ToString()
        End Get
    End Property
End Class
