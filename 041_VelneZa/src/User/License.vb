' Holds a user's licence as LicenseType bit flags. The Is properties test single bits, while
' IsHigher and IsLower compare the numeric value with Portable masked out, so levels rank by bit
' value. SessionsAllowed and PersistentHistory build on IsHigher.
Namespace User
Public Class License

	<Flags()> _
	Public Enum LicenseType As Long
		Low = 1
		Standard = 4
		Professional = 16
		Premium = 32
		Portable = 1024
		Basic = Low
		PowerUser = Professional
		PremiumUser = Premium
		' Added by the program after every login; it is no licence level and passes no check.
		SupportCenterPr = 0
	End Enum

	''' <summary>
	''' Zero sets no bit, so every Is property and IsHigher return False, while IsLower(Low) is
	''' True.
	''' </summary>
	Private mLic As License.LicenseType = 0


	Public Sub New(ByVal inLic As LicenseType)
		mLic = inLic
	End Sub


	Public ReadOnly Property IsPortable As Boolean
		Get
			Return (mLic And LicenseType.Portable) = LicenseType.Portable
		End Get
	End Property

	Public ReadOnly Property IsStandard As Boolean
		Get
			Return (mLic And LicenseType.Standard) = LicenseType.Standard
		End Get
	End Property

	Public ReadOnly Property IsProfessional As Boolean
		Get
			Return (mLic And LicenseType.Professional) = LicenseType.Professional
		End Get
	End Property

	Public ReadOnly Property IsPremium As Boolean
		Get
			Return (mLic And LicenseType.Premium) = LicenseType.Premium
		End Get
	End Property

	Public Function IsHigher(ByVal inLic As LicenseType) As Boolean
		' Compares the numeric flag value without the Portable bit, so Portable with Standard
		' (1028) compares as plain Standard (4).
		Return ((mLic And Not LicenseType.Portable) > inLic)
	End Function

	Public Function IsLower(ByVal inLic As LicenseType) As Boolean
		' Portable alone (1024) masks to 0, so IsLower(Low) is True for it.
		Return ((mLic And Not LicenseType.Portable) < inLic)
	End Function

	Public ReadOnly Property SessionsAllowed() As Boolean
		Get
			' The value must be strictly above 4: Standard alone gives False, Professional (16)
			' gives True, and Low with Standard (5) also gives True.
			Return Me.IsHigher(LicenseType.Standard)
		End Get
	End Property

	Public ReadOnly Property PersistentHistory As Boolean
		Get
			' Low alone (1) or zero fails this check.
			Return Me.IsHigher(LicenseType.Low)
		End Get
	End Property

	Public ReadOnly Property Value() As License.LicenseType
		Get
			Return mLic
		End Get
	End Property

	Public Sub Add(ByVal inLic As LicenseType)
		mLic = mLic Or inLic
	End Sub

End Class
End Namespace
