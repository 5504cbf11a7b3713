' Keeps a list of integer pairs in one string option of a ServerUserOptions object, stored as
' "a,b;c,d". Every operation re-parses that string, so it stays the only state. AddOption removes
' any pair with the same first value before appending, so it keeps first values unique.
Imports System.Collections.Generic
Imports Common

''' <summary>
''' Liste von Server-Optionen. Die Optionen werden als String mit Delimiters serialisiert.
''' </summary>
''' <remarks></remarks>
Public Class ServerOptionList

	Public Class SvrOpt
		Public Val1 As Integer = 0
		Public Val2 As Integer = 0
		Public Sub New()
		End Sub
		Public Sub New(ByVal inVal1 As Integer, ByVal inVal2 As Integer)
			Val1 = inVal1
			Val2 = inVal2
		End Sub
	End Class

	Private mOptions As ServerUserOptions = Nothing
	Private meOptionName As String = ""
	Private initDone As Boolean = False

	Public Sub New(ByVal inOptions As ServerUserOptions, ByVal inOptionName As String)
		mOptions = inOptions
		meOptionName = inOptionName
	End Sub

	Public Sub AddOption(ByVal inVal1 As Long, ByVal inVal2 As Integer)

		' Removing first makes this a replace: adding (5,2) after (5,1) leaves a single 5,2 entry.
		RemoveOption(CInt(inVal1))

		Dim lst() As SvrOpt = GetOptionList()
		Array.Resize(lst, lst.Length + 1)
		lst(lst.Length - 1) = New SvrOpt(CInt(inVal1), inVal2)
		SetFromList(lst)
	End Sub

	Public Sub RemoveOption(ByVal inVal1 As Integer)

		If ContainsOption(inVal1) Then

			Dim lst() As SvrOpt = GetOptionList()
			Dim newLst As New List(Of SvrOpt)

			For Each it As SvrOpt In lst
				If it.Val1 <> inVal1 Then
					newLst.Add(it)
				End If
			Next

			SetFromList(newLst.ToArray)

		End If

	End Sub

	Public Function ContainsOption(ByVal inVal1 As Integer) As Boolean
		Dim lst() As SvrOpt = GetOptionList()
		For Each it As SvrOpt In lst
			If it.Val1 = inVal1 Then
				Return True
			End If
		Next
		Return False
	End Function

	Public Function GetOptionList() As SvrOpt()
		Return GetOptionListCol.ToArray
	End Function

	Public Function GetOptionListCol() As List(Of SvrOpt)
		' Empty segments from doubled or trailing semicolons are skipped. A segment without a
		' comma gets Val2 0, so "7" reads as (7,0).
		Dim sLst() As String = mOptions.ValStr(meOptionName).Split(";"c)
		Dim outLst As New List(Of SvrOpt)
		For Each it As String In sLst
			If it.Length <> 0 Then
				Dim part() As String = it.Split(","c)
				Dim opt As New SvrOpt
				opt.Val1 = Convert.ToInt32(part(0))
				If part.Length > 1 Then
					opt.Val2 = Convert.ToInt32(part(1))
				Else
					opt.Val2 = 0
				End If
				outLst.Add(opt)
			End If
		Next
		Return outLst
	End Function

	''' <summary>
	''' Each pair is written with a leading semicolon that the trim then strips, so (1,2),(3,4)
	''' gives ";1,2;3,4" and then "1,2;3,4". An empty list writes an empty string.
	''' </summary>
	Private Sub SetFromList(ByVal lst() As SvrOpt)
		Dim val As String = ""
		For Each it As SvrOpt In lst
			val &= ";" & it.Val1.ToString
			val &= "," & it.Val2.ToString
		Next
		mOptions.ValStr(meOptionName) = val.Trim(";"c)
	End Sub

End Class
