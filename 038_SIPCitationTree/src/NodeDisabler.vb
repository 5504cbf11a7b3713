''' <summary>
''' Sets and clears flags on the backward and forward citation lists of the TreeBuilder given to the
''' constructor, with one flag family each for assignee, country, status, year and rs. The assignee
''' and country methods first reset their own family and then mark citations. The status, year and
''' rs methods only set flags, so the matching enable method must run first to drop an earlier
''' choice. compareAssAndCC folds the country, status, year and rs flags back onto an assignee list.
''' </summary>
Public Class NodeDisabler
    Dim builder As TreeBuilder
    Public Sub New(ByVal tb As TreeBuilder)
        builder = tb
    End Sub
    ''' <summary>
    ''' First clears every assignee flag, then marks each citation whose ass equals any string in
    ''' lst; an empty lst leaves everything cleared. The diagram is then rebuilt through a newly
    ''' created TreeBuilder instead of the builder field.
    ''' </summary>
    Public Sub disableByAssignees(ByVal diag As MindFusion.Diagramming.Diagram, ByVal lst As List(Of String))
        Dim tb As New TreeBuilder
        enableAllAssignees() ' Funktion setzt evtl. vorhandene disabled Assignees wieder zurück.
        If lst.Count > 0 Then
            For Each aE As String In lst
                For Each bC As BackwardCitations In builder.backwardCit
                    If bC.ass = aE Then bC.disableAssignee = True
                Next
                For Each fC As ForwardCitations In builder.forwardCit
                    If fC.ass = aE Then fC.disableAssignee = True
                Next
            Next

        End If
        tb.recreateDiagAfterFilters(diag)
    End Sub
    ''' <summary>
    ''' Does the same marking as disableByAssignees, but it is driven by the disabled flags in
    ''' builder.assigneeList and does not rebuild the diagram. Example: with A disabled and B
    ''' enabled, only citations whose ass is A get disableAssignee.
    ''' </summary>
    Public Sub disableByAss()
        enableAllAssignees()
        For Each ass As Assignees In builder.assigneeList
            If ass.disabled Then
                For Each bC As BackwardCitations In builder.backwardCit
                    If bC.ass = ass.Name Then bC.disableAssignee = True
                Next
                For Each fC As ForwardCitations In builder.forwardCit
                    If fC.ass = ass.Name Then fC.disableAssignee = True
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Marks every citation whose cc appears in builder.ccFilterLst, so that list names the
    ''' countries to mark, not the ones to keep; all country flags are reset first.
    ''' </summary>
    Public Sub disableByCountrys()
        Dim bc As BackwardCitations
        Dim cc As String
        Dim fc As ForwardCitations
        Dim tb As New TreeBuilder
        enableAllCountrys()
        For Each cc In builder.ccFilterLst
            For Each bc In builder.backwardCit
                If bc.cc = cc Then bc.disableCountry = True
            Next
            For Each fc In builder.forwardCit
                If fc.cc = cc Then fc.disableCountry = True
            Next
        Next
    End Sub
    Public Sub enableAllCountrys()
        For Each bC As BackwardCitations In builder.backwardCit
            bC.disableCountry = False
        Next
        For Each fc As ForwardCitations In builder.forwardCit
            fc.disableCountry = False
        Next
    End Sub
    Public Sub enableAllAssignees()
        For Each bC As BackwardCitations In builder.backwardCit
            bC.disableAssignee = False
        Next
        For Each fc As ForwardCitations In builder.forwardCit
            fc.disableAssignee = False
        Next
    End Sub
    ''' <summary>
    ''' Returns the distinct ass values of citations whose assignee flag is clear, backward
    ''' citations first and then forward, in first-seen order. The other four flags are ignored
    ''' here.
    ''' </summary>
    Public Function getFilteredAssignees() As List(Of String)
        Dim ret As New List(Of String)

        For Each bC As BackwardCitations In builder.backwardCit
            If bC.disableAssignee = False Then
                If Not ret.Contains(bC.ass) Then ret.Add(bC.ass)
            End If
        Next
        For Each fc As ForwardCitations In builder.forwardCit
            If fc.disableAssignee = False Then
                If Not ret.Contains(fc.ass) Then ret.Add(fc.ass)
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' The first two loops set disabled to True if any matching citation carries a country, status,
    ''' year or rs flag. The last two loops set it back to False if any matching citation carries
    ''' none of them. An assignee therefore stays disabled only when every one of its citations has
    ''' at least one flag; one with no matching citation keeps its incoming value. Example: X has
    ''' one citation with disableYear and one with no flags, which gives True, then False, so X ends
    ''' enabled.
    ''' </summary>
    Public Sub compareAssAndCC(ByRef lst As List(Of Assignees))
        For Each ass As Assignees In lst
            For Each bC As BackwardCitations In builder.backwardCit
                If ass.Name = bC.ass Then
                    If bC.disableCountry = True Or bC.disableStatus = True Or bC.disableYear = True Or bC.disableRs = True Then ass.disabled = True
                End If
            Next
            For Each fC As ForwardCitations In builder.forwardCit
                If ass.Name = fC.ass Then
                    If fC.disableCountry = True Or fC.disableStatus = True Or fC.disableYear = True Or fC.disableRs = True Then ass.disabled = True
                End If
            Next
            For Each bC As BackwardCitations In builder.backwardCit
                If ass.Name = bC.ass Then
                    If bC.disableCountry = False And bC.disableStatus = False And bC.disableYear = False And bC.disableRs = False Then ass.disabled = False
                End If
            Next
            For Each fC As ForwardCitations In builder.forwardCit
                If ass.Name = fC.ass Then
                    If fC.disableCountry = False And fC.disableStatus = False And fC.disableYear = False And fC.disableRs = False Then ass.disabled = False
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' The status methods compare against fixed codes: 8 here, 0 in disableUnread and 24 in
    ''' disableNotRel. No other status value is marked by them, and enableAllStati clears the whole
    ''' family.
    ''' </summary>
    Public Sub disableRead()
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.status = 8 Then bC.disableStatus = True
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.status = 8 Then fC.disableStatus = True
        Next
    End Sub
    Public Sub disableUnread()
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.status = 0 Then bC.disableStatus = True
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.status = 0 Then fC.disableStatus = True
        Next
    End Sub
    Public Sub disableNotRel()
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.status = 24 Then bC.disableStatus = True
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.status = 24 Then fC.disableStatus = True
        Next
    End Sub
    Public Sub enableAllStati()
        For Each bC As BackwardCitations In builder.backwardCit
            bC.disableStatus = False
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            fC.disableStatus = False
        Next
    End Sub
    ''' <summary>
    ''' The comparison is strict, so startyear itself is kept; a citation filed in 2005 stays
    ''' unmarked with startyear 2005, and disableByEndYear is inclusive the same way. Both only set
    ''' disableYear, so narrowing the range works but widening it needs enableAllYears first.
    ''' </summary>
    Public Sub disableByStartYear(ByVal startyear As Integer)
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.filed.Year < startyear Then bC.disableYear = True
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.filed.Year < startyear Then fC.disableYear = True
        Next
    End Sub
    Public Sub disableByEndYear(ByVal endyear As Integer)
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.filed.Year > endyear Then bC.disableYear = True
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.filed.Year > endyear Then fC.disableYear = True
        Next
    End Sub
    ''' <summary>
    ''' Each rs method marks a fixed set of codes: 1 or 2 here, 3 or 4, 7 or 16, 5 or 8, and 6
    ''' alone. Codes outside these sets are never marked, and EnableAllRs clears every rs flag.
    ''' </summary>
    Public Sub disablePublished()
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.rs = 1 Or fC.rs = 2 Then fC.disableRs = True
        Next
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.rs = 1 Or bC.rs = 2 Then bC.disableRs = True
        Next
    End Sub
    Public Sub disableGranted()
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.rs = 3 Or fC.rs = 4 Then fC.disableRs = True
        Next
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.rs = 3 Or bC.rs = 4 Then bC.disableRs = True
        Next
    End Sub
    Public Sub disableUtility()
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.rs = 7 Or fC.rs = 16 Then fC.disableRs = True
        Next
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.rs = 7 Or bC.rs = 16 Then bC.disableRs = True
        Next
    End Sub
    Public Sub disableDead()
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.rs = 5 Or fC.rs = 8 Then fC.disableRs = True
        Next
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.rs = 5 Or bC.rs = 8 Then bC.disableRs = True
        Next
    End Sub
    Public Sub disableNotSpecified()
        For Each fC As ForwardCitations In builder.forwardCit
            If fC.rs = 6 Then fC.disableRs = True
        Next
        For Each bC As BackwardCitations In builder.backwardCit
            If bC.rs = 6 Then bC.disableRs = True
        Next
    End Sub
    Public Sub EnableAllRs()
        For Each fC As ForwardCitations In builder.forwardCit
            fC.disableRs = False
        Next
        For Each bC As BackwardCitations In builder.backwardCit
            bC.disableRs = False
        Next
    End Sub
    Public Sub enableAllYears()
        For Each bC As BackwardCitations In builder.backwardCit
            bC.disableYear = False
        Next
        For Each fC As ForwardCitations In builder.forwardCit
            fC.disableYear = False
        Next

    End Sub
End Class
