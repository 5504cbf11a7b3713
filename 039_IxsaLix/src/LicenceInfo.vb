' Keeps licence tiers as shared, process-wide flags: SetLicenses tests bits of a user's License
' value and the read-only properties report the result; the private constructor blocks
' instantiation.
Imports IxsaLix.Types
Public Class LicenceInfo
    Private Shared _isStandard As Boolean
    Private Shared _isProfessional As Boolean
    Private Shared _isPremium As Boolean
    Private Shared _isPortable As Boolean = True

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property IsStandard() As Boolean
        Get
            Return _isStandard
        End Get
    End Property

    Public Shared ReadOnly Property IsProfessional() As Boolean
        Get
            Return _isProfessional
        End Get
    End Property

    Public Shared ReadOnly Property IsPremium() As Boolean
        Get
            Return _isPremium
        End Get
    End Property

    ''' <summary>
    ''' Flags are only set, never cleared, so calls accumulate. Example: License 36 (32 + 4) sets
    ''' premium and standard.
    ''' </summary>
    Public Shared Sub SetLicenses(inUser As Types.User)
        If (inUser.License And 32) = 32 Then
            _isPremium = True
        End If

        If (inUser.License And 16) = 16 Then
            _isProfessional = True
        End If

        If (inUser.License And 4) = 4 Then
            _isStandard = True
        End If


    End Sub

End Class
