''' <summary>
''' Describes a document's page layout as a page count plus typed page ranges kept in a
''' PageSectionList. Count is stored in that list. Each typed property either reads the lowest start
''' of its type or replaces all sections of that type with one section starting at the given page.
''' The Figure helpers read figure starts, sections and pages back from the same list.
''' </summary>
Public Class ImageInfo

    Public Sections As New PageSectionList

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each row of pages is {start, end, type}, the layout that PageSectionList.GetIntArray writes.
    ''' Count is set first, while the list is empty, because setting PageCount recomputes every
    ''' section end. The rows are then added with plain Add so they keep their given ends, and
    ''' CreateNewSections merges them into contiguous runs.
    ''' </summary>
    Public Sub New(ByVal cnt As Integer, ByVal pages()() As Integer)
        Me.Count = cnt
        For i As Integer = 0 To pages.GetLength(0) - 1
            Dim t As PageType = pages(i)(2)
            Me.Sections.Add(New PageSection(pages(i)(0), pages(i)(1), t))
        Next
        Me.Sections.CreateNewSections()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Returns False when the count is zero or negative, or when any section starts beyond the last
    ''' page. Section ends are not checked.
    ''' </summary>
    Public Function Validate() As Boolean
        Dim valid As Boolean = True
        If Count <= 0 Then
            valid = False
        Else
            For Each section As PageSection In Sections
                If section.Start > Count Then
                    valid = False
                    Exit For
                End If
            Next
        End If
        Return valid
    End Function

    Public Property Count() As Integer
        Get
            Return Me.Sections.PageCount
        End Get
        Set(ByVal value As Integer)
            Me.Sections.PageCount = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns -1 when no Report section exists. The setter drops every Report section
    ''' and adds one at value; a value of 0 or less leaves none, and all section ends are recomputed
    ''' against Count. The other page-type properties work the same way.
    ''' </summary>
    Public Property Report() As Integer
        Get
            Return Me.Sections.GetStart(PageType.Report)
        End Get
        Set(ByVal value As Integer)
            Me.Sections.DeleteSections(PageType.Report)
            Me.Sections.AddSection(value, PageType.Report)
        End Set
    End Property

    Public Property Bib() As Integer
        Get
            Return Me.Sections.GetStart(PageType.Bib)
        End Get
        Set(ByVal value As Integer)
            Me.Sections.DeleteSections(PageType.Bib)
            Me.Sections.AddSection(value, PageType.Bib)
        End Set
    End Property

    Public Property Abst() As Integer
        Get
            Return Me.Sections.GetStart(PageType.Abst)
        End Get
        Set(ByVal value As Integer)
            Me.Sections.DeleteSections(PageType.Abst)
            Me.Sections.AddSection(value, PageType.Abst)
        End Set
    End Property

    Public Property Claims() As Integer
        Get
            Return Me.Sections.GetStart(PageType.Claims)
        End Get
        Set(ByVal value As Integer)
            Me.Sections.DeleteSections(PageType.Claims)
            Me.Sections.AddSection(value, PageType.Claims)
        End Set
    End Property

    Public Property Desc() As Integer
        Get
            Return Me.Sections.GetStart(PageType.Desc)
        End Get
        Set(ByVal value As Integer)
            Me.Sections.DeleteSections(PageType.Desc)
            Me.Sections.AddSection(value, PageType.Desc)
        End Set
    End Property

    Public Property Figure() As Integer
        Get
            Return Me.Sections.GetStart(PageType.Figure)
        End Get
        Set(ByVal value As Integer)
            Me.Sections.DeleteSections(PageType.Figure)
            Me.Sections.AddSection(value, PageType.Figure)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The starts come out in ascending order, since GetSections sorts by start.
    ''' </summary>
    Public Function GetFigureSectionPosLst() As Integer()
        Dim lstFigures As New List(Of Integer)
        Dim sections As PageSection() = GetFigureSections()
        For Each section As PageSection In sections
            lstFigures.Add(section.Start)
        Next
        Return lstFigures.ToArray
    End Function

    Public Function GetFigureSections() As PageSection()
        Return Me.Sections.GetSections(PageType.Figure)
    End Function

    ''' <summary>
    ''' Counts distinct pages, so a page covered by overlapping figure sections is counted once.
    ''' </summary>
    Public Function GetFigureCount() As Integer
        Return Me.Sections.GetPageCount(PageType.Figure)
    End Function

    Public Function GetFigurePages() As PageList
        Return Me.Sections.GetPages(PageType.Figure)
    End Function

End Class
