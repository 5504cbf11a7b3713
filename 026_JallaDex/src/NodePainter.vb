''' <summary>
''' Base class for tree-column painting: it computes the geometry for each level (a square box at
''' level * indent, an icon square after it) and draws connector lines, while subclasses draw the
''' box glyph for the three node states. HTableNode passes the full, unindented cell rectangle to
''' drawing and hit tests, so every position here is measured from the cell's left edge.
''' </summary>
Public MustInherit Class NodePainter

    ''' <summary>
    ''' 23 pixels per level with icons, 10 without; every horizontal offset in this class scales
    ''' from it.
    ''' </summary>
    Protected m_identPixelPerLevel As Integer

    Protected m_drawLinePen As Pen

    Protected m_showIcons As Boolean

    Protected MustOverride Sub DrawExpandableNode(ByVal g As Graphics, ByVal rect As Rectangle)
    Protected MustOverride Sub DrawExpandedNode(ByVal g As Graphics, ByVal rect As Rectangle)
    Protected MustOverride Sub DrawLeafNode(ByVal g As Graphics, ByVal rect As Rectangle)
    Public Enum NodeStatus
        expandable = 1
        expanded = 3
        notExpandable = 4
    End Enum


    Public Sub New(ByVal showIcons As Boolean)
        m_showIcons = showIcons
        If m_showIcons Then
            m_identPixelPerLevel = 23
        Else
            m_identPixelPerLevel = 10
        End If

        m_drawLinePen = Pens.Gray

    End Sub

    Public Property IdentPixelPerLevel() As Integer
        Get
            Return m_identPixelPerLevel
        End Get
        Set(ByVal value As Integer)
            m_identPixelPerLevel = value
        End Set
    End Property

    Public Overridable Sub DrawNode(ByVal g As Graphics, ByVal canExpand As Boolean, ByVal isExpanded As Boolean, ByVal r As Rectangle, ByVal level As Integer)
        ' Chooses the glyph from canExpand first, so a node that cannot expand is drawn as a leaf
        ' even if it is marked expanded.
        Dim rInner As Rectangle = GetPlusMinusRect(r, level)
        If canExpand Then
            If isExpanded Then
                DrawExpandedNode(g, rInner)
            Else
                DrawExpandableNode(g, rInner)
            End If

        Else
            DrawLeafNode(g, rInner)
        End If
    End Sub

    Public Overridable Function GetPlusMinusRect(ByVal cellrect As Rectangle, ByVal level As Integer) As Rectangle
        ' A square with the cell height as its side, moved right by level * indent; e.g. level 2,
        ' indent 10, cell X 0 and height 20 give (20, Y, 20, 20).
        Dim ident As Integer = level * m_identPixelPerLevel
        Return New Rectangle(cellrect.X + ident, cellrect.Y, cellrect.Height, cellrect.Height)
    End Function

    Public Overridable Function GetIconRect(ByVal cellRect As Rectangle, ByVal level As Integer) As Rectangle
        ' The icon sits one level further in plus 5 pixels; e.g. level 2 with icons (23) gives an
        ' offset of 74.
        Dim ident As Integer = (level + 1) * m_identPixelPerLevel + 5
        Return New Rectangle(cellRect.X + ident, cellRect.Y, cellRect.Height, cellRect.Height)
    End Function

    Public Overridable Function IsInPlusMinus(ByVal pos As Point, ByVal level As Integer, ByVal r As Rectangle) As Boolean
        Dim rect As Rectangle = GetPlusMinusRect(r, level)
        ' Inclusive bounds, so a point on Right or Bottom (X + Width, Y + Height) still counts as
        ' inside.
        If rect.Left <= pos.X AndAlso pos.X <= rect.Right AndAlso rect.Top <= pos.Y AndAlso pos.Y <= rect.Bottom Then
            Return True
        End If
        Return False
    End Function

    Public Overridable Function IsInIcon(ByVal pos As Point, ByVal level As Integer, ByVal r As Rectangle) As Boolean
        ' Without icons this always answers False.
        If m_showIcons Then

            Dim rectIcon As Rectangle = GetIconRect(r, level)
            If rectIcon.Left <= pos.X AndAlso pos.X <= rectIcon.Right AndAlso rectIcon.Top <= pos.Y AndAlso pos.Y <= rectIcon.Bottom Then
                Return True
            End If
        End If
        Return False
    End Function


    Public Overridable Sub DrawNodeLine(ByVal g As Graphics, ByVal childCellRect As Rectangle, ByVal childLevel As Integer, _
                                        ByVal parentCellRect As Rectangle, ByVal parentLevel As Integer)
        Const deltaX As Integer = 8
        Const deltaY As Integer = 8
        Dim rectChild As Rectangle = GetPlusMinusRect(childCellRect, childLevel)
        Dim rectParent As Rectangle = GetPlusMinusRect(parentCellRect, parentLevel)

        ' The 8-pixel offsets aim at the middle of the glyph. The first line runs horizontally at
        ' the parent box's mid-height, from one indent left of the child's centre to the child's
        ' centre, and the second runs vertically at the child's centre from the child's mid-height
        ' to the parent's.
        Dim x1 As Integer = rectChild.X + deltaX
        Dim ymincircle As Integer = rectChild.Y + deltaY
        ' -- Horizontal line from middle of + -- (we need this method as parameter)
        g.DrawLine(m_drawLinePen, rectChild.X + deltaX - m_identPixelPerLevel, rectParent.Y + deltaY, x1, rectParent.Y + deltaY)

        ' -- vertical line from middle of + -- (we need this method as parameter)
        g.DrawLine(m_drawLinePen, x1, ymincircle, x1, rectParent.Y + deltaY)

        ' from + to text
        g.DrawLine(m_drawLinePen, rectChild.X + deltaX + m_identPixelPerLevel, ymincircle, x1, ymincircle)

    End Sub


    ''' <summary>
    ''' called inside a loop drawing all rows from start (rowIdx=0) until end (rowIdx = rowcount)
    ''' </summary>
    Public Overridable Sub DrawNodeLine(ByVal g As Graphics, ByVal rectSibling1 As Rectangle, ByVal rectSibling2 As Rectangle, _
                            ByVal level As Integer)


        Const deltaX As Integer = 8
        Const deltaY As Integer = 8
        Dim rectChild As Rectangle = GetPlusMinusRect(rectSibling1, level)
        Dim rectPlusMinus As Rectangle = GetPlusMinusRect(rectSibling2, level)
        ' -- vertical line from middle of + -- (we need this method as parameter)
        Dim x1 As Integer = rectChild.X + deltaX
        ' A vertical line at this level's box centre, from the first rectangle's mid-height to the
        ' second's.
        g.DrawLine(m_drawLinePen, x1, rectChild.Y + deltaY, x1, rectPlusMinus.Y + deltaY)


    End Sub


End Class
