' Describes one list column: its caption, visibility, header and cell designs, which row value it
' shows, its pixel bounds, and its sort and filter state. Width and height are not stored but
' derived from the X1/X2 and Y1/Y2 edges. Click handling and sorting are overridable hooks for
' subclasses.
Imports ModelInterfaces
Imports System.Drawing
Imports Common.Tools
Public Class Column
    Protected m_cellDesign As CellDesign
    Protected m_valueIdx As Int32

    Public Sub New(ByVal valIndex As Int32)
        m_valueIdx = valIndex
        ' Every column starts visible with a black 9 pt Verdana header design. No cell design is
        ' set here.
        HeaderCellDesign = New SimpleHeaderCellDesign(New Drawing.Font("Verdana", 9, FontStyle.Regular),
                                                      Drawing.Color.Black)
        Visible = True
    End Sub

    Public Property Name() As String
    Public Property Text() As String
    Public Property Visible() As Boolean
    Public Property HasHeaderCell() As Boolean
    Public Property HeaderCellDesign() As HeaderCellDesign
    Public Property CellDesign() As CellDesign
        Get
            Return m_cellDesign
        End Get
        Set(value As CellDesign)
            ' The new design receives this column's ValueIndex, so value must not be Nothing.
            m_cellDesign = value
            m_cellDesign.ValueIdx = ValueIndex
        End Set
    End Property
    Public Property X1() As Int32
    Public Property X2() As Int32
    Public Property Y1() As Int32
    Public Property Y2() As Int32
    Public Property Index() As Int32
    Public Property ValueIndex() As Int32
        Get
            Return m_valueIdx
        End Get
        Set(value As Int32)
            m_valueIdx = value
            ' A design that is set later gets the index through the CellDesign setter, so skipping
            ' this step while there is no design loses nothing.
            If Not m_cellDesign Is Nothing Then
                m_cellDesign.ValueIdx = m_valueIdx
            End If
        End Set
    End Property
    Public Property IsFiltered() As Boolean
    Public Property SortDirection() As SortingDirection

    ''' <summary>
    ''' Setting the width moves X2 relative to the current X1, so X1 must be set first. For example,
    ''' X1 = 10 with a width of 30 gives X2 = 40.
    ''' </summary>
    Public Property RowWidth As Int32
        Get
            Return X2 - X1
        End Get
        Set(value As Int32)
            X2 = X1 + value
        End Set
    End Property

    ''' <summary>
    ''' Height works the same way on Y1 and Y2, so Y1 must be set before the height.
    ''' </summary>
    Public Property RowHeight As Int32
        Get
            Return Y2 - Y1
        End Get
        Set(value As Int32)
            Y2 = Y1 + value
        End Set
    End Property

    Public Function GetRectangle() As System.Drawing.Rectangle
        Return New Drawing.Rectangle(Me.X1, Me.Y1, RowWidth, RowHeight)
    End Function

    ''' <param name="clickedRowIdx">The index of the clicked row within the total rows in the list</param>
    ''' <param name="iGetValue">The valueObject of the row</param>
    ''' <returns>true if this column wants to swallow this click or if it can handle the implications.
    ''' False otherwise, if the caller should continue processing this click.</returns>
    Overridable Function HandleCellClick(ByVal clickPos As System.Drawing.Point, ByVal mouseButtons As System.Windows.Forms.MouseButtons, ByVal clickedRowIdx As Integer, ByVal iGetValue As IGetValue) As Boolean
        Return False
    End Function

    Overridable Function GetSorter(valueIdx As Int32, sorting As SByte) As ModelInterfaces.NodeSorter
        Return New NodeSorter(valueIdx, sorting)
    End Function
End Class
