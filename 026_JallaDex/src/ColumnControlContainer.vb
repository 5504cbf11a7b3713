''' <summary>
''' Hosts a header strip above a column control supplied by a derived class, and keeps the two laid
''' out and in step. CreateColControl runs inside the base constructor, so an override executes
''' before the derived class's own field initializers and constructor body. SetSize stacks the
''' header at the top padding and the column control below it, and fits the columns to the header
''' width. Header clicks come back through onColumnHeaderClicked to cycle sorting, and the column
''' control reports selection changes through onSelectionChanged.
''' </summary>
Public MustInherit Class ColumnControlContainer
    Inherits UserControl

    Public Event SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Protected m_header As ColumnHeader
    Protected m_headerheight As Integer
    Protected m_columns As ColumnCollection
    Protected m_colControl As ColumnControl

    Public MustOverride Function CreateColControl() As ColumnControl
    Public MustOverride Sub Filter(ByVal colIdx As Integer, ByVal filter As String, ByVal maxLevel As Integer)

    Public Sub New()
        Init()
    End Sub

    Public ReadOnly Property Columns() As ColumnCollection
        Get
            Return m_columns
        End Get
    End Property


    ''' <summary>
    ''' The value is only stored; it takes effect at the next SetSize, which runs on a resize, a
    ''' dock change or a RowHeight set.
    ''' </summary>
    Property HeaderHeight() As Integer
        Get
            Return m_headerheight
        End Get
        Set(ByVal value As Integer)
            m_headerheight = value
        End Set
    End Property

    ''' <summary>
    ''' The value is held by the column control, and setting it lays out both children again through
    ''' SetSize.
    ''' </summary>
    Public Property RowHeight() As Integer
        Get
            Return m_colControl.RowHeight
        End Get
        Set(ByVal val As Integer)
            m_colControl.RowHeight = val
            SetSize()
        End Set
    End Property

    Public Property RowSpace() As Integer
        Get
            Return m_colControl.RowSpace
        End Get
        Set(ByVal val As Integer)
            m_colControl.RowSpace = val
        End Set
    End Property

    ''' <summary>
    ''' Builds both children without borders and adds them, creates the column collection with a
    ''' back reference to this container, defaults the header to 20 px and enables dropping on the
    ''' container and the column control.
    ''' </summary>
    Private Sub Init()
        m_header = New ColumnHeader(Me)
        m_header.BorderStyle = Windows.Forms.BorderStyle.None
        Me.Controls.Add(m_header)
        m_colControl = CreateColControl()
        m_colControl.SetContainer(Me)
        m_colControl.BorderStyle = Windows.Forms.BorderStyle.None
        Me.Controls.Add(m_colControl)
        m_columns = New ColumnCollection(Me)
        m_headerheight = 20

        m_colControl.AllowDrop = True
        Me.AllowDrop = True
    End Sub

    Public Sub onColumnAdded(ByVal col As Column)
        m_colControl.OnColumnAdded(col)
        m_header.OnColumnAdded(col)
    End Sub

    ''' <summary>
    ''' Example: Width 300, Height 200, Padding 5 all round and header height 20 put the header at
    ''' (5,5) sized 290x20 and the column control at (5,25) sized 290x170. The columns are fitted to
    ''' 290 before the column control reloads them.
    ''' </summary>
    Sub SetSize()
        m_header.Location = New Point(Padding.Left, Padding.Top)
        m_header.Size = New Size(Width - Padding.Horizontal, m_headerheight)
        m_columns.ResizeToWidth(m_header.Width)
        m_colControl.Location = New Point(Padding.Left, Padding.Top + m_headerheight)
        m_colControl.Size = New Size(m_header.Width, Height - (m_headerheight + Padding.Vertical))
        m_colControl.ReloadColumns()
    End Sub

    Protected Overrides Sub OnDockChanged(ByVal e As System.EventArgs)
        MyBase.OnDockChanged(e)
        SetSize()
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        SetSize()
    End Sub

    Sub SetScrollXPos(ByVal posx As Integer)
        m_header.SetScrollXPos(posx)
    End Sub

    Sub RedrawHeader()
        m_header.Redraw()
    End Sub

    Sub RedrawTable()
        m_colControl.ReloadColumns()
        m_colControl.Redraw()
    End Sub

    ''' <summary>
    ''' Each click advances the clicked column: none to ascending, ascending to descending,
    ''' descending back to none. An index with no column is ignored. The collection gets the new
    ''' direction before the column control sorts.
    ''' </summary>
    Public Overridable Sub onColumnHeaderClicked(ByVal mouseClickColIdx As Integer)
        Dim col As Column = m_columns.GetColumn(mouseClickColIdx)

        If col Is Nothing Then
            Return
        End If

        Dim sorting As SortingDirection = col.SortDirection

        If sorting = SortingDirection.none Then
            sorting = SortingDirection.ascending
        Else
            If sorting = SortingDirection.descending Then
                sorting = SortingDirection.none
            Else
                sorting = SortingDirection.descending
            End If
        End If
        m_columns.SetSortedColumn(mouseClickColIdx, sorting)
        m_colControl.SortColumn(col, sorting)
    End Sub

    ''' <summary>
    ''' The event is raised with Nothing as its arguments, so handlers must not read e.
    ''' </summary>
    Public Sub onSelectionChanged()
        RaiseEvent SelectionChanged(Me, Nothing)
    End Sub
End Class
