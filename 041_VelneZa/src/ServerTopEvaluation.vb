' Builds XML parameter requests for the SBODbAnalyse server process, sends them through
' SimpleInterface.ExecuteProcess, and either hands back the raw response or parses it into family
' lists. Two private builders write the same "par" row with an optional "selMem" member list,
' differing only in whether member ids are asked for. GetFamYear and GetFam return arrays whose
' types match the inputs of GetUserServerEvaluationsPerYear and GetUserServerEvaluations, so
' family results can be fed straight into the user-server requests. The class keeps no state
' between calls.
Imports Common
Imports Common.Diagnostics
Imports System.Xml
Imports VelneZa.ServerObject
Imports VelneZa.Analyse
Imports InavBasics

Public Class ServerTopEvaluation

  ''' <summary>
  ''' Sends a per-year evaluation request for one server table and leaves the raw response XML in
  ''' resStr; False means the process call failed, and resStr then holds whatever ExecuteProcess
  ''' left in it.
  ''' </summary>
  Public Function GetServerEvaluationsPerYear(svrTabId As Long, startYear As Int16, endYear As Int16, ByRef resStr As String, dteType As Analyse.AnalyseDate, memLst() As Integer) As Boolean
    Dim reqStr As String = ""

    reqStr = CreateEvaluationXml(svrTabId, True, dteType, memLst, startYear, endYear)
    If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBODbAnalyse, reqStr, resStr, 0, False, False) Then Return False
    Return True
  End Function

  Public Function GetServerEvaluations(svrTabId As Long, ByRef resStr As String, memLst() As Integer) As Boolean
    Dim reqStr As String = ""

    ' Without years the start and end years stay at their default 0, and Filed adds no date
    ' element to the request.
    reqStr = CreateEvaluationXml(svrTabId, False, AnalyseDate.Filed, memLst)
    If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBODbAnalyse, reqStr, resStr, 0, False, False) Then Return False
    Return True
  End Function

  ''' <summary>
  ''' famPrio must not be Nothing, because the builder calls Count on it; an array from GetFamYear
  ''' is Nothing when its request failed.
  ''' </summary>
  Public Function GetUserServerEvaluationsPerYear(famPrio() As FamYear, ByRef resStr As String) As Boolean
    Dim reqStr As String = ""

    reqStr = CreateUserServerXml(famPrio)
    If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBODbAnalyse, reqStr, resStr, 0, False, False) Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Same request shape as the per-year variant, but it sends plain family ids with isYear False
  ''' instead of id and priority-year pairs.
  ''' </summary>
  Public Function GetUserServerEvaluations(fam() As Long, ByRef resStr As String) As Boolean
    Dim reqStr As String = ""

    reqStr = CreateUserServerXml(fam)
    If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBODbAnalyse, reqStr, resStr, 0, False, False) Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Returns Nothing only when the server call fails; a successful reply with no "fams" rows gives
  ''' an empty array.
  ''' </summary>
  Public Function GetFamYear(svrTabId As Long, startYear As Int16, endYear As Int16, dteType As Analyse.AnalyseDate, memLst() As Integer) As Analyse.FamYear()
    Dim reqStr As String = ""
    Dim resStr As String = ""

    reqStr = CreateFamYearXml(svrTabId, startYear:=startYear, endYear:=endYear, dteType:=dteType, memLst:=memLst, isYear:=True)
    If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBODbAnalyse, reqStr, resStr, 0, False, False) Then Return Nothing
    Return BuildFamPrio(resStr:=resStr)
  End Function

  Public Function GetFam(ByVal svrTabId As Long, memLst() As Integer) As Long()
    Dim reqStr As String = ""
    Dim resStr As String = ""

    ' Years are sent as 0 and isYear as False, so the server is asked for families without a year
    ' split.
    reqStr = CreateFamYearXml(svrTabId:=svrTabId, startYear:=0, endYear:=0, dteType:=Analyse.AnalyseDate.Filed, memLst:=memLst, isYear:=False)
    If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBODbAnalyse, reqStr, resStr, 0, False, False) Then Return Nothing
    Return BuildFam(resStr:=resStr)
  End Function

  ''' <summary>
  ''' With memLst {5, 9} the "par" row gets useSelMem True and memCnt 2, followed by a "selMem"
  ''' table holding two rows with memId 5 and 9.
  ''' </summary>
  Private Function CreateEvaluationXml(ByVal svrTabId As Long, ByVal evalPerYear As Boolean, dteType As Analyse.AnalyseDate, memLst() As Integer, Optional startYear As Int16 = 0, Optional endYear As Int16 = 0) As String
    Dim xml As New Common.Data.XML.Manager

    xml.AddTable("par")
    xml.AddNew()
    xml.ValNum("svrtabid") = svrTabId
    xml.ValBool("useYears") = evalPerYear
    xml.ValNum("startYear") = CLng(startYear)
    xml.ValNum("endYear") = CLng(endYear)
    xml.ValBool("getMemIds") = False
    ' Nothing and an empty array differ: Nothing sends useSelMem False, while an empty array sends
    ' useSelMem True, memCnt 0 and an empty "selMem" table.
    If memLst Is Nothing Then
      xml.ValBool("useSelMem") = False
      xml.ValNum("memCnt") = 0
    Else
      xml.ValBool("useSelMem") = True
      xml.ValNum("memCnt") = memLst.Count
    End If
    If memLst IsNot Nothing Then
      xml.AddTable("selMem")
      For i As Integer = 0 To memLst.Count - 1
        xml.AddNew()
        xml.ValNum("memId") = memLst(i)
      Next
    End If

    ' Filed adds nothing here; every other date type is written into the request by
    ' AnalyseTools.SetXmlDate.
    If Not dteType = AnalyseDate.Filed Then
      AnalyseTools.SetXmlDate(xml, dteType)
    End If

    Return xml.Source
  End Function

  ''' <summary>
  ''' Same layout as CreateEvaluationXml, except getMemIds is True so the reply carries the "fams"
  ''' table read by BuildFamPrio and BuildFam.
  ''' </summary>
  Private Function CreateFamYearXml(ByVal svrTabId As Long, ByVal startYear As Int16, ByVal endYear As Int16, ByVal dteType As Analyse.AnalyseDate, ByVal memLst() As Integer, ByVal isYear As Boolean) As String
    Dim xml As New Common.Data.XML.Manager

    xml.AddTable("par")
    xml.AddNew()
    xml.ValNum("svrtabid") = svrTabId
    xml.ValBool("getMemIds") = True
    xml.ValNum("startYear") = CLng(startYear)
    xml.ValNum("endYear") = CLng(endYear)
    xml.ValBool("useYears") = isYear
    If memLst Is Nothing Then
      xml.ValBool("useSelMem") = False
      xml.ValNum("memCnt") = 0
    Else
      xml.ValBool("useSelMem") = True
      xml.ValNum("memCnt") = memLst.Count
    End If
    If memLst IsNot Nothing Then
      xml.AddTable("selMem")
      For i As Integer = 0 To memLst.Count - 1
        xml.AddNew()
        xml.ValNum("memId") = memLst(i)
      Next
    End If

    If Not dteType = AnalyseDate.Filed Then
      AnalyseTools.SetXmlDate(xml, dteType)
    End If

    Return xml.Source
  End Function

  ''' <summary>
  ''' Each FamYear becomes one "famPrio" row pairing its FamId with its PrioYear.
  ''' </summary>
  Private Function CreateUserServerXml(ByVal famPrio() As FamYear) As String
    Dim xml As New Common.Data.XML.Manager

    xml.AddTable("par")
    xml.AddNew()

    xml.ValBool("isYear") = True

    xml.AddTable("famPrio")
    For i As Integer = 0 To famPrio.Count - 1
      xml.AddNew()
      xml.ValNum("famId") = famPrio(i).FamId
      xml.ValNum("prio") = famPrio(i).PrioYear
    Next

    Return xml.Source
  End Function

  Private Function CreateUserServerXml(ByVal fam() As Long) As String
    Dim xml As New Common.Data.XML.Manager

    xml.AddTable("par")
    xml.AddNew()

    xml.ValBool("isYear") = False

    xml.AddTable("fam")
    For i As Integer = 0 To fam.Count - 1
      xml.AddNew()
      xml.ValNum("famId") = fam(i)
    Next

    Return xml.Source
  End Function

  ''' <summary>
  ''' Reads the "fams" table row by row; a reply without rows gives an empty array, not Nothing.
  ''' </summary>
  Private Function BuildFamPrio(ByVal resStr As String) As Analyse.FamYear()
    Dim xml As New Common.Data.XML.Manager(resStr)
    Dim lst As New List(Of Analyse.FamYear)

    xml.SetTable("fams")
    Do While xml.Next
      Dim fam As New Analyse.FamYear

      fam.FamId = xml.ValNum("famid")
      ' CShort raises an overflow exception if a prio value falls outside the Int16 range.
      fam.PrioYear = CShort(xml.ValNum("prio"))

      lst.Add(fam)
    Loop

    Return lst.ToArray
  End Function

  Private Function BuildFam(ByVal resStr As String) As Long()
    Dim xml As New Common.Data.XML.Manager(resStr)
    Dim lst As New List(Of Long)

    xml.SetTable("fams")
    Do While xml.Next
      lst.Add(xml.ValNum("famid"))
    Loop

    Return lst.ToArray
  End Function

End Class
