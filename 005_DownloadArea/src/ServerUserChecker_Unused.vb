''' <summary>
''' Two shared lookups send an XML request through the global server communicator and turn the reply
''' rows into user models. GetExistingUsers sends one rstusrnme row per name and reads users from
''' the "result" table. GetResultPubUser sends a result id and user id, optionally fills an
''' id-to-pms hashtable from "assUsr", and reads users from "pubusr". In both, a non-zero return
''' code throws the server output, and an invalid reply gives an empty array.
''' </summary>
Public Class ServerUserChecker_Unused

#Region "Common Functions"

  Public Shared Function GetExistingUsers(ByVal usrNames() As String) As VelneZa.User.Model()
    Dim resCol As New List(Of VelneZa.User.Model)
    Dim xMgr As New Common.Data.XML.Manager
    Dim retStr As String = ""
    Dim outStr As String = ""
    xMgr.AddTable("rstusrnme")
    ' An empty name array still sends an rstusrnme table, just with no rows.
    For uCnt As Integer = 0 To usrNames.Length - 1
      xMgr.AddNew()
      xMgr.ValStr("usrnme") = usrNames(uCnt)
    Next
    outStr = xMgr.Source
    Dim retCode As Integer = 0
    If MeGlob.Glob1.Server.ExecuteProcess(VelneZa.ServerObject.Type.ExistingUsers, outStr, retStr, retCode, False) = False Then
      retStr = ""
    End If
    If retCode <> 0 Then
      Throw New Exception(retStr)
    End If
    xMgr = New Common.Data.XML.Manager(retStr)
    ' The empty Then branch leaves resCol empty when the reply is invalid or has no result table.
    If (xMgr.IsValid = False) OrElse (xMgr.SetTable("result") = False) Then
    Else
      While xMgr.Next
        Dim usr As New VelneZa.User.Model
        usr.Id = xMgr.ValInt("usrid")
        usr.Name = xMgr.ValStr("usrnme")
        usr.PreName = xMgr.ValStr("prenme")
        usr.SurName = xMgr.ValStr("nme")
        usr.Company = xMgr.ValStr("cmpnme")
        usr.Email = xMgr.ValStr("email")
        resCol.Add(usr)
      End While
    End If

    Return resCol.ToArray
  End Function

  Public Shared Function GetResultPubUser(ByVal resId As Long, ByVal usrId As Long, Optional ByRef pmsTab As System.Collections.Hashtable = Nothing) As VelneZa.User.Model()
    Dim resCol As New List(Of VelneZa.User.Model)
    Dim retStr As String = ""
    Dim xMgr As New Common.Data.XML.Manager
    xMgr.AddTable("info")
    xMgr.AddNew()
    xMgr.ValNum("rstid") = resId
    xMgr.ValNum("usrid") = usrId
    Dim retCode As Integer = 0
    If MeGlob.Glob1.Server.ExecuteProcess(VelneZa.ServerObject.Type.GetResPubUser, xMgr.Source, retStr, retCode, False) Then
      xMgr = New Common.Data.XML.Manager(retStr)
      If xMgr.IsValid Then
        If xMgr.SetTable("assUsr") Then
          ' pmsTab is replaced only when assUsr exists; otherwise the caller's ByRef value stays
          ' as passed. Hashtable.Add throws on a repeated usrid.
          pmsTab = New System.Collections.Hashtable
          While xMgr.Next
            pmsTab.Add(xMgr.ValNum("usrid"), xMgr.ValNum("pms"))
          End While
        End If
        If xMgr.SetTable("pubusr") Then
          While xMgr.Next
            Dim usr As New VelneZa.User.Model
            usr.Name = xMgr.ValStr("usrnme")
            usr.Id = xMgr.ValInt("usrid")
            usr.PreName = xMgr.ValStr("prenme")
            usr.SurName = xMgr.ValStr("nme")
            usr.Company = xMgr.ValStr("cmpnme")
            usr.Email = xMgr.ValStr("email")
            resCol.Add(usr)
          End While
        End If
      End If
    End If
    If retCode <> 0 Then
      Throw New Exception(retStr)
    End If

    Return resCol.ToArray
  End Function

#End Region 'Common Functions

End Class
