''' <summary>
''' Keeps a document's typed page sections together with the total page count they are measured
''' against. Sections added through AddSection get their ends derived from the next higher start.
''' GetPages expands any selection of sections into one entry per real page, carrying that page's
''' types. CreateNewSections uses this expansion to rebuild the list as contiguous runs, and
''' GetIntArray exports rows in the form the ImageInfo constructor reads.
''' </summary>
Public Class PageSectionList

#Region "Properties"
    Inherits List(Of PageSection)

    Private mPageCount As Integer = 0
#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting the count recomputes every section end, which overwrites any ends that were given
    ''' explicitly.
    ''' </summary>
    Public Property PageCount() As Integer
        Get
            Return Me.mPageCount
        End Get
        Set(ByVal value As Integer)
            Me.mPageCount = value
            Me.UpdateEndOfSecions()
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub AddSections(ByVal posLst() As Integer, ByVal t As PageType)
        For Each pos As Integer In posLst
            Me.AddSection(pos, t)
        Next
    End Sub

    ''' <summary>
    ''' Pages of 0 or less are ignored. Otherwise the new section is added and every end is
    ''' recomputed.
    ''' </summary>
    Public Sub AddSection(ByVal p As Integer, ByVal t As PageType)
        If p > 0 Then
            Me.Add(New PageSection(p, t))
            Me.UpdateEndOfSecions()
        End If
    End Sub

    ''' <summary>
    ''' The loop runs over a copied array, so removing items from the list inside it is allowed.
    ''' </summary>
    Public Sub DeleteSections(ByVal t As PageType)
        For Each section As PageSection In Me.GetSections(t)
            Me.Remove(section)
        Next
    End Sub

    Public Function GetPageCount(ByVal t As PageType) As Integer
        Return Me.GetPages(t).Count
    End Function

    Public Function GetSections(ByVal t As PageType) As PageSection()
        Return Me.GetSectionList(t).ToArray()
    End Function

    Public Function GetSectionList(ByVal t As PageType) As List(Of PageSection)
        Dim lstSections As New List(Of PageSection)
        For Each section As PageSection In Me
            ' Type 0 matches every section, and the result is sorted by start.
            If t = 0 = True Or section.Type = t Then
                lstSections.Add(section)
            End If
        Next
        lstSections.Sort(New PageSectionSorter)
        Return lstSections
    End Function

    Public Function GetSection(ByVal pos As Integer) As PageSection
        For Each section As PageSection In Me
            If section.Contains(pos) Then
                Return section
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the lowest start of the type, or -1 when the type has no section.
    ''' </summary>
    Public Function GetStart(ByVal t As PageType) As Integer
        Dim start As Integer = -1
        For Each section As PageSection In GetSections(t)
            If start = -1 Then
                start = section.Start
            Else
                If section.Start < start Then
                    start = section.Start
                End If
            End If
        Next
        Return start
    End Function

    ''' <summary>
    ''' Each real page appears once, with the distinct types of all sections that cover it, and
    ''' Position is renumbered 1..n. For example, Bib 1-2 and Figure 2-4 give pages 1 to 4, with
    ''' page 2 carrying both Bib and Figure. Sections whose Count is zero add no pages.
    ''' </summary>
    Public Function GetPages(ByVal t As PageType) As PageList
        Dim iSectionList As List(Of PageSection) = GetSectionList(t)
        Dim lstPages As New PageList
        For i As Integer = 0 To iSectionList.Count - 1
            Dim section As PageSection = iSectionList(i)
            For iPos As Integer = 1 To section.Count
                Dim pos As Integer = section.Start + iPos - 1
                Dim page As Page = lstPages.GetFromRealPosition(pos)
                If page Is Nothing Then
                    page = New Page(0, pos)
                    lstPages.Add(page)
                End If
                If page.Types.Contains(section.Type) = False Then
                    page.Types.Add(section.Type)
                End If
            Next
        Next
        For i As Integer = 0 To lstPages.Count - 1
            lstPages(i).Position = i + 1
        Next
        Return lstPages
    End Function

    ''' <summary>
    ''' Each section ends one page before the next higher start, or at PageCount when no start
    ''' follows.
    ''' </summary>
    Private Sub UpdateEndOfSecions()
        For Each section As PageSection In Me
            section.End = Me.GetNextStartPos(section.Start)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the list as contiguous runs per type. Each pass takes the first remaining type of
    ''' the lowest page that still carries one. It removes that type from the following pages until
    ''' it reaches a page that carries types but not this one. Pages without types stay inside the
    ''' run. The loop stops after a pass finds no page that still carries a type.
    ''' </summary>
    Public Sub CreateNewSections()
        ' The expansion is taken before Clear because it is built from the current sections. For
        ' example, pages 1-2 tagged Bib and 3-5 tagged Figure give a Bib 1-2 pass, then a Figure
        ' 3-5 pass.
        Dim pgLst As PageList = Me.GetPages(0)
        Dim newSection As Boolean = True
        Me.Clear()
        While newSection
            Dim pgType As PageType = 0
            Dim start As Page = Nothing
            newSection = False
            For i As Integer = 1 To pgLst.Count
                ' Pages are taken in list order, which follows ascending real position.
                Dim page As Page = pgLst(i - 1)
                If page.Types.Count > 0 Then
                    If pgType = 0 Then
                        pgType = page.Types(0)
                        start = page
                        page.Types.Remove(pgType)
                    ElseIf page.Types.Contains(pgType) Then
                        page.Types.Remove(pgType)
                    Else
                        ' A page that carries other types ends the run one page before it. The
                        ' next pass restarts from the lowest page still carrying a type.
                        Me.Add(New PageSection(start.RealPosition, page.RealPosition - 1, pgType))
                        newSection = True
                        Exit For
                    End If
                End If
            Next
            If pgType > 0 And newSection = False Then
                ' The run reached the end of the list, so it closes at the last page's real
                ' position.
                Me.Add(New PageSection(start.RealPosition, pgLst(pgLst.Count - 1).RealPosition, pgType))
                newSection = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' For example, PageCount 10 with starts 1, 4 and 8 gives ends 3, 7 and 10. Sections that share
    ''' a start get the same end.
    ''' </summary>
    Private Function GetNextStartPos(ByVal pos As Integer) As Integer
        Dim nextPos As Integer = Me.PageCount
        For Each section As PageSection In Me
            If ((section.Start <= nextPos) And (section.Start > pos)) Then
                nextPos = Math.Min(section.Start - 1, nextPos)
            End If
        Next
        Return nextPos
    End Function

    ''' <summary>
    ''' Rows are {Start, End, Type} in list order, which matches the layout the ImageInfo
    ''' constructor reads.
    ''' </summary>
    Public Function GetIntArray() As Integer()()
        Dim lstInt(Me.Count - 1)() As Integer
        Dim iCnt As Integer = 0
        For Each section As PageSection In Me
            lstInt(iCnt) = New Integer() {section.Start, section.End, section.Type}
            iCnt += 1
        Next
        Return lstInt
    End Function
#End Region


End Class
