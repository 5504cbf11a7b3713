Imports System.Collections.Generic
Imports Common
Imports Common.Data

''' <summary>
''' Builds and reads the colour-list requests for the application, country and equivalents analyses.
''' </summary>
Public Class ServerAnalyseOptions
	''' <summary>
	''' Abrufen der Highlightfarben für die Äquivalente, Anwendungs- und Länderanalysen
	''' </summary>
	''' <param name="appLst">Liste der Farben der Anwendungsanalyse</param>
	''' <param name="ctyLst">Liste der Farben der Länderanalyse</param>
	''' <param name="evalLst">Liste der Farben der Äquivlente analyse</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetOptions(ByRef appLst As List(Of Analyse.Options), ByRef ctyLst As List(Of Analyse.Options), ByRef evalLst As List(Of Analyse.Options)) As Boolean
		Return True
	End Function
	''' <summary>
	''' Schreiben der Highlightfarben für die Äquivalente, Anwendungs- und Länderanalysen
	''' </summary>
	''' <param name="appLst">Liste der Farben der Anwendungsanalyse</param>
	''' <param name="ctyLst">Liste der Farben der Länderanalyse</param>
	''' <param name="evalLst">Liste der Farben der Äquivlente analyse</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function SetOptions(ByVal appLst As List(Of Analyse.Options), ByVal ctyLst As List(Of Analyse.Options), ByVal evalLst As List(Of Analyse.Options), ByRef resStr As String) As Boolean
		Return False
	End Function

#Region "Private Helper Functions"
	Private Function CreateGetOptionsXML() As String
		Dim xml As New XML.Manager
		xml.AddTable("par")
		xml.AddNew()
		xml.ValNum("Action") = 1
		Return xml.Source()
	End Function

	Private Function CreateSetOptionsXML(ByVal appLst As List(Of Analyse.Options), ByVal ctyLst As List(Of Analyse.Options), ByVal evalLst As List(Of Analyse.Options)) As String
		Dim xml As New XML.Manager
		xml.AddTable("par")
		xml.AddNew()

		' Action 2 marks a write; the read request uses Action 1.
		xml.ValNum("Action") = 2

		' These counts in "par" equal the number of rows written to each colour table below.
		xml.ValNum("AppCnt") = appLst.Count
		xml.ValNum("CtyCnt") = ctyLst.Count
		xml.ValNum("EvalCnt") = evalLst.Count

		CreateColorList(xml, appLst, "AppOpt")
		CreateColorList(xml, ctyLst, "CtyOpt")
		CreateColorList(xml, evalLst, "EvalOpt")

		Return xml.Source
	End Function

	''' <summary>
	''' Adds one table named by type, with one row per entry; an empty list gives a table with no
	''' rows.
	''' </summary>
	Private Sub CreateColorList(ByRef x As XML.Manager, ByVal lst As List(Of Analyse.Options), ByVal type As String)
		x.AddTable(type)
		For Each it As Analyse.Options In lst
			x.AddNew()
			x.ValNum("id") = it.id
			x.ValStr("hex") = it.hex
		Next
	End Sub
	''' <summary>
	''' Appends to lst without clearing it; an invalid reply or a missing table leaves it unchanged.
	''' </summary>
	Private Sub CreateOptionsList(ByRef lst As List(Of Analyse.Options), ByVal resStr As String, ByVal type As String)
		Dim xml As New XML.Manager(resStr)
		If xml.IsValid Then
			If xml.SetTable(type) Then
				Do While xml.Next
					Dim it As New Analyse.Options
					it.hex = xml.ValStr("HEX")
					it.id = xml.ValNum("ID")
					lst.Add(it)
				Loop
			End If
		End If
	End Sub
#End Region

End Class
