''' <summary>
''' The selection and visibility of the documents shown in a FamilyViewCtrl, as the buttons of the
''' family view change them.
''' </summary>
Public Class SelectedDocuments

    Private m_ctrl As FamilyViewCtrl

    Public Sub New(ByVal ctrl As FamilyViewCtrl)
        m_ctrl = ctrl
    End Sub

    Private Iterator Function AllDocs() As IEnumerable(Of Document)
        For Each f As Family In m_ctrl.Families
            For Each d As Document In f.AllDocs
                Yield d
            Next
        Next
    End Function

    ''' <summary>Selects the documents of docIds (the documents the view was opened with).</summary>
    Public Sub SetRepresentative(ByVal docIds() As Integer)
        If docIds Is Nothing Then Exit Sub
        For Each d As Document In AllDocs()
            If Array.IndexOf(docIds, CInt(d.DocId)) >= 0 Then d.IsSelected = True
        Next
    End Sub

    ''' <summary>Selects the representative document of each family.</summary>
    Public Sub SetRepraes()
        For Each f As Family In m_ctrl.Families
            For Each d As Document In f.AllDocs
                If d.DocId = f.RepraesentDocId Then d.IsSelected = True
            Next
        Next
    End Sub

    ''' <summary>Deselects every document and family.</summary>
    Public Sub ClearAll()
        For Each f As Family In m_ctrl.Families
            For Each d As Document In f.AllDocs
                d.IsSelected = False
            Next
            f.IsSelected = False
        Next
    End Sub

    ''' <summary>
    ''' Selects every document, or, once the filter has kept some (docIds not empty), every
    ''' document it keeps.
    ''' </summary>
    Public Sub SelectAll(ByVal docIds As List(Of Long))
        For Each d As Document In AllDocs()
            If docIds.Count = 0 OrElse docIds.Contains(d.DocId) Then d.IsSelected = True
        Next
    End Sub

    ''' <summary>
    ''' Replaces the selection with the documents the filter keeps (docIds). A family in which it
    ''' keeps none keeps its document of representative selected instead.
    ''' </summary>
    Public Sub SortByDocIds(ByVal docIds As List(Of Long), ByVal representative As List(Of Long))
        For Each f As Family In m_ctrl.Families
            Dim kept As Boolean = False
            For Each d As Document In f.AllDocs
                d.IsSelected = docIds.Contains(d.DocId)
                kept = kept OrElse d.IsSelected
            Next
            f.IsSelected = False
            If Not kept Then
                For Each d As Document In f.AllDocs
                    If representative.Contains(d.DocId) Then d.IsSelected = True
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' True shows every document; False only the selected ones. A family is visible while one of
    ''' its documents is.
    ''' </summary>
    Public Sub SetVisible(ByVal showAll As Boolean)
        For Each f As Family In m_ctrl.Families
            f.IsVisible = False
            For Each d As Document In f.AllDocs
                d.IsVisible = showAll OrElse d.IsSelected
                f.IsVisible = f.IsVisible OrElse d.IsVisible
            Next
        Next
    End Sub

    ''' <summary>Opens (shows all members of) each family with a selected document besides its representative.</summary>
    Public Sub OpenFamily()
        For Each f As Family In m_ctrl.Families
            For Each d As Document In f.AllDocs
                If d.IsSelected AndAlso d.DocId <> f.RepraesentDocId Then f.ShowAllMembers = True
            Next
        Next
    End Sub

    ''' <summary>The ids of the selected documents, family by family; Nothing when none is selected.</summary>
    Public Function GetSelectedDocIds() As Integer()
        Dim ids As New List(Of Integer)
        For Each d As Document In AllDocs()
            If d.IsSelected Then ids.Add(CInt(d.DocId))
        Next
        If ids.Count = 0 Then Return Nothing
        Return ids.ToArray
    End Function

End Class
