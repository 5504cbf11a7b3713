' Builds one CountriesPerYearsYear per year from startYear to endYear and fills each from the
' XML's "years" elements. It then resolves country ids to display names, marks the countries
' selected by name, and passes the list to a ChartCreator for a countries-per-year chart. The
' order in start matters: readXML indexes into the pre-built year list, and enableUsed compares
' against names that getCcById sets. The chart's ccPerYear event is re-raised to the caller.
Imports System.Xml
Public Class CountriesPerYearAnalise


    Dim lst As New List(Of VelneZa.Analyse.CountriesPerYearsYear)
    Private WithEvents crtr As New ChartCreator
    Public Event ccPerYear(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub start(ByVal xml As String, ByVal startYear As Integer, ByVal endYear As Integer, _
                ByVal ccSelLst As List(Of String), ByVal anlType As VelneZa.Analyse.CountryAnalise, _
                ByVal isMemberbased As Boolean, ByVal dteType As VelneZa.Analyse.AnalyseDate, _
                ByVal svrTabId As Long)

        lst.Clear()

        ' The range is inclusive: startYear 5 and endYear 7 give three entries, and an endYear
        ' below startYear gives none.
        For i As Integer = startYear To endYear
            Dim ena As New VelneZa.Analyse.CountriesPerYearsYear
            ena.year = i
            lst.Add(ena)
        Next

        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If

        readXML(xml)
        getCcById()
        enableUsed(ccSelLst)
        crtr.CreateCountrysPerYearChart(lst, anlType, isMemberbased, dteType, svrTabId)
    End Sub

    Private Sub readXML(ByVal XML As String)
        Dim i As Integer = 0

        Dim doc As New XmlDocument
        doc.LoadXml(XML)

        Dim xEle As XmlElement = CType(doc.SelectSingleNode("RN"), XmlElement)

        ' The n-th "years" element fills lst(n) by position alone, so more "years" elements than
        ' years in the range throws an out-of-range exception. Elements with other names are
        ' skipped without advancing i.
        For Each ct As XmlNode In xEle
            If ct.Name = "years" Then
                For Each xtxt As XmlNode In ct

                    Dim cc As New VelneZa.Analyse.CountriesPerYearsYear.CountriesPerYearCountry
                    ' Each country node holds its id in the first child and its count in the last
                    ' child.
                    cc.ccId = xtxt.FirstChild.InnerText
                    cc.cnt = xtxt.LastChild.InnerText

                    lst(i).ccLst.Add(cc)
                Next
                i += 1
            End If
        Next
    End Sub

    Private Sub getCcById()
        Dim ccLst As List(Of INavOptions.SIPConst.CountryCode) = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
        ccLst.Sort(New INavOptions.SIPConst.CountryCcComparer)

        ' Every country entry whose id matches a code gets that code's text as its name. Entries
        ' with no matching code keep their name unset, so enableUsed can never mark them.
        For Each cc As INavOptions.SIPConst.CountryCode In ccLst
            For Each yr As VelneZa.Analyse.CountriesPerYearsYear In lst
                For Each ct As VelneZa.Analyse.CountriesPerYearsYear.CountriesPerYearCountry In yr.ccLst
                    If ct.ccId = cc.CcId Then
                        ct.ccNme = cc.Text
                    End If

                Next
            Next
        Next
    End Sub

    Private Sub enableUsed(ByVal ccSelLst As List(Of String))
        For Each name As String In ccSelLst
            For Each yr As VelneZa.Analyse.CountriesPerYearsYear In lst
                For Each ct As VelneZa.Analyse.CountriesPerYearsYear.CountriesPerYearCountry In yr.ccLst
                    ' Exit For leaves only the country loop. Within each year, only the first
                    ' country with that name is marked, but every year is still checked.
                    If ct.ccNme = name Then
                        ct.use = True
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

    Private Sub ccYearSearch(ByVal ccId As Integer, ByVal year As Short, ByVal svrTabId As Long) Handles crtr.ccPerYear
        RaiseEvent ccPerYear(ccId, year, svrTabId)
    End Sub

End Class
