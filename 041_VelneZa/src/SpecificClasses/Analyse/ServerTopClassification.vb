' Requests top-classification statistics for an analysis table from the server and turns the XML
' replies into client entities. Both public methods build a one-row "par" request, optionally
' followed by a "selMem" table with one row per selected member id, send it to the same
' AccintSuClsPYr server process, and parse the "topcls" rows of the reply. The action number picks
' the query: 0 or 1 for plain class counts, 2 or 3 for counts per year, with the lower number of
' each pair used when isIpc is True. When ExecuteProcess fails, the method returns False and
' leaves the caller's container untouched.
Namespace SpecificClasses.Analyse
Public Class ServerTopClassification

    Public Sub New()

    End Sub

#Region "get classes per year"

    ''' <summary>
    ''' On success, clsLst maps each class id to its per-year counts; the method creates the
    ''' dictionary when the caller passes Nothing.
    ''' </summary>
    Public Function GetClassesPerYear(ByVal svrTabId As Long, _
                                      ByVal isIpc As Boolean, _
                                      ByVal memBased As Boolean, _
                                      ByVal ipcLvl As Short, _
                                      ByVal startYear As Long, _
                                      ByVal endYear As Long, _
                                      ByRef clsLst As Generic.Dictionary(Of Long, VelneZa.Analyse.ClassPerYearEty), _
                                      ByVal dteType As VelneZa.Analyse.AnalyseDate, _
                                      ByVal range As Long, _
                                      Optional ByVal memLst() As Integer = Nothing) As Boolean
        Dim req As String = CreateClassesPerYearXml(svrTabId, isIpc, memBased, ipcLvl, startYear, endYear, dteType, range, memLst)
        Dim res As String = ""
        If (Not SimpleInterface.ExecuteProcess(ServerObject.Type.AccintSuClsPYr, _
                              req, _
                              res, _
                              0, _
                              False, _
                              False)) Then
            Return False
        End If

        ' Parsing starts only after a successful call, so on False the caller still holds its
        ' previous dictionary.
        If clsLst Is Nothing Then clsLst = New Generic.Dictionary(Of Long, VelneZa.Analyse.ClassPerYearEty)
        CreateClassPerYearLst(res, clsLst)
        Return True
    End Function

    Private Shared Function CreateClassesPerYearXml(ByVal svrTabId As Long, ByVal isIpc As Boolean, ByVal memBased As Boolean, ByVal ipcLvl As Short, ByVal startYear As Long, ByVal endYear As Long, ByVal dteType As VelneZa.Analyse.AnalyseDate, ByVal range As Long, ByVal memLst() As Integer) As String
        Dim manager As New Common.Data.XML.Manager
        manager.AddTable("par")
        manager.AddNew()
        manager.Value("svrtabid") = CStr(svrTabId)

        If isIpc = True Then
            manager.ValNum("action") = 2
        Else
            manager.ValNum("action") = 3
        End If

        ' memCnt always equals the number of selMem rows added below, and 0 when no member list is
        ' given.
        If memLst Is Nothing Then
            manager.ValBool("useSelMem") = False
            manager.ValNum("memCnt") = 0
        Else
            manager.ValBool("useSelMem") = True
            manager.ValNum("memCnt") = memLst.Count
        End If

        manager.ValBool("memBased") = memBased

        manager.ValNum("clsLvl") = ipcLvl
        manager.ValNum("startYear") = startYear
        manager.ValNum("endYear") = endYear
        manager.ValNum("range") = range

        ' After AddTable, each AddNew starts a new selMem row, one per member id, in array order.
        If memLst IsNot Nothing Then
            manager.AddTable("selMem")
            For i As Integer = 0 To memLst.Count - 1
                manager.AddNew()
                manager.ValNum("memId") = CLng(memLst(i))
            Next
        End If

        VelneZa.Analyse.AnalyseTools.SetXmlDate(manager, dteType)

        Return manager.Source
    End Function

    Private Shared Sub CreateClassPerYearLst(ByVal resStr As String, ByRef clsLst As Generic.Dictionary(Of Long, VelneZa.Analyse.ClassPerYearEty))
        Dim manager As New Common.Data.XML.Manager(resStr)
        ' The dictionary is emptied first, so it reflects only this reply and the same dictionary
        ' can be reused across calls.
        clsLst.Clear()
        If manager.SetTable("topcls") = True Then
            Do While manager.Next = True
                ' Rows are grouped by clsid: rows (clsid 5, year 2001, cnt 3) and (5, 2002, 4)
                ' give one entry with id 5 and two year items, in reply order.
                If clsLst.ContainsKey(manager.ValNum("clsid")) Then
                    Dim year As New VelneZa.Analyse.ClassPerYearEty.IpcYearEty
                    year.cnt = manager.ValNum("cnt")
                    ' CShort throws OverflowException for a year value outside the Short range.
                    year.year = CShort(manager.ValNum("year"))
                    clsLst(manager.ValNum("clsid")).years.Add(year)
                Else
                    Dim classPY As New VelneZa.Analyse.ClassPerYearEty
                    classPY.id = manager.ValNum("clsid")
                    Dim year As New VelneZa.Analyse.ClassPerYearEty.IpcYearEty
                    year.cnt = manager.ValNum("cnt")
                    year.year = CShort(manager.ValNum("year"))
                    classPY.years.Add(year)
                    clsLst.Add(classPY.id, classPY)
                End If

            Loop
        End If
    End Sub

#End Region

#Region "get classes"

    ''' <summary>
    ''' Unlike the per-year variant, rows are appended to whatever clsLst already holds; a new list
    ''' is created only when Nothing is passed.
    ''' </summary>
    Public Function GetClasses(ByVal svrTabId As Long, _
                               ByVal isIpc As Boolean, _
                               ByVal memBased As Boolean, _
                               ByVal ipcLvl As Short, _
                               ByRef clsLst As Generic.List(Of VelneZa.Analyse.ClassEty), _
                               ByVal range As Long, _
                               Optional ByVal memLst() As Integer = Nothing) As Boolean
        Dim req As String = CreateClassesXml(svrTabId, isIpc, memBased, ipcLvl, range, memLst)
        Dim res As String = ""
        If (Not SimpleInterface.ExecuteProcess(ServerObject.Type.AccintSuClsPYr, _
                              req, _
                              res, _
                              0, _
                              False, _
                              False)) Then
            Return False
        End If

        If clsLst Is Nothing Then clsLst = New Generic.List(Of VelneZa.Analyse.ClassEty)
        CreateClassLst(res, clsLst)
        Return True
    End Function

    Private Shared Function CreateClassesXml(ByVal svrTabId As Long, ByVal isIpc As Boolean, ByVal memBased As Boolean, ByVal ipcLvl As Short, ByVal range As Long, ByVal memLst() As Integer) As String
        Dim manager As New Common.Data.XML.Manager
        manager.AddTable("par")
        manager.AddNew()
        manager.Value("svrtabid") = CStr(svrTabId)

        If isIpc = True Then
            ' Actions 0 and 1 are the non-yearly counterparts of 2 and 3 used in
            ' CreateClassesPerYearXml.
            manager.ValNum("action") = 0
        Else
            manager.ValNum("action") = 1
        End If

        If memLst Is Nothing Then
            manager.ValBool("useSelMem") = False
            manager.ValNum("memCnt") = 0
        Else
            manager.ValBool("useSelMem") = True
            manager.ValNum("memCnt") = memLst.Count
        End If

        manager.ValBool("memBased") = memBased

        manager.ValNum("clsLvl") = ipcLvl
        ' No year range applies to this query, so both bounds are sent as 0 and no date type is
        ' set.
        manager.ValNum("startYear") = 0
        manager.ValNum("endYear") = 0
        manager.ValNum("range") = range

        If memLst IsNot Nothing Then
            manager.AddTable("selMem")
            For i As Integer = 0 To memLst.Count - 1
                manager.AddNew()
                manager.ValNum("memId") = CLng(memLst(i))
            Next
        End If

        Return manager.Source
    End Function

    ''' <summary>
    ''' Reads clsid, cnt and maxcnt from each "topcls" row; an invalid reply or one without that
    ''' table adds nothing.
    ''' </summary>
    Private Shared Sub CreateClassLst(ByVal resStr As String, ByVal clsLst As Generic.List(Of VelneZa.Analyse.ClassEty))
        Dim manager As New Common.Data.XML.Manager(resStr)
        If manager.IsValid = True AndAlso manager.SetTable("topcls") = True Then
            Do While manager.Next = True
                Dim cls As New VelneZa.Analyse.ClassEty
                cls.IpcId = CInt(manager.ValNum("clsid"))
                cls.Cnt = manager.ValNum("cnt")
                cls.MaxVal = manager.ValNum("maxcnt")
                clsLst.Add(cls)
            Loop
        End If
    End Sub

#End Region
End Class
End Namespace
