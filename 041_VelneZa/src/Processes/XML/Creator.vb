' Builds the XML request strings that the process code sends to the server. Each builder starts
' with an "info" table holding one row, whose action number picks the operation. Any further
' tables follow, with one row per record. The result is the manager's Source text, which callers
' pass to GetServerResponse.
Namespace Processes.XML
    Public Class Creator

        Public Shared Function GetProcesses() As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            ' Only the action number is sent; the request carries no filter, and the reply is
            ' parsed by Parser.GetProcesses.
            xml.ValNum("action") = 101
            Return xml.Source
        End Function

        Public Shared Function EditProcess(ByVal inProcId As Long, _
                                           ByVal inName As String, _
                                           ByVal inAdminUserIds As List(Of Long)) _
                                           As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            xml.ValNum("action") = 3
            ' A single Process row carries the id to edit and the new name.
            xml.AddTable("Process")
            xml.AddNew()
            xml.ValNum("procId") = inProcId
            xml.ValStr("name") = inName
            ' One row per admin user; an empty list produces the table with no rows, which sends
            ' an empty admin set.
            xml.AddTable("ProcessAdminRel")
            For Each inAdminUserId In inAdminUserIds
                xml.AddNew()
                xml.ValNum("usrId") = inAdminUserId
            Next
            Return xml.Source
        End Function

        Public Shared Function CreateNewProcessXml(ByVal name As String, _
                                                   ByVal adminUserIds As List(Of Long)) _
                                                   As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            ' No procId is sent because the server assigns it; Parser.ParseNewProcess reads it
            ' back from the "id" field of the reply.
            xml.ValNum("action") = 2
            xml.AddTable("Process")
            xml.AddNew()
            xml.ValStr("name") = name
            xml.AddTable("ProcessAdminRel")
            ' adminUserIds must not be Nothing, since it is iterated without a check.
            For Each adminUserId In adminUserIds
                xml.AddNew()
                xml.ValNum("usrId") = adminUserId
            Next
            Return xml.Source
        End Function

        Public Shared Function DeleteProcess(ByVal model As Model) As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            xml.ValNum("action") = 4
            xml.AddTable("Process")
            xml.AddNew()
            ' Only the id is sent; the model's name and admin list play no part in the delete
            ' request.
            xml.ValNum("procId") = model.Id
            Return xml.Source
        End Function

    End Class
End Namespace
