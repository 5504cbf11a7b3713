Imports VelneZa.Analyse
Imports Common.Data.XML
Imports System.Xml

Namespace SpecificClasses.Analyse
    ''' <summary>
    ''' Asks the server for the top segments of a senders table and turns the reply into analyse
    ''' entries.
    ''' </summary>
    Public Class ServerTopSegments

        ''' <summary>
        ''' Gets the segments identified by the given id from the senders table.
        ''' </summary>
        ''' <param name="segmentId">The segment's id according to the senders table.</param>
        ''' <param name="startYear">The start year.</param>
        ''' <param name="endYear">The end year.</param>
        ''' <param name="withoutYears">Makes the query use the senders tables without years.</param>
        ''' <param name="segments">Reference to the list for the segments.</param>
        ''' <returns>True when successful, else false.</returns>
        Public Function GetTopSegments(ByVal segmentId As Long, ByVal startYear As Long,
                                       ByVal endYear As Long, ByVal withoutYears As Boolean,
                                       ByVal dateType As AnalyseDate, ByRef segments As List(Of AnalyseEntry)) As Boolean

            ' creates an xml string from the parameters
            Dim xml As String = CreateTopSegmentsXml(segmentId, startYear, endYear, withoutYears, dateType)

            ' execute the process on the iNavServer
            Dim res As String = ""
            ' On failure, segments is left as the caller passed it.
            If (
                SimpleInterface.ExecuteProcess((ServerObject.Type.GETTOPSEGMENTS), xml, res, 0, False, False) = False) Then

                ' return false, process was not successful
                Return False
            End If

            ' The parser must match the useSimple flag sent in the request. The reply without
            ' years is read by element position, and the reply with years is read row by row.
            If (True = withoutYears) Then
                ' parse the xml string without years
                segments = ParseXmlWithoutYears(res)
            Else
                ' parse the xml string with years
                segments = ParseXmlWithYears(res)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Creates an xml string to gather top segments from the senders table.
        ''' </summary>
        ''' <param name="segmentId">The segment's id according to the senders table.</param>
        ''' <param name="startYear">The start year.</param>
        ''' <param name="endYear">The end year.</param>
        ''' <param name="withoutYears">Makes the query use the senders tables without years.</param>
        ''' <returns>The xml string.</returns>
        Private Function CreateTopSegmentsXml(ByVal segmentId As Long, ByVal startYear As Long,
                                              ByVal endYear As Long, ByVal withoutYears As Boolean,
                                              ByVal dateType As AnalyseDate) As String

            ' The "par" row carries the segment id. The "segAnl" row carries the year range and
            ' the useSimple flag.
            Dim mng As Manager = New Manager

            ' add segment id
            mng.AddTable("par")
            mng.AddNew()
            mng.ValNum("segmentId") = segmentId

            ' add start and end year
            mng.AddTable("segAnl")
            mng.AddNew()
            mng.ValNum("startYear") = startYear
            mng.ValNum("endYear") = endYear

            ' determines on which sender's result entries the query is performed
            mng.ValBool("useSimple") = withoutYears

            ' With NOTSET, no date setting is written to the request.
            If dateType <> AnalyseDate.NOTSET Then
                AnalyseTools.SetXmlDate(mng, dateType)
            End If

            Return mng.Source
        End Function

        ''' <summary>
        ''' Parses the xml string and returns the results in as list of analyse entries with years.
        ''' </summary>
        ''' <param name="xml">The xml string of the results.</param>
        ''' <returns>The list of analyse entries.</returns>
        Private Function ParseXmlWithYears(ByVal xml As String) As List(Of AnalyseEntry)

            ' create xml manager for parsing
            Dim mng As Manager = New Manager(xml)

            ' The reply has one row per segment and year. Rows are grouped by sgtId, for example
            ' (5, 2019, 10) and (5, 2020, 7) give a single entry with id 5 and two year entries.
            ' The name is taken from the first row of each id.
            Dim entries As Dictionary(Of Long, AnalyseEntry) = New Dictionary(Of Long, AnalyseEntry)

            If mng.SetTable("topSegm") Then

                While mng.[Next]()

                    If entries.ContainsKey(mng.ValNum("sgtId")) Then
                        ' add year entry to analyse entry
                        Dim yearEntry As AnalyseEntry.YearEntry = New AnalyseEntry.YearEntry()
                        yearEntry.Year = mng.ValNum("year")
                        yearEntry.Count = mng.ValNum("famCnt")
                        entries(mng.ValNum("sgtId")).Years.Add(yearEntry)
                    Else
                        ' add new fresh analyse entry
                        Dim analyseEntry As AnalyseEntry = New AnalyseEntry()

                        ' add segment id and name
                        analyseEntry.Id = mng.ValNum("sgtId")
                        analyseEntry.Name = mng.ValStr("sgtNme")

                        ' add year and result count
                        Dim yearEntry As AnalyseEntry.YearEntry = New AnalyseEntry.YearEntry()
                        yearEntry.Year = mng.ValNum("year")
                        yearEntry.Count = mng.ValNum("famCnt")
                        analyseEntry.Years.Add(yearEntry)

                        entries.Add(analyseEntry.Id, analyseEntry)
                    End If
                End While
            End If

            ' The list follows the Dictionary's value enumeration, whose order the Dictionary does
            ' not guarantee.
            Return New List(Of AnalyseEntry)(entries.Values)
        End Function

        ''' <summary>
        ''' Parses the xml string and returns the results in as list of analyse entries without years.
        ''' </summary>
        ''' <param name="xml">The xml string of the results.</param>
        ''' <returns>The list of analyse entries.</returns>
        Private Function ParseXmlWithoutYears(ByVal xml As String) As List(Of AnalyseEntry)

            Dim entries As List(Of AnalyseEntry) = New List(Of AnalyseEntry)

            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml(xml)

            ' The root element must be "RN". Otherwise root is Nothing and the loop throws.
            Dim root As XmlElement = doc.SelectSingleNode("RN")
            For Each node As XmlNode In root

                If node.Name = "topSegm" Then

                    ' Children are read by position, not by name: 0 name, 1 id, 2 count, 3 dead, 4
                    ' published, 5 granted, 6 utility model. A segment with fewer than seven
                    ' children makes ChildNodes return Nothing and throws.
                    For Each segment As XmlNode In node

                        Dim entry As AnalyseLegalStatusEntry = New AnalyseLegalStatusEntry()
                        entry.Name = segment.FirstChild.InnerText
                        entry.Id = segment.ChildNodes(1).InnerText
                        entry.Count = segment.ChildNodes(2).InnerText
                        entry.DeadCount = segment.ChildNodes(3).InnerText
                        entry.PublishedCount = segment.ChildNodes(4).InnerText
                        entry.GrantedCount = segment.ChildNodes(5).InnerText
                        entry.UtilityModelCount = segment.ChildNodes(6).InnerText

                        entries.Add(entry)
                    Next
                End If
            Next

            Return entries
        End Function

    End Class
End Namespace
