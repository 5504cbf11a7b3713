''' <summary>
''' Fetches a segment's users and filters from the server in one call and unpacks the reply. The usr
''' table gives the user list, and selusr marks which of them have FamObsActive and FamObsMailActive
''' set. fltnet fills the caller's filter list, and sgt supplies the active filter id and period
''' through the ByRef arguments. ServerSegmentDetailXML builds the request.
''' </summary>
Class ServerSegmentDetail
    Public Shared Function GetAllUsrAndFilter(sgtId As Long, ByRef filterLst As Dictionary(Of Integer, String), ByRef actFilterId As Long, ByRef period As Long) As User.Model()
        Dim pl As New ServerSegmentDetailXML()
        Dim res As String = SimpleInterface.GetServerResponse(ServerObject.Type.InSgtDetail, pl.GetAllUsrInGrpXML(sgtId))

        Dim lst As New List(Of User.Model)
        Dim x As New Common.Data.XML.Manager(res)
        If x.IsValid Then
            If x.SetTable("usr") Then
                Dim u As User.Model
                While x.Next
                    u = New User.Model(x.ValNum("usrId"), x.ValStr("usrNme"))
                    u.Email = x.ValStr("email")
                    u.SurName = x.ValStr("nme")
                    u.PreName = x.ValStr("preNme")

                    lst.Add(u)
                End While
            End If

            If x.SetTable("selusr") Then
                While x.Next
                    ' Linear scan for the matching user; a selusr row with an unknown id is
                    ' ignored.
                    For Each item As User.Model In lst
                        If item.Id = x.ValNum("usrid") Then
                            item.FamObsActive = True
                            ' Only emailflag 1 turns mail on; any other value turns it off.
                            If x.ValNum("emailflag") = 1 Then
                                item.FamObsMailActive = True
                            Else
                                item.FamObsMailActive = False
                            End If
                            Exit For
                        End If
                    Next
                End While
            End If

            If filterLst Is Nothing Then
                filterLst = New Dictionary(Of Integer, String)
            End If
            If x.SetTable("fltnet") Then
                While x.Next
                    filterLst.Add(CInt(x.ValNum("filterid")), x.ValStr("name"))
                End While
            End If
            ' The -1 none entry is always appended, so Add throws if the passed dictionary already
            ' holds -1 or if fltnet repeats an id.
            filterLst.Add(-1, "none")

            ' The last sgt row wins, and a stored 0 becomes -1 to match the none entry. Without an
            ' sgt table, both ByRef values keep what the caller passed.
            If x.SetTable("sgt") Then
                While x.Next
                    actFilterId = x.ValNum("stdfltid")
                    period = x.ValNum("period")
                End While
                If actFilterId = 0 Then
                    actFilterId = -1
                End If
            End If
        End If

        Return lst.ToArray
    End Function
End Class


''' <summary>
''' Builds the request payload: one info row holding the segment id and procid 1.
''' </summary>
Public Class ServerSegmentDetailXML
    ''' <summary>
    ''' initialize a xml-source for:
    ''' get all user within a segment-group
    ''' </summary>
    Public Function GetAllUsrInGrpXML(ByVal sgtId As Long) As String
        Dim x As New Common.Data.XML.Manager
        x.AddTable("info")
        x.AddNew()
        x.ValNum("sgtid") = sgtId
        x.ValNum("procid") = 1
        Return x.Source
    End Function
End Class
