Namespace Controls
''' <summary>
''' Container for SipListColumnHeader item.
''' docked to top of SipList 
''' acts as parent to SipListColumnHeader items
''' </summary>
''' <remarks></remarks>

Public Class SipListColumnPanel
    Inherits Panel
#Region " public Events "
    ''' <summary>
    ''' Raised only when ResizeColumns gets past its early return; carries the info of every header,
    ''' with Width updated to the header's current width.
    ''' </summary>
    Public Event ColumnResize(ByVal ci() As SipColumnInfo)
#End Region
#Region " public methods "
    ''' <summary>
    ''' adjusts dynamic column widths to fit the panel width
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PerformColumnResize()
        ResizeColumns()
    End Sub

    ''' <summary>
    ''' adds a column to this list
    ''' </summary>
    ''' <param name="ci"></param>
    ''' <remarks></remarks>
    Public Sub Add(ci As SipColumnInfo)
        Add(New SipListColumnHeader(ci))
    End Sub
    ''' <summary>
    ''' adds a column header to container
    ''' wires Column header's splitter moved event
    ''' to container's Column_resize method
    ''' </summary>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Public Sub Add(col As SipListColumnHeader)
        Me.Controls.Add(col)
        ' A finished drag on any header re-runs the fill, so the dynamic columns absorb the
        ' change.
        AddHandler col.SplitterMoved, AddressOf Column_SplitterMoved
    End Sub

#End Region
#Region " private methods "
    Private Sub Column_SplitterMoved()
        ResizeColumns()
    End Sub
    ''' <summary>
    ''' resize all of the columns dynamically so that they take the least space that is needed 
    ''' while filling the available space
    ''' </summary>
    ''' <param name="eventargs"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        ResizeColumns()
    End Sub
    ''' <summary>
    ''' Updates the column sizes to dynamically fill the available space
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResizeColumns()
        Dim dynamicColumns() As SipListColumnHeader = GetDynamicColumns()
        ' Spare width is the panel width minus every child that is not a dynamic header, other
        ' controls included.
        Dim leftOverSpace As Integer = Me.Width - GetWidth()
        ' Below 30 px of spare width the dynamic columns keep their current widths and no event is
        ' raised.
        If leftOverSpace < 30 Or dynamicColumns.Length = 0 Then Return
        ' The division is done in Double and rounds on assignment, e.g. 250 px over 3 columns
        ' gives 83 each, so the total can miss the spare width by a few pixels.
        Dim preferredWidth As Integer = leftOverSpace / dynamicColumns.Length
        For Each ch As SipListColumnHeader In dynamicColumns

            ' A column never goes below its MinWidth, so the headers may then reach past the
            ' panel's right edge.
            If ch.ColumnInfo.MinWidth <= preferredWidth Then
                ch.Width = preferredWidth
            Else
                ch.Width = ch.ColumnInfo.MinWidth
            End If
        Next
        RaiseEvent ColumnResize(GetColumnInfos())
    End Sub
    ''' <summary>
    ''' width of all children visible 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetWidth() As Integer
        Dim w As Integer = 0
        For Each ctrl As Control In Me.Controls
            Dim isColumnHeader As Boolean = True
            If TypeOf (ctrl) Is SipListColumnHeader AndAlso
               CType(ctrl, SipListColumnHeader).ColumnInfo.DynamicResize Then isColumnHeader = False
            If isColumnHeader Then
                w += ctrl.Width
            End If
        Next
        Return w
    End Function
    ''' <summary>
    ''' return all dynamic column headers
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDynamicColumns() As SipListColumnHeader()
        Dim ret As New List(Of SipListColumnHeader)

        For Each ctrl As Control In Me.Controls
            If TypeOf (ctrl) Is SipListColumnHeader AndAlso
               CType(ctrl, SipListColumnHeader).ColumnInfo.DynamicResize Then
                ret.Add(CType(ctrl, SipListColumnHeader))
            End If
        Next
        Return ret.ToArray
    End Function
    ''' <summary>
    ''' returns a array of column infos of all controls
    ''' attached to this panel
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetColumnInfos() As SipColumnInfo()
        Dim ret As New List(Of SipColumnInfo)
        For Each ctrl As Control In Me.Controls
            If TypeOf (ctrl) Is SipListColumnHeader Then
                ' Side effect: copies the live header width back into its ColumnInfo.
                CType(ctrl, SipListColumnHeader).ColumnInfo.Width = ctrl.Width
                ret.Add(CType(ctrl, SipListColumnHeader).ColumnInfo)
            End If
        Next
        Return ret.ToArray
    End Function
#End Region

End Class
End Namespace
