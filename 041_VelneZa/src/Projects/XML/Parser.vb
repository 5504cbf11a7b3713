' Turns a project reply into a dictionary of projects keyed by project id. Projects are read
' first, then segment links, groups and group members. Network group links and segment permissions
' come last. Each later table refers back to projects or groups created earlier, so this order
' must be kept. Groups go into a local dictionary keyed by group id across all projects, which is
' how the relation rows find their group.
Namespace Projects.XML
    Public Class Parser

        Public Shared Function ParseProjectXml(ByVal x As Common.Data.XML.Manager) As Dictionary(Of Long, Model)
            Dim projectCollection As New Dictionary(Of Long, Model)
            Dim groupDic As New Dictionary(Of Long, Group.Model)

            If x.SetTable("Projects") Then
                While x.Next
                    ' The owner is built from the user id and name on the same row; a duplicate
                    ' pid makes Add throw.
                    projectCollection.Add(x.ValNum("pid"), _
                                           New Model(x.ValNum("pid"), _
                                                     x.ValStr("name"), _
                                                     x.ValStr("dsc"), _
                                                     x.ValDate("crtme"), _
                                                     New User.Model(x.ValNum("usrid"), x.ValStr("usrnme"))))
                End While
            End If

            If x.SetTable("InpProjSgtRel") Then
                While x.Next
                    ' Segment rows for unknown projects are ignored, while the group tables below
                    ' need their targets to exist.
                    If projectCollection.ContainsKey(x.ValNum("pid")) Then
                        projectCollection.Item(x.ValNum("pid")).SegmentList.Add(x.ValNum("sgtid"))
                    End If
                End While
            End If

            ' parse groups
            If x.SetTable("InpGroup") Then
                While x.Next
                    Dim _group As New Group.Model(x.ValNum("grpid"), x.ValStr("name"), x.ValNum("type"))

                    ' The pid must be in projectCollection, or the indexer throws
                    ' KeyNotFoundException.
                    projectCollection(x.ValNum("pid")).Groups.Add(_group)
                    ' Group ids must be unique across the whole reply, because a repeated grpid
                    ' makes Add throw even under a different project.
                    groupDic.Add(_group.Id, _group)
                End While
            End If
            ' parse group relationship
            If x.SetTable("InpGrpRel") Then
                While x.Next
                    ' A member row needs its group to have been parsed above, or the indexer
                    ' throws; repeated users are added again.
                    groupDic(x.ValNum("grpid")).Users.Add(x.ValNum("usrid"))
                End While
            End If
            ' parse network group relationship
            If x.SetTable("InpNetwGrpRel") Then
                While x.Next
                    ' Network group ids are kept unique per group, so the same row sent twice adds
                    ' the id only once.
                    If Not groupDic(x.ValNum("grpid")).NetworkGroups.Contains(x.ValNum("netwgrpid")) Then
                        groupDic(x.ValNum("grpid")).NetworkGroups.Add(x.ValNum("netwgrpid"))
                    End If
                End While
            End If
            ' parse segment permissions
            If x.SetTable("InpSgtPms") Then
                While x.Next
                    ' A linear search picks the one group whose Id matches; permission rows for
                    ' unknown groups are dropped without an error.
                    For Each _group In groupDic.Values
                        If _group.Id = x.ValNum("grpId") Then
                            _group.SegmentPmsList.Add( _
                                New SegmentPermission( _
                                x.ValNum("sgtid"), _
                                x.ValNum("grpId"), _
                                x.ValNum("pms"), _
                                0L _
                                    ))
                            Exit For
                        End If
                    Next
                End While
            End If


            Return projectCollection
        End Function


    End Class
End Namespace
