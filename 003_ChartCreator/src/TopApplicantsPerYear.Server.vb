Imports VelneZa
Imports VelneZa.Analyse

''' <summary>
''' The server requests of TopApplicantsPerYear: the top applicants of the period (process
''' AnlTopApp, reply RN/topapp rows of id, name, count and, for the automatic grouping, the
''' applicant's count in all patents) and the counts per year of the ticked applicants (process
''' AnlGraphAppPerYear, reply one RN table an applicant with a row of name, id, year and count for
''' each year of the period).
''' </summary>
Partial Public Class TopApplicantsPerYear
    Private _memLst As Integer()

    Private Function getAnlFromServer(ByRef xml As String, ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As ApplicantAnalise,
                                      ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal memLst As Integer(), ByVal serverTabId As Long) As Boolean
        _memLst = memLst
        Dim req As Common.Data.XML.Manager = CreateRequest(startYear, endYear, anlType, isMemberbased, dteType, memLst, serverTabId)
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopApp, req.Source, xml, 0, False, False)
    End Function

    Private Function getGraphicalAnlFromServer(ByVal appLst As List(Of Long), ByRef xml As String) As Boolean
        Dim req As Common.Data.XML.Manager = CreateRequest(m_StartYear, m_EndYear, m_AnlType, m_Memberbased, m_DteType, _memLst, _serverTabId)
        req.AddTable("apps")
        For Each id As Long In appLst
            req.AddNew()
            req.ValNum("id") = id
        Next
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlGraphAppPerYear, req.Source, xml, 0, False, False)
    End Function

    ''' <summary>
    ''' par{svrtabid, isUserAss, useYears, startYear, endYear, memBased, useSelMem, memCnt}, the
    ''' chosen members (selMem) and the date type.
    ''' </summary>
    Private Shared Function CreateRequest(ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As ApplicantAnalise, ByVal isMemberbased As Boolean,
                                          ByVal dteType As AnalyseDate, ByVal memLst As Integer(), ByVal serverTabId As Long) As Common.Data.XML.Manager
        Dim req As New Common.Data.XML.Manager
        req.AddTable("par")
        req.AddNew()
        req.ValNum("svrtabid") = serverTabId
        req.ValBool("isUserAss") = anlType = ApplicantAnalise.UserClassification
        req.ValBool("useYears") = True
        req.ValNum("startYear") = startYear
        req.ValNum("endYear") = endYear
        req.ValBool("memBased") = isMemberbased
        req.ValBool("useSelMem") = memLst IsNot Nothing
        req.ValNum("memCnt") = If(memLst Is Nothing, 0, memLst.Length)
        If memLst IsNot Nothing Then
            req.AddTable("selMem")
            For Each memId As Integer In memLst
                req.AddNew()
                req.ValNum("memId") = memId
            Next
        End If
        AnalyseTools.SetXmlDate(req, dteType)
        Return req
    End Function
End Class
