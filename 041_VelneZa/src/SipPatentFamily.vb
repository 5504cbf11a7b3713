' Fetches patent family members for a list of member ids: it builds an action-2 request with the
' user's name and one "memlst" row per id, sends it as a PatFam process, and turns each "Family"
' row of the reply into a SipPatentMember.
Imports Common

Public Class SipPatentFamily

  Public Function GetPatentFamily(user As User.Model, memids As Integer()) As SipPatentMember()
    Dim resStr As String = ""
    Dim reqStr As String = GetPatentFamilyReqStr(user, memids)
    If SimpleInterface.ExecuteProcess(ServerObject.Type.PatFam, reqStr, resStr, 0, False, False) Then
      Return GetPatentFamilyResStr(resStr)
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Returns Nothing, not an empty array, when the reply is invalid, has no "Family" table or has
  ''' no rows, so callers must check for Nothing even after a successful call.
  ''' </summary>
  Private Function GetPatentFamilyResStr(resStr As String) As SipPatentMember()
    Dim xml As New Data.XML.Manager(resStr)
    Dim patFamLst() As SipPatentMember = Nothing
    Dim patCnt As Int64 = 0

    If xml.IsValid AndAlso xml.SetTable("Family") Then
      Do While xml.Next
        ' The array grows by one slot per row, so its length always equals the number of rows
        ' read.
        ReDim Preserve patFamLst(patCnt)
        patFamLst(patCnt) = New SipPatentMember
        patFamLst(patCnt).CC = xml.ValStr("cc")
        patFamLst(patCnt).DocNo = xml.ValStr("docno")
        patFamLst(patCnt).KD = xml.ValStr("kd")
        patFamLst(patCnt).MemId = xml.ValNum("memid")
        patFamLst(patCnt).DocId = xml.ValNum("docid")
        patFamLst(patCnt).FamId = xml.ValNum("famid")
        patCnt += 1
      Loop
    End If

    Return patFamLst
  End Function

  Private Function GetPatentFamilyReqStr(user As User.Model, memids As Integer()) As String
    Dim xml As New Common.Data.XML.Manager

    xml.AddTable("info")
    xml.AddNew()
    xml.ValNum("action") = 2
    xml.ValStr("usrnme") = user.Name

    xml.AddTable("memlst")
    ' memids must not be Nothing, or the loop throws.
    For Each id As Integer In memids
      xml.AddNew()
      xml.ValNum("memid") = id
    Next id

    Return xml.Source
  End Function

End Class
