Namespace SpecificClasses.Analyse
''' <summary>
''' Creates and communicates with the SIP-Server in order to create the legal status list.
''' </summary>
Public Class ServerTopLegalStatus

    ''' <summary>
    ''' Fills a List with Analyse.LegalStatusEntrys.
    ''' </summary>
    ''' <param name="svrTabId">TableId to the analyse scan.</param>
    ''' <param name="isMemberbased">If true, the favmem list is used.</param>
    ''' <param name="lsLst">Result container.</param>
    ''' <param name="memLst">Array of favmem ids. If Nothing, no favmem list is used.</param>
    ''' <returns>True if the request succeeded.</returns>
    Public Function GetLegalStatus(ByVal svrTabId As Long, _
                                   ByVal isMemberbased As Boolean, _
                                      ByRef lsLst As Generic.List(Of VelneZa.Analyse.LegalStatusEntry), _
                                      Optional ByVal memLst() As Integer = Nothing) As Boolean
        ' On success lsLst is replaced by a new list, so any list the caller passed is discarded.
        ' On failure it is left as it was.
        Dim req As String = CreateLegalStatusXml(svrTabId, isMemberbased, memLst)
        Dim res As String = ""
        If SimpleInterface.ExecuteProcess(ServerObject.Type.AccintSuLegalstate, _
                          req, _
                          res, _
                          0, _
                          False, _
                          False) Then

            lsLst = CreateLsLst(res)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Creates a request XML.
    ''' </summary>
    ''' <param name="svrTabId">TableId to the analyse scan.</param>
    ''' <param name="isMemberbased">If true, the favmem list is used.</param>
    ''' <param name="memLst">Array of favmem ids. If Nothing, no favmem list is used.</param>
    ''' <returns>String with the request XML.</returns>
    Private Function CreateLegalStatusXml(ByVal svrTabId As Long, _
                                          ByVal isMemberbased As Boolean, _
                                          Optional ByVal memLst() As Integer = Nothing) As String
        Dim manager As New Common.Data.XML.Manager

        manager.AddTable("par")
        manager.AddNew()
        ' svrtabid is written as a number here, while the other analysis requests send it as text.
        manager.ValNum("svrtabid") = svrTabId
        manager.ValBool("memBased") = isMemberbased

        ' Unlike the other analysis requests, memCnt is omitted when there is no list. An empty
        ' array still sends useSelMem True, memCnt 0 and an empty selMem table.
        If memLst Is Nothing Then
            manager.ValBool("useSelMem") = False
        Else
            manager.ValBool("useSelMem") = True
            manager.ValNum("memCnt") = memLst.Count
            manager.AddTable("selMem")
            For i As Integer = 0 To memLst.Count - 1
                manager.AddNew()
                ' Member ids are written as Integer, without the CLng widening used elsewhere.
                manager.ValNum("memId") = memLst(i)
            Next
        End If

        Return manager.Source
    End Function

    ''' <summary>
    ''' Parses a response XML with the legalstatus list.
    ''' </summary>
    ''' <param name="xml">String with the response XML.</param>
    ''' <returns>Analyse.LegalStatusEntry List.</returns>
    Private Function CreateLsLst(ByVal xml As String) As Generic.List(Of VelneZa.Analyse.LegalStatusEntry)
        Dim lst As New Generic.List(Of VelneZa.Analyse.LegalStatusEntry)
        Dim manager As New Common.Data.XML.Manager(xml)
        ' An invalid reply or a missing topRs table yields an empty list, not Nothing, and
        ' GetLegalStatus still reports True.
        If manager.IsValid = True Then
            If manager.SetTable("topRs") = True Then
                Do While manager.Next = True
                    Dim p As New VelneZa.Analyse.LegalStatusEntry
                    p.Published = manager.ValNum("Published")
                    p.Granted = manager.ValNum("Granted")
                    p.Dead = manager.ValNum("Dead")
                    p.Utility = manager.ValNum("Utility")
                    lst.Add(p)
                Loop
            End If
        End If
        Return lst
    End Function
End Class
End Namespace
