' Builds a plain-text report of chosen history entries and opens it. OpenReport passes the
' selection to CreateReport, which adds one block per entry through AddRepText. The text is then
' written to a randomly named .txt file in the temp folder, and the path is handed to
' Process.Start. The full entry list goes along only so that SearchEntryEncoder can resolve the
' entries a result comparison refers to. A failure inside one entry's block is reported and only
' that block is skipped, while any other failure is shown in a message box and reported.
Imports WPFCommon

Namespace History
    Public Class Report
        ''' <summary>
        ''' Any exception raised while building the text, writing the file or starting it is caught
        ''' here. It is shown to the user with its message and sent to error reporting, so callers
        ''' never receive it.
        ''' </summary>
        Public Shared Sub OpenReport(ByVal selEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel),
                                     ByVal allEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel))

            Try
                Dim txt = CreateReport(selEty, allEty)
                Dim fName = SaveReportFile(txt)
                System.Diagnostics.Process.Start(fName)
            Catch ex As Exception
                MsgBox(ex.Message)
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try

        End Sub

        Private Shared Function SaveReportFile(ByVal txt As String) As String
            ' GetRandomFileName already carries a random extension, so the path ends like
            ' name.ext.txt, and the final extension is always .txt.
            Dim fName = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName + ".txt")
            IO.File.WriteAllText(fName, txt)
            Return fName
        End Function

        ''' <summary>
        ''' An empty selection gives an empty string. Entries appear in the selection collection's
        ''' order, which is not re-sorted by Idx.
        ''' </summary>
        Public Shared Function CreateReport(ByVal selEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel),
                                             ByVal allEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel)) As String

            Dim repStr = ""
            For Each etyView In selEty
                AddRepText(repStr, etyView, allEty)
            Next
            Return repStr
        End Function

        
        ''' <summary>
        ''' The whole block is built in a local string and appended to repStr only at the end. If an
        ''' exception occurs part-way, for example from a localisation lookup or the encoder, repStr
        ''' is left unchanged and only this entry is dropped after being reported.
        ''' </summary>
        Private Shared Sub AddRepText(ByRef repStr As String, ByVal ety As HistoryEntryViewModel, ByVal allEty As ThreadsafeObservableCollection(Of HistoryEntryViewModel))

            Dim sEntryText As String = ""

            Try
                sEntryText = sEntryText & ety.Idx.ToString & " "

                ' Picks a header label per type. The Replace calls reshape the localised wording
                ' and have no effect when the text lacks the searched substring. A type not listed
                ' gets no label, only its index and the line break.
                If ety.Type = VelneZa.History.Entry.EntryType.CitationSearch Then
                    sEntryText = sEntryText & GetLng(978) & ":"
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.Search Then
                    sEntryText = sEntryText & GetLng(305).Replace("Suchen", "Suche") & ":"
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.PatNumSearch Then
                    sEntryText = sEntryText & GetLng(2293).Replace(" Nummer", "nummer").Replace(":", "") & ":"
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.ResultCompare Then
                    sEntryText = sEntryText & GetLng(2379).Replace(":", "") & ":"
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.MultipleResultCompare Then
                    sEntryText = sEntryText & GetLng(2379).Replace(":", "") & ":"
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.ResultSet Then
                    sEntryText = sEntryText & GetLng(1646).Replace(":", "") & ":"
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.CleverSearch Then
                    sEntryText = sEntryText & GetLng(2742) & ":"
                End If

                sEntryText = sEntryText & Environment.NewLine


                ' CrTime already contains a CRLF between date and time, so only the date line
                ' receives the two-space indent.
                sEntryText = sEntryText & StrDup(2, Convert.ToChar(32)) & ety.CrTime.ToString()

                sEntryText = sEntryText & Environment.NewLine
                sEntryText = sEntryText & Environment.NewLine

                ' A changed Text takes priority over the stored condition for every type.
                ' Otherwise result lists show only their fixed type label, plain searches show the
                ' search report without indentation, and all other types go through GetText.
                If ety.TextChanged Then
                    sEntryText = sEntryText & ety.Text.Trim


                ElseIf ety.Type = VelneZa.History.Entry.EntryType.ResultSet Then
                    sEntryText = sEntryText & StrDup(4, Convert.ToChar(32)) & ety.GetEntryName
                ElseIf ety.Type = VelneZa.History.Entry.EntryType.Search Then
                    Dim strCond = SearchEntryEncoder.GetSearchString(ety.Cond)
                    sEntryText += strCond.Trim
                Else
                    ' Inserting four spaces after every LF indents continuation lines to match the
                    ' prefix on the first line. Trim then strips the ends, and an empty result
                    ' adds nothing to the block.
                    Dim sTxt As String = SearchEntryEncoder.GetText(ety, allEty).Replace(vbLf, vbLf & StrDup(4, Convert.ToChar(32))).Trim
                    If sTxt.Trim.Length > 0 Then
                        sEntryText = sEntryText & StrDup(4, Convert.ToChar(32)) & sTxt
                    End If
                End If

                sEntryText = sEntryText & Environment.NewLine
                sEntryText = sEntryText & Environment.NewLine
                sEntryText = sEntryText & StrDup(4, Convert.ToChar(32))
                ' The counts arrive already formatted as strings from the view model and are
                ' interleaved with localised words on one indented line.
                sEntryText = sEntryText & GetLng(842) & ": " & ety.DocCnt & " " & GetLng(56) & " " & ety.MemCnt & " " & GetLng(7080) & " " &
                                          ety.FamCnt & " " & GetLng(7081)

                sEntryText = sEntryText & Environment.NewLine
                sEntryText = sEntryText & "------------------"
                sEntryText = sEntryText & Environment.NewLine
                sEntryText = sEntryText & Environment.NewLine

                repStr = repStr & sEntryText

            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Passes the id unchanged to the localisation database so the label lookups above stay
        ''' short.
        ''' </summary>
        Private Shared Function GetLng(ByVal id As Int64) As String
            Return LngSelect.LocalisationDb.GetLng(id)
        End Function

        ''' <summary>
        ''' Always returns an object. Empty input, a Nothing result from parsing, or any exception
        ''' all fall back to a new empty search object; a Nothing xml also lands here, because
        ''' reading its Length throws.
        ''' </summary>
        Private Shared Function GetSearchObject(ByVal xml As String) As IxsaLix.Types.Search.Object
            Try
                If xml.Length > 0 Then
                    Dim so = SearchEntryEncoder.SearchObjectFromXml(xml)
                    If so Is Nothing Then
                        Return New IxsaLix.Types.Search.Object
                    Else
                        Return so
                    End If
                Else
                    Return New IxsaLix.Types.Search.Object
                End If
            Catch
                Return New IxsaLix.Types.Search.Object
            End Try
        End Function

    End Class

End Namespace
