' Turns an XML result of evaluations into AnalyseEntry items and asks a ChartCreator for either a
' per-year chart or a pie chart, depending on yearChart. Both readers take the "topEv" elements
' under "RN" and merge nodes that share a name into one entry. The year reader adds one YearEntry
' per node, while the pie reader sums the counts. lst is replaced at each Start call, so readers
' begin with an empty list, and the chart's two search events are re-raised unchanged.
Imports VelneZa.Analyse
Imports System.Xml
Imports IxsaLix.Log
Public Class EvaluationAnalise
    Dim lst As New List(Of AnalyseEntry)

    Private WithEvents crtr As New ChartCreator

    Public Event evalSearch(ByVal eval As String, ByVal svrTabId As Long)
    Public Event evalPerYearSearch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long)


    Public Sub Start(ByVal xml As String, ByVal yearChart As Boolean, ByVal dteType As AnalyseDate, ByVal svrTabId As Long)
        lst = New List(Of AnalyseEntry)
        If crtr Is Nothing Then
            crtr = New ChartCreator
        End If
        If yearChart = True Then
            readYearXML(xml)
            crtr.CreateEvAnlChartYears(lst, dteType, svrTabId)
        Else
            readXML(xml)
            crtr.CreateEvAnlChartPie(lst, svrTabId)
        End If
    End Sub

    Private Sub readYearXML(ByVal xml As String)
        Dim i As Integer = 0
        Dim tmp As New AnalyseEntry
        Dim found As Boolean = False

        ' Every parenthesis in the whole text is removed before parsing, including those inside
        ' names, so names are compared and shown without them.
        xml = xml.Replace("(", "")
        xml = xml.Replace(")", "")

        Dim doc As New XmlDocument
        doc.LoadXml(xml)

        Dim xEle As XmlElement = CType(doc.SelectSingleNode("RN"), XmlElement)

        For Each ct As XmlNode In xEle
            If ct.Name = "topEv" Then
                For Each xtxt As XmlNode In ct

                    ' Child 2 holds the evaluation name, child 0 the count and child 1 the year.
                    ' The linear search finds an earlier entry with the same name, so all years of
                    ' one evaluation collect in that entry.
                    Dim tName As String = xtxt.ChildNodes(2).InnerText
                    found = False
                    For Each evalEntry As AnalyseEntry In lst
                        If tName = evalEntry.Name Then
                            tmp = evalEntry
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        tmp = New AnalyseEntry
                    End If

                    tmp.Name = xtxt.ChildNodes(2).InnerText


                    Dim xt As New AnalyseEntry.YearEntry

                    xt.Count = xtxt.ChildNodes(0).InnerText
                    xt.Year = xtxt.ChildNodes(1).InnerText


                    tmp.Years.Add(xt)
                    ' Only new entries are appended. A found entry is already in lst and was
                    ' changed in place.
                    If found = False Then lst.Add(tmp)
                Next
            End If
        Next
    End Sub

    Private Sub readXML(ByVal XML As String)
        Dim i As Integer = 0
        Dim tmp As New AnalyseEntry
        Dim found As Boolean = False
        XML = XML.Replace("(", "")
        XML = XML.Replace(")", "")

        Dim doc As New XmlDocument
        doc.LoadXml(XML)

        Dim xEle As XmlElement = CType(doc.SelectSingleNode("RN"), XmlElement)

        For Each ct As XmlNode In xEle
            If ct.Name = "topEv" Then
                For Each xtxt As XmlNode In ct

                    Dim tName As String = xtxt.ChildNodes(2).InnerText
                    found = False
                    For Each evalEntry As AnalyseEntry In lst
                        If tName = evalEntry.Name Then
                            tmp = evalEntry
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        tmp = New AnalyseEntry
                    End If
                    tmp.Name = xtxt.ChildNodes(2).InnerText
                    ' The count text is converted and added, so nodes named A with counts 3 and 4
                    ' give one entry A with Count 7.
                    tmp.Count += xtxt.ChildNodes(0).InnerText

                    If found = False Then lst.Add(tmp)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both handlers pass crtr's events through unchanged, so callers subscribe only to this class.
    ''' </summary>
    Private Sub evalSrch(ByVal eval As String, ByVal svrTabId As Long) Handles crtr.evalSearch
        RaiseEvent evalSearch(eval, svrTabId)
    End Sub

    Private Sub evalPerYearSrch(ByVal eval As String, ByVal year As Short, ByVal svrTabId As Long) Handles crtr.evalPerYearSearch
        RaiseEvent evalPerYearSearch(eval, year, svrTabId)
    End Sub

End Class
