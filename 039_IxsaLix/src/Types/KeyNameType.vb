' Defines an id-and-name pair and a user record that extends it with profile, access and licence
' fields. The user's ToString shows name and id, and LicenseIsHigher compares its licence while
' ignoring the 1024 bit.
Namespace Types
Public Class KeyNameType
    Public Id As Long
    Public Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal _Id As Long, ByVal _Name As String)
        Id = _Id
        Name = _Name
    End Sub

End Class

Public Class User
    Inherits KeyNameType
    Public PreName As String
    Public SurName As String
    Public Company As String
    Public M_Info As String
    Public Email As String
    Public PW As String
    Public TreeId As Integer
    Public License As Integer
    Public FilterId As Integer
    Public DownloadValid As Date
    Public SearchValid As Date
    Public LSValid As Date
    Public DownloadActive As Boolean
    Public SearchActive As Boolean
    Public LSActive As Boolean
    Public FamObsActive As Boolean
    Public FamObsMailActive As Boolean
    Public PubKeyUserServer As String
    Public IsSuperAdmin As Boolean
    Public IsPlusServiceActive As Boolean

    Public Overrides Function ToString() As String
        Return Name & " (" & Id.ToString & ")"
    End Function

    ''' <summary>
    ''' Clears the 1024 bit if set, then compares strictly: with License 1029 and l 5 this gives 5
    ''' &gt; 5, False; with l 4, True.
    ''' </summary>
    Public Function LicenseIsHigher(ByVal l As Integer) As Boolean
        Dim lt As Integer = License
        If (lt And 1024) = (1024) Then
            lt = lt - 1024
        End If
        Return lt > l
    End Function
End Class
End Namespace
