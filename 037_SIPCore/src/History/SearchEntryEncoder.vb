' Turns the XML condition stored with a history entry into readable text. Two GetText overloads
' dispatch on the entry type to one parser per kind: patent number lists, citation searches,
' search objects, result comparisons and similarity searches. Result lists and multiple
' comparisons return the condition string unchanged. Each parser reads its own table through the
' XML Manager, and both GetText overloads turn any exception into an empty string.
' SearchObjectFromXml rebuilds a search object for GetSearchString and for Report.
Imports IxsaLix.Types.Search
Imports Common.Data
Imports Common.Data.XML
Imports WPFCommon

Namespace History
    Public Class SearchEntryEncoder

        ''' <summary>
        ''' Uses the same dispatch as the view-model overload, for callers that hold only a type and
        ''' a condition. Unknown types and any exception both yield an empty string.
        ''' </summary>
        Public Shared Function GetText(ByVal etyType As VelneZa.History.Entry.EntryType,
                                       ByVal allEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel), ByVal cond As String) As String
            Dim str As String = ""
            Try

                If etyType = VelneZa.History.Entry.EntryType.PatNumSearch Then
                    Return GetPatNoString(cond)
                ElseIf etyType = VelneZa.History.Entry.EntryType.CitationSearch Then
                    Return GetCitationString(cond)
                ElseIf etyType = VelneZa.History.Entry.EntryType.Search Then
                    Return GetSearchString(cond)
                ElseIf etyType = VelneZa.History.Entry.EntryType.ResultCompare Then
                    Return GetResultCompare((cond), allEty)
                ElseIf etyType = VelneZa.History.Entry.EntryType.CleverSearch Then
                    Return GetSimilarityString(cond)
                ElseIf etyType = VelneZa.History.Entry.EntryType.ResultSet Then
                    Return (cond)
                ElseIf etyType = VelneZa.History.Entry.EntryType.MultipleResultCompare Then
                    Return (cond)
                Else

                    Return ""
                End If
            Catch
                Return str
            End Try

        End Function

        ''' <summary>
        ''' Reads Type and Cond from the view model. ResultCompare is the only branch that uses
        ''' allEty.
        ''' </summary>
        Public Shared Function GetText(ByVal ety As HistoryEntryViewModel, ByVal allEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel)) As String
            Dim str As String = ""
            Try

                If ety.Type() = VelneZa.History.Entry.EntryType.PatNumSearch Then
                    Return GetPatNoString(ety.Cond)
                ElseIf ety.Type() = VelneZa.History.Entry.EntryType.CitationSearch Then
                    Return GetCitationString(ety.Cond)
                ElseIf ety.Type() = VelneZa.History.Entry.EntryType.Search Then
                    Return GetSearchString(ety.Cond)
                ElseIf ety.Type() = VelneZa.History.Entry.EntryType.ResultCompare Then
                    Return GetResultCompare(ety.Cond(), allEty)
                ElseIf ety.Type() = VelneZa.History.Entry.EntryType.CleverSearch Then
                    Return GetSimilarityString(ety.Cond)
                ElseIf ety.Type() = VelneZa.History.Entry.EntryType.ResultSet Then
                    Return (ety.Cond)
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.MultipleResultCompare Then
                    Return (ety.Cond)
                Else

                    Return ""
                End If
            Catch
                Return str
            End Try

        End Function

        ''' <summary>
        ''' Concatenates the searchstr value of every row in the par table with no separator, then
        ''' trims the result. Invalid XML or no rows gives an empty string. For example, rows " a"
        ''' and "b " give "ab".
        ''' </summary>
        Public Shared Function GetSimilarityString(ByVal cond As String) As String

            Dim xmlMan As New Common.Data.XML.Manager(cond)
            Dim str As String = ""
            If Not xmlMan.IsValid Then
                Return str
            End If

            xmlMan.SetTable("par")

            While xmlMan.Next
                str = str & xmlMan.ValStr("searchstr")
            End While

            Return str.Trim

        End Function

        ''' <summary>
        ''' Reads the two compared entry numbers and the operator from the info table. Invalid XML,
        ''' a missing table or a missing row leaves both numbers at 0 and the operator at "and".
        ''' </summary>
        Public Shared Function GetResultCompare(ByVal xmlStr As String, ByVal allEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel)) As String

            Dim xmlMan As New Common.Data.XML.Manager(xmlStr)
            Dim lRes1 As Int64 = 0
            Dim lRes2 As Int64 = 0
            Dim strComp = "and"
            Dim lRes1Idx As Int64 = 0
            Dim lRes2idx As Int64 = 0

            If (xmlMan.IsValid AndAlso xmlMan.SetTable("info") AndAlso xmlMan.Next()) Then
                lRes1 = xmlMan.ValNum("svrTab1")
                lRes2 = xmlMan.ValNum("svrTab2")
                strComp = xmlMan.ValStr("compare")
                ' Substring(1) drops the first character, and Substring(0, Length - 2) on the
                ' original length drops the last, so "[or]" becomes "or" and later prints as OR. A
                ' value shorter than two characters throws, which GetText's Catch turns into an
                ' empty string.
                strComp = strComp.Substring(1).Substring(0, strComp.Length - 2)
            End If

            ' A printed number equals the stored svrTab value only when some entry in allEty has
            ' that Idx; otherwise it stays 0. Because of the ElseIf, when both values are equal
            ' only the first is filled and the second prints 0.
            For Each ety In allEty
                If ety.Idx = lRes1 Then
                    lRes1Idx = ety.Idx
                ElseIf ety.Idx = lRes2 Then
                    lRes2idx = ety.Idx
                End If
            Next

            Return LngSelect.LocalisationDb.GetLng(842) & " No. " & lRes1Idx.ToString & " " & strComp.ToUpper & " " & LngSelect.LocalisationDb.GetLng(842) & " No. " & lRes2idx.ToString
        End Function

        ''' <summary>
        ''' A Nothing result from parsing gives an empty string. Exceptions from parsing or from
        ''' creating the report are not caught here, so they pass to the caller.
        ''' </summary>
        Public Shared Function GetSearchString(ByVal cond As String) As String
            Dim so = SearchObjectFromXml(cond)
            If so Is Nothing Then
                Return ""
            Else
                Return Glob.SearchArea.CreateSearchReport(so)
            End If
        End Function

        ''' <summary>
        ''' Reads the val attribute of the document's first child node, which must be an element
        ''' carrying val. Otherwise, or on malformed XML, the error is reported and an empty string
        ''' is returned.
        ''' </summary>
        Public Shared Function GetTypeFromXML(ByVal inXML As String) As String
            Dim typ As String = ""
            Try
                Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument()
                xml.LoadXml(inXML)
                typ = xml.FirstChild.Attributes.ItemOf("val").Value
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                typ = ""
            End Try

            Return typ

        End Function

        ''' <summary>
        ''' Reads one row of the Par table; if there is no row, every flag stays False and selmask
        ''' stays 0, so the result is an empty string. The non-short-circuit And calls Next even
        ''' when SetTable fails. Output order is the patent list, then the citing and cited levels,
        ''' then the sel and fam lines, then the selmask bullets.
        ''' </summary>
        Public Shared Function GetCitationString(ByVal cond As String) As String
            Dim str As String = ""
            Dim xml As Common.Data.XML.Manager = New Common.Data.XML.Manager(cond)
            Dim bCites As Boolean = False
            Dim bCited As Boolean = False
            Dim bFAM As Boolean = False
            Dim bSEL As Boolean = False
            Dim lSelMask As Int64 = 0
            Dim lCitegen As Int64 = 1
            Dim lCitedgen As Int64 = 1
            Dim strPatList = ""

            If ((xml.SetTable("Par") And xml.Next())) Then
                lCitegen = xml.ValNum("ordrCitation")
                lCitedgen = xml.ValNum("ordrCited")
                lSelMask = xml.ValNum("selmask")
                bCites = xml.ValBool("cition")
                bCited = xml.ValBool("cited")
                bFAM = xml.ValBool("fam")
                bSEL = xml.ValBool("sel")
                strPatList = xml.ValStr("patList")
            End If

            If (strPatList.Trim.Length > 0) Then
                str = str & LngSelect.LocalisationDb.GetLng(1220) & ": " & strPatList & vbCrLf & vbCrLf
            End If

            If (bCites) Then
                str = str & LngSelect.LocalisationDb.GetLng(976) & ": " & "Level " & lCitegen.ToString & vbCrLf
            End If

            If (bCited) Then
                str = str & LngSelect.LocalisationDb.GetLng(2136) & ": " & "Level " & lCitedgen.ToString & vbCrLf
            End If

            ' A blank line closes each group only when that group printed at least one line.
            If (bCites Or bCited) Then
                str = str & vbCrLf
            End If


            If bSEL Then
                str = str & LngSelect.LocalisationDb.GetLng(977) & vbCrLf
            End If

            If bFAM Then
                str = str & LngSelect.LocalisationDb.GetLng(159) & vbCrLf
            End If

            If (bSEL Or bFAM) Then
                str = str & vbCrLf
            End If

            ' Each of the five low bits of selmask adds one bullet line, in bit order, and higher
            ' bits are ignored. For example, selmask 5 (1 + 4) yields the first and third bullets.
            If ((lSelMask And 1) = 1) Then
                str = str & "- " & LngSelect.LocalisationDb.GetLng(979) & vbCrLf
            End If

            If ((lSelMask And 2) = 2) Then
                str = str & "- " & LngSelect.LocalisationDb.GetLng(980) & vbCrLf
            End If

            If ((lSelMask And 4) = 4) Then
                str = str & "- " & LngSelect.LocalisationDb.GetLng(981) & vbCrLf
            End If

            If ((lSelMask And 8) = 8) Then
                str = str & "- " & LngSelect.LocalisationDb.GetLng(982) & vbCrLf
            End If

            If ((lSelMask And 16) = 16) Then
                str = str & "- " & LngSelect.LocalisationDb.GetLng(983) & vbCrLf
            End If
            Return str
        End Function

        ''' <summary>
        ''' Lists up to nine rows of the patlist table as "cc dn kd" lines. A tenth row appends
        ''' "..." and stops the loop, so 12 rows give nine lines followed by "...". With nine or
        ''' fewer rows, Trim removes the trailing newline, and any exception returns an empty
        ''' string.
        ''' </summary>
        Public Shared Function GetPatNoString(ByVal cond As String) As String
            Try
                Dim str As String = ""
                Dim xmlMan = New Common.Data.XML.Manager(cond)
                Dim lCnt As Int64 = 0
                If Not xmlMan.IsValid Then
                    Return str
                End If

                If xmlMan.SetTable("patlist") Then
                    While xmlMan.Next
                        lCnt = lCnt + 1

                        If lCnt > 9 Then
                            str = str & "..."
                            Exit While
                        Else
                            str = str & xmlMan.ValStr("cc") & " " & xmlMan.ValStr("dn") & " " & xmlMan.ValStr("kd") & Environment.NewLine
                        End If

                    End While
                End If


                Return str.Trim
            Catch ex As Exception
                Return ""
            End Try

        End Function

        Public Shared Function SearchObjectFromXml(ByVal xml As String) As IxsaLix.Types.Search.Object
            ' Parses with a new SearchManager6 on each call. A successful result is given the
            ' History Pms type before it is returned, and Nothing is returned as is.
            Dim so = New VelneZa.GlobalSearch.SearchManager6().SObjFromXml(xml)
            If Not so Is Nothing Then
                so.Pms = IxsaLix.Types.Search.Object.PmsType.History
            End If
            Return so
        End Function
    End Class
End Namespace
