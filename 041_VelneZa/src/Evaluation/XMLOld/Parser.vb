' Reads server replies into new comment ids, statuses, comments and users. ParseCommentList fills
' the caller's status dictionary from the same Manager before reading DocCommentList, so comments
' share the status objects of that reply. No status row failure is caught here, so one bad row
' ends the whole parse.
Namespace Evaluation.XMLOld
  Public Class Parser
    Public Shared Function GetNewCmtId(xml As String) As Long
      Dim x As New Common.Data.XML.Manager(xml)
      ' -1 is returned when the info table or its row is missing or success is false; otherwise
      ' the cmtid value.
      Dim cmtId As Long = -1
      If x.SetTable("info") AndAlso x.Next Then
        If x.ValBool("success") Then
          cmtId = x.ValNum("cmtid")
        End If
      End If
      Return cmtId
    End Function

    Public Shared Function ParseStatusList(x As Common.Data.XML.Manager) As Dictionary(Of Integer, Status.Model)
      Dim list As New Dictionary(Of Integer, Status.Model)
      If x.SetTable("CmtStatusList") Then
        While x.Next
          ' forResTask is not read and every status gets False; a repeated statId makes
          ' Dictionary.Add throw out of the method.
          Dim status As New Status.Model(x.ValNum("statId"), x.ValStr("txt"), x.ValNum("val"), x.ValNum("pms"), Base64ToByte(x.ValStr("ico")), False)
          list.Add(status.Id, status)
        End While
      End If
      Return list
    End Function

    ''' <summary>
    ''' Bad Base64 gives an empty array, so a faulty icon does not stop the status list.
    ''' </summary>
    Private Shared Function Base64ToByte(b64 As String) As Byte()
      Try
        Return Convert.FromBase64String(b64)
      Catch ex As Exception
        Return New Byte() {}
      End Try
    End Function

    Public Shared Function ParseCommentList(x As Common.Data.XML.Manager, ByRef statList As Dictionary(Of Integer, Status.Model)) As Dictionary(Of Integer, Model)
      Dim list = New Dictionary(Of Integer, Model)

      statList = ParseStatusList(x)

      If x.SetTable("DocCommentList") Then
        While x.Next
          Dim comment As New Model
          comment.ID = x.ValNum("cmtid")
          comment.Text = x.ValStr("cmtText")
          ' With an unknown status id the Status property is left as the new Model set it.
          If statList.ContainsKey(x.ValNum("statid")) Then comment.Status = statList(x.ValNum("statid"))

          ' cc and docno join directly and kd follows a space, e.g. AB, 123 and C give "AB123 C".
          comment.CcDocNoKd = x.ValStr("cc") & x.ValStr("docno") & " " & x.ValStr("kd")
          comment.DocId = x.ValNum("docid")
          comment.MemId = x.ValNum("memid")

          comment.CreateStamp = New EditStamp(x.ValDate("crDte"), New User.Model(x.ValNum("crUsr"), x.ValStr("crUsrNme")))
          comment.CreateStamp.User.PreName = x.ValStr("crprename")
          comment.CreateStamp.User.SurName = x.ValStr("crsurname")
          comment.CreateStamp.User.Email = x.ValStr("cremail")
          comment.ModifyStamp = New EditStamp(x.ValDate("lMod"), New User.Model(x.ValNum("lModUsr"), x.ValStr("lModUsrNme")))
          comment.ModifyStamp.User.PreName = x.ValStr("lmodprename")
          comment.ModifyStamp.User.SurName = x.ValStr("lmodsurname")
          comment.ModifyStamp.User.Email = x.ValStr("lmodemail")
          ' Keyed by Integer; a repeated cmtid makes Add throw.
          list.Add(comment.ID, comment)

        End While
      End If
      Return list
    End Function

    Public Shared Function ParseUserList(xml As String) As User.Model()
      Dim list As New List(Of User.Model)
      Dim x As New Common.Data.XML.Manager(xml)
      If x.SetTable("User") Then
        While x.Next
          Dim user As New User.Model(x.ValNum("usrId"), x.ValStr("usrNme"))
          user.Email = x.ValStr("email")
          user.SurName = x.ValStr("nme")
          user.PreName = x.ValStr("preNme")
          list.Add(user)
        End While
      End If
      Return list.ToArray
    End Function
  End Class
End Namespace
