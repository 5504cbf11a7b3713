' Autocompletes IPC classes: typed text is upper-cased and up to 10 suggestions are offered, each
' item carrying its IPCItem as tag. When an item is chosen, GetValidText turns it into the item's
' short name.
Imports VelneZa

Public Class SmartIpcBox
	Inherits Common.Controls.SmartTextBox

	Public EnableOffer As Boolean = True

	Dim m_ipcClasses As List(Of IPCSelect.IPCItem)

	Protected Overrides Function GetDropDownItems(ByVal inText As String) As Common.Controls.BaseSmartTextBox.ItemTemplate()

		If Not EnableOffer Then
			' Turning EnableOffer off suppresses every suggestion.
			Return {}
		End If

		Try
			Dim clas As IPCSelect.IPCItem()
			clas = IPCSelect.IPCList.GetSuggestions(inText.ToUpper, 10)

			Me.m_ipcClasses = New List(Of IPCSelect.IPCItem)(clas)

			Dim lst As New List(Of Common.Controls.BaseSmartTextBox.ItemTemplate)

			For Each ipc As IPCSelect.IPCItem In clas
				lst.Add(New Common.Controls.BaseSmartTextBox.ItemTemplate(ipc.Text, ipc))
			Next

			Return lst.ToArray
		Catch ex As Exception
			Common.Diagnostics.ErrorReporting.ReportError(ex)
			Return {}
		End Try
	End Function

	Protected Overrides Function GetValidText(ByVal inText As String, ByVal tag As Object) As String
		Try
			Dim clas As IPCSelect.IPCItem = TryCast(tag, IPCSelect.IPCItem)

			' A tag that is not an IPCItem becomes Nothing, and the resulting exception returns
			' "", as does a text mismatch.
			If clas.Text.Equals(inText) Then
				Return clas.GetShortName
			End If
			Return ""
		Catch ex As Exception
			Return ""
		End Try
	End Function

End Class
