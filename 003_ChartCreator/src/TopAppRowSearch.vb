''' <summary>
''' The name search of the top-applicant lists: selects the first row whose name (column 2)
''' starts with the typed text.
''' </summary>
Friend Module TopAppRowSearch
    Sub SelectFirstStartingWith(ByVal lst As Common.Controls.SipExtendedView, ByVal txt As String)
        If txt = "" OrElse lst.Columns.Count < 3 Then Return
        For Each row As Common.Controls.SipViewRow In lst.Rows
            If CStr(row.Cells(2).Value).StartsWith(txt, StringComparison.OrdinalIgnoreCase) Then
                lst.ClearSelection()
                row.Selected = True
                lst.FirstDisplayedScrollingRowIndex = row.Index
                Return
            End If
        Next
    End Sub
End Module
