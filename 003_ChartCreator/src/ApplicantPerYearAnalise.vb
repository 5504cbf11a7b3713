' Parses an XML result into one AnalyseEntry per top-level element, each with its per-year counts,
' and hands the list to a ChartCreator to draw an applicants-per-year chart. The chart's
' appPerYear event is re-raised to the caller unchanged. lst is a field cleared at each start
' call, so every call replaces the previous data.
Imports System.Xml
Imports VelneZa.Analyse
Public Class ApplicantPerYearAnalise
    Dim lst As New List(Of AnalyseEntry)


    Private WithEvents crtr As New ChartCreator
    Public Event appPerYear(ByVal atId As Long, ByVal year As Short, ByVal svrTabId As Long)

    Public Sub start(ByVal svrTabId As Long, ByVal xml As String, ByVal isMemberbased As Boolean, ByVal cummulated As Boolean, ByVal dteType As AnalyseDate)
        lst.Clear()

        readXML(xml)

        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        crtr.CreateAppPerYearChart(svrTabId, lst, isMemberbased, cummulated, dteType)
    End Sub


    Private Sub readXML(ByVal XML As String)
        Dim i As Integer

        Dim doc As New XmlDocument
        doc.LoadXml(XML)

        Dim xEle As XmlElement = CType(doc.SelectSingleNode("RN"), XmlElement)

        For Each ct As XmlNode In xEle
            Dim anl As New AnalyseEntry
            For Each xtxt As XmlNode In ct
                Dim yrEntry As New AnalyseEntry.YearEntry
                ' Each grandchild is read by position: child 2 gives the year and child 3 the
                ' count, converted from text on assignment.
                yrEntry.Year = xtxt.ChildNodes(2).InnerText
                yrEntry.Count = xtxt.ChildNodes(3).InnerText
                anl.Years.Add(yrEntry)

                ' Name and Id are rewritten for every year node, so the last year node of the
                ' element decides them. An element with no children yields an entry with no years
                ' and default name and id.
                anl.Name = Common.Data.XML.EntityConverter.Convert(xtxt.ChildNodes(0).InnerText, True)
                anl.Id = xtxt.ChildNodes(1).InnerText

            Next
            lst.Add(anl)
        Next

    End Sub

    Private Sub appPerYearSearch(ByVal atId As Long, ByVal year As Short, ByVal svrtabid As Long) Handles crtr.appPerYear
        RaiseEvent appPerYear(atId, year, svrtabid)
    End Sub
End Class
