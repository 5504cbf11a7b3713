Namespace SpecificClasses.Analyse
''' <summary>
''' Creates and communicates with the SIP-Server in order to create the patents per year list.
''' </summary>
Public Class ServerTopPatentsPerYear

    ''' <summary>
    ''' Fills a List with Analyse.AnalyseEntrys.
    ''' </summary>
    ''' <param name="svrTabId">TableId to the analyse scan.</param>
    ''' <param name="memBased">If true, the favmem list is used.</param>
    ''' <param name="startYear">Start year.</param>
    ''' <param name="endYear">End year.</param>
    ''' <param name="patLst">Result container.</param>
    ''' <param name="memLst">Array of favmem ids. If Nothing, no favmem list is used.</param>
    ''' <returns>True if the request succeeded.</returns>
    Public Function GetPatentsPerYear(ByVal svrTabId As Long, _
                                      ByVal memBased As Boolean, _
                                      ByVal startYear As Long, _
                                      ByVal endYear As Long, _
                                      ByRef patLst As Generic.List(Of VelneZa.Analyse.AnalyseEntry), _
                                      ByVal dteType As VelneZa.Analyse.AnalyseDate, _
                                      Optional ByVal memLst() As Integer = Nothing) As Boolean
        ' The helper takes memBased after the years, unlike this method's parameter order. Because
        ' the Boolean and Long values are positional, swapping them would still compile.
        Dim req As String = CreatePatentsPerYearXml(svrTabId, startYear, endYear, memBased, dteType, memLst)
        Dim res As String = ""
        If Not SimpleInterface.ExecuteProcess(ServerObject.Type.AccintSuPPerYr, _
                              req, _
                              res, _
                              0, _
                              False, _
                              False) Then
            Return False
        End If

        ' patLst is always replaced. An unparsable reply gives an empty list, yet the call still
        ' returns True.
        patLst = CreatePatentsPerYearLst(res)
        Return True
    End Function

    ''' <summary>
    ''' Creates a request XML.
    ''' </summary>
    ''' <param name="svrTabId">TableId to the analyse scan.</param>
    ''' <param name="startYear">Start year.</param>
    ''' <param name="endYear">End year.</param>
    ''' <param name="isMemberbased">If true, the favmem list is used.</param>
    ''' <param name="memLst">Array of favmem ids. If Nothing, no favmem list is used.</param>
    ''' <returns>String with the request XML.</returns>
    Private Function CreatePatentsPerYearXml(ByVal svrTabId As Long, _
                                             ByVal startYear As Long, _
                                             ByVal endYear As Long, _
                                             ByVal isMemberbased As Boolean, _
                                             ByVal dteType As VelneZa.Analyse.AnalyseDate, _
                                             ByVal memLst() As Integer) As String
        Dim manager As New Common.Data.XML.Manager
        manager.AddTable("par")
        manager.AddNew()
        manager.Value("svrtabid") = CStr(svrTabId)

        ' memCnt is always sent, and is 0 without a list. An empty array sends useSelMem True with
        ' no selMem rows.
        If memLst Is Nothing Then
            manager.ValBool("useSelMem") = False
            manager.ValNum("memCnt") = 0
        Else
            manager.ValBool("useSelMem") = True
            manager.ValNum("memCnt") = memLst.Count
        End If

        ' The years go out as text through Value, not through ValNum as in the class requests.
        manager.Value("startYear") = startYear.ToString
        manager.Value("endYear") = endYear.ToString
        manager.ValBool("memBased") = isMemberbased

        If memLst IsNot Nothing Then
            manager.AddTable("selMem")
            For i As Integer = 0 To memLst.Count - 1
                manager.AddNew()
                manager.ValNum("memId") = CLng(memLst(i))
            Next
        End If

        ' The date-type fields are written after the selMem rows, as in the per-year class
        ' request.
        VelneZa.Analyse.AnalyseTools.SetXmlDate(manager, dteType)

        Return manager.Source
    End Function

    ''' <summary>
    ''' Parses a response XML with the Patents per Year list.
    ''' </summary>
    ''' <param name="xml">String with the response XML.</param>
    ''' <returns>Analyse.AnalyseEntry List.</returns>
    Private Function CreatePatentsPerYearLst(ByVal xml As String) As Generic.List(Of VelneZa.Analyse.AnalyseEntry)
        Dim lst As New Generic.List(Of VelneZa.Analyse.AnalyseEntry)
        Dim manager As New Common.Data.XML.Manager(xml)
        If manager.IsValid = True Then
            If manager.SetTable("topYears") = True Then
                Do While manager.Next = True
                    Dim p As New VelneZa.Analyse.AnalyseEntry
                    ' The year is kept as a string in Name, and entries follow the order of the
                    ' reply.
                    p.Name = manager.ValStr("year")
                    p.Count = manager.ValNum("cnt")
                    lst.Add(p)
                Loop
            End If
        End If
        Return lst
    End Function

End Class
End Namespace
