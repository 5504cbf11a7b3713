' Builds request XML strings for comment and status calls, each with a fresh
' Common.Data.XML.Manager. Every method writes an info table with one row holding a numeric action
' code, adds a payload table where needed, and returns the Manager's Source text. Context ids come
' from the static active project, task and process at call time.
Imports System.IO
Imports System.Drawing.Imaging

Namespace Evaluation.XML
  Public Class Creator
    Public Shared Function CreateAddStatusXML(name As String, value As Long, icon As Bitmap) As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 2

      x.AddTable("DocCmtStatus")
      x.AddNew()
      x.ValNum("val") = value
      x.ValStr("txt") = name
      ' Without an icon no ico field is written; otherwise the bitmap goes out as PNG bytes in
      ' Base64, which the status parsers decode.
      If Not icon Is Nothing Then
        Using ms As New MemoryStream
          icon.Save(ms, ImageFormat.Png)
          x.ValStr("ico") = Convert.ToBase64String(ms.ToArray)
        End Using
      End If

      Return x.Source
    End Function

    Public Shared Function CreateGetStatusListXML() As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 7
      Return x.Source
    End Function

    Public Shared Function CreateAddCommentXML(docId As Long, memId As Long, statId As Long, cmt As String) As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 5

      x.AddTable("DocComments")
      x.AddNew()
      ' ActiveTask and ActiveProject are read without a null check, so both must be set before
      ' calling, or a NullReferenceException is raised.
      x.ValNum("taskId") = Tasks.TaskManager.ActiveTask.Id
      x.ValNum("pid") = Projects.ProjectManager.ActiveProject.Id
      x.ValNum("docid") = docId
      x.ValNum("memid") = memId
      x.ValNum("statid") = statId
      x.ValStr("txt") = cmt
      Return x.Source
    End Function

    Public Shared Function CreateGetCommentsXML(memId As Long) As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 1

      x.AddTable("memlst")
      x.AddNew()
      x.ValNum("memId") = memId
      Return x.Source
    End Function

    Public Shared Function CreateGetCommentsForResultXML(memIds() As Integer) As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 6
      ' Each id is written only if its active item exists, so prjId, taskId or procId may be
      ' missing from the request.
      If Projects.ProjectManager.ActiveProject IsNot Nothing Then x.ValNum("prjId") = Projects.ProjectManager.ActiveProject.Id
      If Tasks.TaskManager.ActiveTask IsNot Nothing Then x.ValNum("taskId") = Tasks.TaskManager.ActiveTask.Id
      If Processes.ProcessManager.ActiveProcess IsNot Nothing Then x.ValNum("procId") = Processes.ProcessManager.ActiveProcess.Id

      x.AddTable("memlst")
      ' One memlst row per id, e.g. {4, 9} gives rows with memId 4 and 9; an empty array leaves
      ' the table without rows.
      For Each m As Long In memIds
        x.AddNew()
        x.ValNum("memId") = m
      Next
      Return x.Source
    End Function

    Public Shared Function CreateGetAllUserInActPrjXML() As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 10
      Return x.Source
    End Function

    Public Shared Function CreateGetIcoListXML() As String
      Dim x As New Common.Data.XML.Manager
      x.AddTable("info")
      x.AddNew()
      x.ValNum("action") = 9
      Return x.Source
    End Function
  End Class
End Namespace
