' Pairs a network id with its name; Model.Init builds one from the login reply's tree id and name.
Namespace User
Public Class Network
	Private _Id As Int64 = -1
	Private _Name As String

	Public Sub New(ByVal i As Int64, ByVal n As String)
		Me.Id = i
		Me.Name = n
	End Sub

	Public Property Id() As Long
		Get
			Return _Id
		End Get
		Set(ByVal value As Long)
			_Id = value
		End Set
	End Property

	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal value As String)
			_Name = value
		End Set
	End Property
End Class
End Namespace
