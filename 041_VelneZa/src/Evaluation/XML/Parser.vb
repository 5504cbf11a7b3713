' Turns server XML replies into comment, status, user and icon objects. ParseCommentList first
' runs ParseStatusList on the same Manager, which SetTable points at another table each time, so
' comments can reference the status objects of that reply. Bad Base64 and failing status rows are
' dropped, while a repeated comment id makes Dictionary.Add throw.
Namespace Evaluation.XML
  Public Class Parser
    Public Shared Function ParseCommentList(x As Common.Data.XML.Manager, ByRef statList As Dictionary(Of Integer, Status.Model)) As Dictionary(Of Long, Model)
      Dim list = New Dictionary(Of Long, Model)
      ' The caller's dictionary is replaced, not filled, with the statuses of this reply.
      statList = ParseStatusList(x)
      If x.SetTable("InpDocCmt") Then
        While x.Next
          Dim comment As New Model
          comment.ID = x.ValNum("cmtid")
          comment.Text = x.ValStr("cmt")
          comment.IsAdvancedEvaluation = x.ValBool("isAdv")
          ' An unknown status id still yields a status, built from the id alone and shared with no
          ' other comment.
          If statList.ContainsKey(x.ValNum("statid")) Then
            comment.Status = statList(x.ValNum("statid"))
          Else
            comment.Status = New Status.Model(x.ValNum("statid"))
          End If

          ' cc and docno join directly and kd follows a space: cc "AB", docno "123" and kd "C"
          ' give "AB123 C".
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
          comment.ProjectName = x.ValStr("project")
          comment.TaskName = x.ValStr("task")
          comment.ProcessName = x.ValStr("process")
          list.Add(comment.ID, comment)
        End While
      End If
      Return list
    End Function

    Public Shared Function ParseStatusList(x As Common.Data.XML.Manager) As Dictionary(Of Integer, Status.Model)
      Dim list As New Dictionary(Of Integer, Status.Model)
      If x.SetTable("CmtStatusList") Then
        While x.Next
          ' Any failure in a row, including a repeated statId on Add, skips only that row; the
          ' first status with an id is kept.
          Try
            Dim status As New Status.Model(x.ValNum("statId"), x.ValStr("txt"), x.ValNum("val"), x.ValNum("pms"), Base64ToByte(x.ValStr("ico")), x.ValBool("forResTask"))
            list.Add(status.Id, status)
          Catch ex As Exception

          End Try
        End While
      End If
      Return list
    End Function

    ''' <summary>
    ''' Unreadable Base64 gives an empty array, so a bad icon keeps its status instead of dropping
    ''' it.
    ''' </summary>
    Private Shared Function Base64ToByte(b64 As String) As Byte()
      Try
        Return Convert.FromBase64String(b64)
      Catch ex As Exception
        Return New Byte() {}
      End Try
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

    Public Shared Function ParseDocCmtStatIcoList(xml As String) As Byte()()
      Dim list As New List(Of Byte())
      Dim x As New Common.Data.XML.Manager
      ' An unloadable source or missing icon table gives an empty array; rows with bad Base64 are
      ' skipped, so result positions may not match row positions.
      If x.TrySetSource(xml) AndAlso x.SetTable("InpDocCmtStatIco") Then
        While x.Next
          Try
            list.Add(Convert.FromBase64String(x.ValStr("ico")))
          Catch ex As Exception

          End Try
        End While
      End If
      Return list.ToArray
    End Function
  End Class
End Namespace
