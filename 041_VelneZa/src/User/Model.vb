' Holds one user's identity, licence and service flags from the login reply. Init fills them from
' the first row of the result table and, as side effects, may reset Login.StartMode and ask the
' server to clear session history. Clone and CopyTo copy only the identity fields, so licence,
' dates, flags and key stay at their defaults in the copy.
Namespace User
Public Class Model
	#Region "Properties"
	Public Property Network() As Network
	''' <summary>
	''' -1 means not loaded; Login.Init counts only ids above zero as logged in.
	''' </summary>
	Public Property Id() As Int32 = -1
	Public Property FilterId() As Int32 = 0
	Public Property Name() As String = ""
	Public Property M_Info() As String = ""
	''' <summary>
	''' No bits are set, so every licence check fails until Init replaces it.
	''' </summary>
	Public Property License() As License = New License(0)
	Public Property PreName() As String = ""
	Public Property SurName() As String = ""
	Public Property Email() As String = ""
	Public Property Company() As String = ""

	''' <summary>
	''' Zero ticks, which is DateTime.MinValue, until Init reads the real date.
	''' </summary>
	Public Property DownloadValid() As DateTime = New DateTime(0)
	Public Property SearchValid() As DateTime = New DateTime(0)
	Public Property LSValid() As DateTime = New DateTime(0)

	Public Property PlusServiceActive() As Boolean = False
	Public Property SuperAdmin() As Boolean = False
	Public Property DownloadActive() As Boolean = False
	Public Property SearchActive() As Boolean = False
	Public Property LSActive() As Boolean = False
	Public Property FamObsActive() As Boolean = False
	Public Property FamObsMailActive() As Boolean = False
	Public Property IsProcessServiceActive() As Boolean = False
	Public Property PubKeyUserServer() As String = ""
#End Region

	Public Sub New()
	End Sub

	Public Sub New(ByVal inUsrId As Int64, ByVal inUsrNme As String)
		Me.Id = inUsrId
		Me.Name = inUsrNme
	End Sub

	Public Overrides Function ToString() As String
		' A user named X with id 12 gives X (12).
		Return (Name & " (" & Me.Id.ToString & ")")
	End Function

	Public Sub Init(ByVal x As Common.Data.XML.Manager)
		' Without a result table or a row nothing is read, and Id keeps its value.
		If (x.SetTable("result") = True) Then
			If (x.Next = True) Then
				Me.Id = x.ValNum("usrid")
				Network = New Network(x.ValNum("treeid"), x.ValStr("tname"))
				Me.PreName = x.ValStr("prename")
				Me.SurName = x.ValStr("name")
				Me.Email = x.ValStr("email")
				Me.License = New VelneZa.User.License(x.ValNum("inavtype"))
				Me.SuperAdmin = x.ValBool("isSuperAdm")
				Me.DownloadValid = x.ValDate("dwnldvalid")
				Me.SearchValid = x.ValDate("srchvalid")
				Me.LSValid = x.ValDate("lsvalid")
				Me.DownloadActive = x.ValBool("dwnld")
				Me.SearchActive = x.ValBool("srch")
				Me.LSActive = x.ValBool("lsdwnld")
				Me.PubKeyUserServer = x.ValStr("pubKey")
				Me.IsProcessServiceActive = x.ValBool("PROCESSACTIVE")
				Me.PlusServiceActive = (x.ValBool("ONDEMANDTRANSACTIVE") Or x.ValBool("LIGHTHOUSETRANSACTIVE"))
				_searchHistoryMigrated = x.ValBool("SearchHistoryMigrated")
				' This only ever sets Regular; an active process service leaves the start mode as
				' it was.
				If (Me.IsProcessServiceActive = False) Then Login.StartMode = InavStartType.Regular
				If (Not Me.License.PersistentHistory) Then
					' Reached when the licence value is 1 or less, on every Init that reads a row.
					SimpleInterface.ExecuteProcess(ServerObject.Type.SBOPortableHistory, History.XML.Creator.ClearSession(), "", 0, False, False)
				End If
			End If
		End If
	End Sub

	Private _searchHistoryMigrated As Boolean
	Public ReadOnly Property SearchHistoryMigrated As Boolean
		Get
			Return _searchHistoryMigrated
		End Get
	End Property

	Public Function Clone() As Model
		Dim res As New Model

		Me.CopyTo(res)

		Return res
	End Function

	Public Sub CopyTo(ByVal u As Model)
		u.Id = Me.Id
		u.Name = Me.Name
		' Network is a class, so the copy shares the same object.
		u.Network = Me.Network
		u.SuperAdmin = Me.SuperAdmin
		u.PreName = Me.PreName
		u.SurName = Me.SurName
		u.Email = Me.Email
	End Sub

End Class
End Namespace
