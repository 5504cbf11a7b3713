' Gives a tree view a surface whose operations all forward to an HTableNode column control.
' CreateColControl supplies that control, and every member casts m_colControl to HTableNode. The
' View setter writes into this control, so the control must already exist when the constructor
' runs. Filtering and sorting are followed by ReloadRows so the display shows the new row set.
' Node double-clicks are raised as an event whose handlers can mark them handled.
Imports ModelInterfaces

Public Class Tree
    Inherits ColumnControlContainer

    Public Sub New(ByVal View As NodeTreeView)
        Me.View = View
    End Sub

    ''' <summary>
    ''' Must return an HTableNode, because every other member of this class casts m_colControl to
    ''' that type.
    ''' </summary>
    Public Overrides Function CreateColControl() As ColumnControl
        Return New HTableNode()
    End Function

    Public Sub SetColumHIdent(ByVal col As Column, ByVal cutRightEdge As Boolean)
        CType(m_colControl, HTableNode).SetColumnHIdent(col, cutRightEdge)
    End Sub

    Public Sub SetColH(ByVal col As Column, ByVal cutRightEdge As Boolean)
        CType(m_colControl, HTableNode).SetColH(col, cutRightEdge)
    End Sub
    ''' <summary>
    ''' The view that contains all the informations the tree needs to work
    ''' </summary>
    Public Property View() As NodeTreeView
        Get
            Return CType(m_colControl, HTableNode).View
        End Get
        Set(ByVal value As NodeTreeView)
            CType(m_colControl, HTableNode).View = value
        End Set
    End Property
    ''' <summary>
    ''' Returns False by default, meaning the icon click is not handled. Subclasses can override
    ''' this to handle it.
    ''' </summary>
    Public Overridable Function onNodeIconClick(ByVal nde As Object) As Boolean
        Return False
    End Function

#Region "Filter and search"
    Public Overrides Sub Filter(ByVal colIdx As Integer, ByVal filter As String, ByVal maxLevel As Integer)
        m_colControl.Filter(colIdx, filter, maxLevel)
        m_colControl.ReloadRows()
    End Sub

    Public Sub ApplyFilter(ByVal filter As NodeFilter)
        CType(m_colControl, HTableNode).Filter(filter)
        m_colControl.ReloadRows()
    End Sub

    Public Sub ApplyFilterEnabled(ByVal filter As NodeFilter)
        CType(m_colControl, HTableNode).FilterEnabled(filter)

    End Sub

    ''' <summary>
    ''' The sign of sorting chooses the direction. A negative value gives ascending and a positive
    ''' value gives descending, so calling Sort(2) with the default of 1 sorts descending. Zero
    ''' clears sorting. An index with no column does nothing.
    ''' </summary>
    Public Sub Sort(ByVal colidx As Integer, Optional ByVal sorting As SByte = 1)
        Dim col As Column = MyBase.m_columns.GetColumn(colidx)
        If Not col Is Nothing Then
            If sorting < 0 Then
                col.SortDirection = SortingDirection.ascending
            ElseIf sorting > 0 Then
                col.SortDirection = SortingDirection.descending
            Else
                col.SortDirection = SortingDirection.none
            End If
            ' The raw sorting value is passed on along with the column, whose SortDirection has
            ' just been set to match it.
            CType(m_colControl, HTableNode).SortColumn(col, sorting)
            m_colControl.ReloadRows()
        End If
    End Sub


#End Region

#Region "Selected Nodes"

    Public Function GetSelected() As Node()

        Return CType(m_colControl, HTableNode).GetSelectedNodes
    End Function

    Public Function GetSelectedCount() As Long
        Return CType(m_colControl, HTableNode).GetSelectedCount()
    End Function


    Public Sub SetSelected(ByVal selectedNodes() As Node)
        CType(m_colControl, HTableNode).SetSelectedNodes(selectedNodes)
    End Sub


    Public Sub SelectAll()
        CType(m_colControl, HTableNode).SelectAll1()
    End Sub
    Public Sub ClearSelection()
        CType(m_colControl, HTableNode).ClearSelection1()
    End Sub

    ''' <summary>
    ''' The given nodes are selected first, and then the search adds its matches. Reversing these
    ''' calls would let SetSelectedNodes replace the search results.
    ''' </summary>
    Public Sub SetSelected(ByVal selectedNodes() As Node, ByVal searchStr As String, ByVal colIdx As Integer)
        CType(m_colControl, HTableNode).SetSelectedNodes(selectedNodes)
        CType(m_colControl, HTableNode).SearchAndSelectNodes(searchStr, colIdx)
    End Sub
    Public Sub AddAndScrollToNode(ByVal nde As Node)

        CType(m_colControl, HTableNode).AddAndScrollToNode(nde, True)
    End Sub
#End Region

#Region "Reload"

    Public Sub ReloadRows()
        CType(m_colControl, HTableNode).ReloadRows()
    End Sub

#End Region

#Region "Remove Node"
    ''' <summary>
    ''' Remove the given nodes
    ''' </summary>
    Public Sub RemoveNodes(ByVal nodes() As Node)
        CType(m_colControl, HTableNode).RemoveNodes(nodes)
    End Sub

#End Region

#Region "Double click event"

    Public Event NodeDoubleClicked(ByVal nde As Node, ByRef handled As Boolean)

    ''' <summary>
    ''' Handlers get handled by reference. If no handler sets it, the result is False.
    ''' </summary>
    Public Function onNodeDoubleClicked(ByVal node As Node) As Boolean
        Dim handled As Boolean = False
        RaiseEvent NodeDoubleClicked(node, handled)
        Return handled
    End Function
#End Region

    Public Sub RebuildAndReloadRows()
        ' Rows are rebuilt before they are reloaded so the reload works on the rebuilt rows.
        CType(m_colControl, HTableNode).RebuildRows()
        CType(m_colControl, HTableNode).ReloadRows()
    End Sub

#Region "Search"
    Public Sub SearchNext(ByVal expr As String, ByVal colIdx As Integer, ByVal first As Boolean)
        CType(m_colControl, HTableNode).SearchNext(expr, colIdx, first)
    End Sub
#End Region

End Class
