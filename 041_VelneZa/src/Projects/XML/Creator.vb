' Builds the XML request strings for project operations. Each one starts with a one-row "info"
' table whose action number picks the operation and which carries the project fields. Create and
' Modify then always write the tables Folders, Groups, GroupRel, GroupNetwGroupRel and SegmentPms,
' in that order, and a table with nothing to send stays empty. Every row in the relation tables
' points back to its group by grpId.
Namespace Projects.XML
    Public Class Creator

        Public Shared Function Create(ByVal name As String, _
                                      ByVal dsc As String, _
                                      ByVal evalShowOpt As EvaluationShowOption, _
                                      ByVal groups As List(Of Group.Model), _
                                      ByVal folders As List(Of Long)) As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            ' The description is sent as "dsc" and the show option as "docCmtShowOpt", its numeric
            ' enum value.
            xml.ValNum("action") = 1
            xml.ValStr("name") = name
            xml.ValStr("dsc") = dsc
            xml.ValNum("docCmtShowOpt") = evalShowOpt
            xml.AddTable("Folders")
            ' Create accepts Nothing for folders or groups and then sends empty tables, unlike
            ' Modify, which iterates both lists without checks.
            If Not folders Is Nothing Then
                For Each folder As Long In folders
                    xml.AddNew()
                    xml.ValNum("folderId") = folder
                Next
            End If
            xml.AddTable("Groups")
            If Not groups Is Nothing Then
                ' Group rows send the client-side Id, which lets the relation rows below refer to
                ' the same group by grpId.
                For Each _group In groups
                    xml.AddNew()
                    xml.ValNum("grpid") = _group.Id
                    xml.ValStr("name") = _group.Name
                    xml.ValNum("type") = _group.Type
                Next
            End If
            xml.AddTable("GroupRel")
            If Not groups Is Nothing Then
                For Each _group In groups
                    ' One row per user and group pair, so a group with 3 users adds 3 GroupRel
                    ' rows.
                    For Each usr In _group.Users
                        xml.AddNew()
                        xml.ValNum("grpId") = _group.Id
                        xml.ValNum("usrId") = usr
                    Next
                Next
            End If
            xml.AddTable("GroupNetwGroupRel")
            If Not groups Is Nothing Then
                For Each _group In groups
                    For Each netwGroup In _group.NetworkGroups
                        xml.AddNew()
                        xml.ValNum("grpId") = _group.Id
                        xml.ValNum("netwGrpId") = netwGroup
                    Next
                Next
            End If
            xml.AddTable("SegmentPms")
            If Not groups Is Nothing Then
                For Each _group In groups
                    ' SegmentPmsList is created on first access, so groups with no permissions
                    ' just add no rows.
                    For Each grpPms In _group.SegmentPmsList
                        xml.AddNew()
                        xml.ValNum("grpId") = _group.Id
                        xml.ValNum("sgtId") = grpPms.SgtId
                        xml.ValNum("pms") = grpPms.Pms
                    Next
                Next
            End If
            Return xml.Source
        End Function

        ''' <summary>
        ''' p must still hold the groups from before the edit, since deletions are found by
        ''' comparing p.Groups against groups; Model.Modify calls this before it replaces its own
        ''' list.
        ''' </summary>
        Public Shared Function Modify(ByVal p As Model, _
                                      ByVal name As String, _
                                      ByVal dsc As String, _
                                      ByVal evalShowOpt As EvaluationShowOption, _
                                      ByVal groups As List(Of Group.Model), _
                                      ByVal folders As List(Of Long)) As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            xml.ValNum("action") = 2
            xml.ValNum("pid") = p.Id
            xml.ValStr("name") = name
            xml.ValStr("dsc") = dsc
            xml.ValNum("docCmtShowOpt") = evalShowOpt
            xml.AddTable("Folders")
            ' folders and groups must not be Nothing here, or the For Each loops throw.
            For Each folder As Long In folders
                xml.AddNew()
                xml.ValNum("folderId") = folder
            Next
            xml.AddTable("Groups")
            ' Collects the ids of the groups to keep; for example, old groups {10, 11} and new
            ' groups {11, 12} produce one delete row for 10.
            Dim modGrps = New List(Of Long)
            For Each _group In groups
                If Not modGrps.Contains(_group.Id) Then
                    modGrps.Add(_group.Id)
                End If
            Next
            For Each oldGroup In p.Groups
                If Not modGrps.Contains(oldGroup.Id) Then
                    ' Deleted groups send only grpid and delete=True; their relation rows are
                    ' simply not sent again.
                    xml.AddNew()
                    xml.ValNum("grpid") = oldGroup.Id
                    xml.ValBool("delete") = True
                End If
            Next
            ' Every group in the new list is sent in full, whether it is new or kept, and IsNew
            ' tells the server which ones to insert.
            For Each _group In groups
                xml.AddNew()
                xml.ValNum("grpid") = _group.Id
                xml.ValStr("name") = _group.Name
                xml.ValNum("type") = _group.Type
                xml.ValBool("new") = _group.IsNew
                xml.ValBool("delete") = False
            Next
            xml.AddTable("GroupRel")
            ' GroupRel, GroupNetwGroupRel and SegmentPms are sent complete for each remaining
            ' group, which describes the whole state rather than a list of changes.
            For Each _group In groups
                For Each usr In _group.Users
                    xml.AddNew()
                    xml.ValNum("grpId") = _group.Id
                    xml.ValNum("usrId") = usr
                Next
            Next
            xml.AddTable("GroupNetwGroupRel")
            For Each _group In groups
                For Each netwGroup In _group.NetworkGroups
                    xml.AddNew()
                    xml.ValNum("grpId") = _group.Id
                    xml.ValNum("netwGrpId") = netwGroup
                Next
            Next
            xml.AddTable("SegmentPms")
            For Each _group In groups
                For Each grpPms In _group.SegmentPmsList
                    xml.AddNew()
                    xml.ValNum("grpId") = _group.Id
                    xml.ValNum("sgtId") = grpPms.SgtId
                    xml.ValNum("pms") = grpPms.Pms
                Next
            Next
            Return xml.Source
        End Function

        Public Shared Function Delete(ByVal projectId As Long) As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            xml.ValNum("action") = 3
            xml.ValNum("pid") = projectId
            ' Only the project id is sent; the cache is updated by ProjectManager.DeleteProject.
            Return xml.Source
        End Function

        Public Shared Function GetProjectList() As String
            Dim xml As New Common.Data.XML.Manager()
            xml.AddTable("info")
            xml.AddNew()
            ' The request has no filter fields; the reply is parsed by Parser.ParseProjectXml.
            xml.ValNum("action") = 4

            Return xml.Source
        End Function

    End Class
End Namespace
