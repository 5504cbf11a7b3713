' A grid column whose cells are SipImageCell; its Cursor is applied to the grid whenever the mouse
' enters one of its cells.
Imports System.Windows.Forms

Namespace Controls
Public Class SipImageColumn
	Inherits DataGridViewColumn

	Private meCursor As Cursor = Cursors.Arrow

	Public Sub New()
		MyBase.New(New SipImageCell())
	End Sub

	Public Overrides Property CellTemplate() As DataGridViewCell
		Get
			Return MyBase.CellTemplate
		End Get
		Set(ByVal value As DataGridViewCell)
			' Ensure that the cell used for the template is a SipImageCell.
			If (value IsNot Nothing) AndAlso _
				Not GetType(SipImageCell).IsAssignableFrom(value.GetType()) Then
				Throw New InvalidCastException("Must be a SipImageCell")
			End If
			MyBase.CellTemplate = value

		End Set
	End Property

	Public Property Cursor() As Cursor
		Get
			Return meCursor
		End Get
		Set(ByVal value As Cursor)
			meCursor = value
		End Set
	End Property
End Class
End Namespace
