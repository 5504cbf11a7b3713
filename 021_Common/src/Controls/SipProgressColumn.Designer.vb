Imports System.Windows.Forms

Namespace Controls
Public Class SipProgressColumn
	Inherits System.Windows.Forms.DataGridViewColumn

	Public Sub New()
		MyBase.New(New SipProgressCell())
	End Sub

	Public Overrides Property CellTemplate() As DataGridViewCell
		Get
			Return MyBase.CellTemplate
		End Get
		Set(ByVal value As DataGridViewCell)
			' Ensure that the cell used for the template is a SipProgressCell or derives from it.
			If (value IsNot Nothing) AndAlso _
				Not GetType(SipProgressCell).IsAssignableFrom(value.GetType()) Then
				Throw New InvalidCastException("Must be a SipProgressCell")
			End If
			MyBase.CellTemplate = value

		End Set
	End Property


End Class
End Namespace
