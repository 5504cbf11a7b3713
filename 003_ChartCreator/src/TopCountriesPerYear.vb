Imports VelneZa
Imports VelneZa.Analyse

''' <summary>
''' The top countries of a result table per year: asks the server for the counts of its top
''' countries in each year of the period and charts all of them through CountriesPerYearAnalise.
''' A click on a column comes back as ccPerYear.
''' </summary>
Public Class TopCountriesPerYear
    Private WithEvents _ccPerYear As New CountriesPerYearAnalise

    Public Event ccPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub Start(ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean,
                     ByVal dteType As AnalyseDate, ByVal memLst As Integer(), ByVal svrTabId As Long)
        Dim xml As String = ""
        If Not getAnlFromServer(xml, startYear, endYear, anlType, isMemberbased, dteType, memLst, svrTabId) Then
            Dim msg As New Common.Forms.DialogBox
            msg.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        ' Every year of the reply lists the same countries; all of them are charted, by name.
        Dim ccNames As New List(Of String)
        Dim doc As New System.Xml.XmlDocument
        doc.LoadXml(xml)
        Dim firstYear As System.Xml.XmlNode = doc.SelectSingleNode("RN/years")
        If firstYear IsNot Nothing Then
            For Each row As System.Xml.XmlNode In firstYear.ChildNodes
                For Each cc As INavOptions.SIPConst.CountryCode In INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
                    If cc.CcId = CLng(row.FirstChild.InnerText) Then ccNames.Add(cc.Text)
                Next
            Next
        End If
        If ccNames.Count = 0 Then
            Dim msg As New Common.Forms.DialogBox
            msg.ShowError("No countries found")
            Exit Sub
        End If

        _ccPerYear.start(xml, startYear, endYear, ccNames, anlType, isMemberbased, dteType, svrTabId)
    End Sub

    ''' <summary>
    ''' Process GETTOPCOUNTRYS with useYears: the reply holds one "years" table a year from
    ''' startYear to endYear, each with a row (country id, count) for every top country.
    ''' </summary>
    Private Function getAnlFromServer(ByRef xml As String, ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As CountryAnalise,
                                      ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal memLst As Integer(), ByVal svrTabId As Long) As Boolean
        Dim req As New Common.Data.XML.Manager
        req.AddTable("par")
        req.AddNew()
        req.ValNum("svrtabid") = svrTabId
        If anlType = CountryAnalise.Countrys Then
            req.ValNum("actionId") = 3
        ElseIf anlType = CountryAnalise.PrioCountrys Then
            req.ValNum("actionId") = 4
        ElseIf anlType = CountryAnalise.NamedCountrys Then
            req.ValNum("actionId") = 5
        End If
        req.ValBool("memBased") = isMemberbased
        req.ValBool("useYears") = True
        req.ValNum("startYear") = startYear
        req.ValNum("endYear") = endYear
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

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.GETTOPCOUNTRYS, req.Source, xml, 0, False, False) AndAlso xml <> ""
    End Function

    Private Sub ccYearSearch(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long) Handles _ccPerYear.ccPerYear
        RaiseEvent ccPerYear(ccId, year, svrTabId)
    End Sub

    ''' <summary>
    ''' Nothing stays open here: each chart is a window of its own that the user closes.
    ''' </summary>
    Public Sub dispose()
    End Sub
End Class
