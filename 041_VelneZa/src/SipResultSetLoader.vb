' Builds the search-more request that pages rows out of a server result table for a user and
' returns the server's raw response. The request carries the active project, task and process ids
' when they are set.
Imports System.Xml
Imports Common
Imports VelneZa.ServerObject

Public Class SipResultSetLoader

  Public Function Load(usrId As Long, inResSet As SipResultSet) As String
    ' Asks for the whole set, starting at 0 and covering inResSet.Count rows; a Count of 0
    ' requests no rows.
    Return LoadPatents(usrId, inResSet, 0, inResSet.Count)
  End Function

  Public Function LoadPatents(usrId As Long, inResSet As SipResultSet, start As Long, count As Long) As String
    Dim xml As New Data.XML.Manager

    xml.AddTable("info")
    xml.AddNew()
    xml.ValNum("usrid") = usrId
    xml.ValBool("staticresult") = True

    xml.AddTable("par")
    xml.AddNew()
    ' Example: start 50 and count 25 send min 50 and cnt 25 for the table inResSet.Id.
    xml.ValNum("min") = start
    xml.ValNum("cnt") = count
    xml.ValNum("svrtabid") = inResSet.Id
    xml.ValNum("usrid") = usrId
    xml.ValBool("content") = True
    ' Each context id is written only when its manager has an active object, so these columns may
    ' be missing from the request.
    If VelneZa.Projects.ProjectManager.ActiveProject IsNot Nothing Then
      xml.ValNum("prjId") = VelneZa.Projects.ProjectManager.ActiveProject.Id
    End If
    If VelneZa.Tasks.TaskManager.ActiveTask IsNot Nothing Then
      xml.ValNum("taskId") = VelneZa.Tasks.TaskManager.ActiveTask.Id
    End If
    If VelneZa.Processes.ProcessManager.ActiveProcess IsNot Nothing Then
      xml.ValNum("procId") = VelneZa.Processes.ProcessManager.ActiveProcess.Id
    End If

    Return SimpleInterface.GetServerResponse(ServerObject.Type.SBODbSearchMore, xml.Source)
  End Function

End Class
