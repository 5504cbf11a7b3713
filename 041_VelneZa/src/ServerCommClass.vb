Imports Common
Imports Common.Data
Imports Common.Data.Objects
Imports VelneZa.User

''' <summary>
''' Base class for all communication classes
''' </summary>
''' <remarks></remarks>
Public Class ServerCommClass

	''' <summary>
	''' UserId wird standardmäßig in den meisten Funktionen benötigt.
	''' </summary>
	''' <remarks></remarks>
	Protected m_userId As Integer

	Public Sub New(ByVal usrId As Integer)
		m_userId = usrId
	End Sub
	Public Sub New()
	End Sub
	''' <summary>
	''' Property Getter/Setter
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property UserId() As Long
		Get
			Return m_userId
		End Get
		Set(ByVal value As Long)
			' CInt throws an OverflowException for values outside the Int32 range, although the
			' property is typed Long.
			m_userId = CInt(value)
		End Set
	End Property

	''' <summary>
	''' Checking for a valid UserId
	''' </summary>
	''' <remarks></remarks>
	Protected Sub CheckUsrId()
		If m_userId <= 0 Then
			Throw New InvalidOperationException("Invalid UserId " + m_userId.ToString + " (UserId not set?)")
		End If
	End Sub

	''' <summary>
	''' Consumes all remaining rows of the current table and throws the first differing status as
	''' the message. No rows means no error.
	''' </summary>
	Protected Sub CheckStatus(ByVal xml As XML.Manager, ByVal status As String)
		Do While xml.Next()
			Dim st As String = xml.ValStr("status")
			If st <> status Then
				Throw New Exception(st)
			End If
		Loop
	End Sub
End Class
