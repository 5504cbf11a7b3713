' Sends one server request per changed field in a single batch and returns whether every one was
' accepted. Before sending, each changed view model has its flag cleared and its value parts added
' to auto-complete. Fields answered with return id -8465 are removed from the output data list and
' listed in a message box.
Imports System.Collections.ObjectModel

Namespace AdditionalFields
Public Class Save
  Public Shared Function SaveChangedFields(ByVal docId As Int64, ByVal memId As Int64, ByVal items As ObservableCollection(Of SIP.Core.AdditionalFields.ValueViewModel), ByRef outAddFldData As VelneZa.AdditionalFieldDataList) As Boolean

	Dim rm As New VelneZa.RequestManager.RequestManager_Itf
	Dim hasReq As Boolean = False
	Dim addFldData As New VelneZa.AdditionalFieldDataList

	rm.Init()

	For Each vm In items

	  If vm.IsValueChanged Then

		Dim xml As String = VelneZa.InAdditionalField.CreateSetFieldXML(docId, vm.FieldId, vm.FieldValue)

		' Both separators split the value, so 'a;b,c' adds 'a', 'b' and 'c' to auto-complete.
		vm.AddAutoCompleteItems(vm.FieldValue.Replace(";", ",").Split(","c))

		vm.IsValueChanged = False

		rm.AddRequest(VelneZa.ServerObject.Type.InAdditionalField, xml, vm.FieldId)
		addFldData.Add(New VelneZa.AdditionalFieldData(vm.FieldId, vm.FieldValue, docId, memId, VelneZa.User.Login.ActiveUser.Id, New DateTime(0)))
		hasReq = True
	  End If

	Next

	Dim rsp As Dictionary(Of Integer, VelneZa.RequestManager.ServerResponse) = Nothing
	' Stays False when nothing changed or GetResponse fails, so a call with nothing to save also
	' returns False.
	Dim success As Boolean = False

	If hasReq AndAlso rm.GetResponse(rsp) Then

	  success = True
	  Dim noRightsTxt As String = ""

	  For Each vm In items
		Dim resp As VelneZa.RequestManager.ServerResponse = Nothing
		If rsp.TryGetValue(vm.FieldId, resp) AndAlso resp.retId = -8465 Then
		  success = False
		  noRightsTxt &= "'" & vm.FieldHeader & "',"
		  addFldData.RemoveByFldId(vm.FieldId)
		End If
	  Next

	  noRightsTxt = "No permission for following fields: " & noRightsTxt.Trim(","c)

	  If Not success Then
		MsgBox(noRightsTxt)
	  End If

	End If

	outAddFldData = addFldData

	SaveChangedFields = success
  End Function

End Class
End Namespace
