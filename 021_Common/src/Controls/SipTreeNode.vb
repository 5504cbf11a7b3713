' Implements an owner-drawn tree node that computes its own layout and paints itself row by row
' when OnDrawNode is called with a Graphics. SetBounds first derives the row, icon and text
' rectangles from the node's level, the measured text and the horizontal scroll position. The draw
' steps then run in a fixed order. DrawPlusMinus records the expander box edges and the connector
' X in shared fields, and DrawLines reads them, while DrawParentLines reads each ancestor's last
' recorded connector X. Selection highlighting, icon choice and hit-testing all reuse these cached
' rectangles, so they reflect the most recent paint.
Namespace Controls
Public Class SipTreeNode
    Inherits TreeNode

    ''' <summary>
    ''' Icon, text and whole-row rectangles in tree-view client coordinates, filled in by SetBounds
    ''' on each paint.
    ''' </summary>
    Protected meIconBounds As Rectangle
    Protected meTextBounds As Rectangle
    Protected meBounds As Rectangle

    ''' <summary>
    ''' When True, no expander box is drawn for this node.
    ''' </summary>
    Private meSmallPoint As Boolean = False
    Private meDrawSmallPoint As Boolean = True
    Private meForceSelection As Boolean = False
    ''' <summary>
    ''' When True, the tree's own selection does not highlight the node; only ForceSelection does.
    ''' </summary>
    Private meOnlyForceSelection As Boolean = False
    ''' <summary>
    ''' When False, the base TreeNode text is kept once it is non-empty, while the drawn text still
    ''' changes.
    ''' </summary>
    Private meAutoHandleText As Boolean = True
    Private meForeColor As Color = Color.Black
    Private meFont As Font = Nothing
    Private meText As String = ""

    Public Sub New()
        Init("", False)
    End Sub
    Public Sub New(ByVal inText As String)
        Init(inText, False)
    End Sub
    Public Sub New(ByVal inText As String, ByVal smallPoint As Boolean)
        Init(inText, smallPoint)
    End Sub

    Private Sub Init(ByVal inText As String, ByVal smallPoint As Boolean)
        Me.Text = inText
        meFont = New Font("Verdana", 8.25F, FontStyle.Regular)

        meSmallPoint = smallPoint
    End Sub

    Public Property OnlyForceSelection() As Boolean
        Get
            Return meOnlyForceSelection
        End Get
        Set(ByVal value As Boolean)
            meOnlyForceSelection = value
        End Set
    End Property
    Public Property ForceSelection() As Boolean
        Get
            Return meForceSelection
        End Get
        Set(ByVal value As Boolean)
            If meForceSelection = value Then Return
            meForceSelection = value

            Me.Refresh()
        End Set
    End Property
    Public Property AutoHandleText() As Boolean
        Get
            Return meAutoHandleText
        End Get
        Set(ByVal value As Boolean)
            meAutoHandleText = value
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return meFont
        End Get
        Set(ByVal value As Font)
            meFont = value
            Me.Refresh()
        End Set
    End Property
    Public Overloads Property Text() As String
        Get
            Return meText
        End Get
        Set(ByVal value As String)
            ' The base text is written only while it is empty or AutoHandleText is on; meText,
            ' which is what gets painted, is always replaced.
            If MyBase.Text.Length = 0 Or Me.AutoHandleText Then
                MyBase.Text = value
            End If
            meText = value
            Me.Refresh()
        End Set
    End Property
    Public Overloads Property ForeColor() As Color
        Get
            Return meForeColor
        End Get
        Set(ByVal value As Color)
            SetForeColor(value, True)
        End Set
    End Property
    Public Sub SetForeColor(ByVal inClr As Color, ByVal doRefresh As Boolean)
        meForeColor = inClr
        If doRefresh Then
            Me.Refresh()
        End If
    End Sub
    Public Sub SetText(ByVal inText As String, ByVal changeOrgText As String)
        Me.Text = inText
        If changeOrgText Then
            MyBase.Text = inText
        End If
    End Sub
    Public ReadOnly Property IsSelected() As Boolean
        Get
            If Me.TreeView Is Nothing Then
                Return False
            Else
                If TypeOf TreeView Is SipTreeView Then
                    Dim tvSipView As SipTreeView = CType(Me.TreeView, SipTreeView)
                    Return tvSipView.SelectedNode Is Me
                Else
                    Return Me.TreeView.SelectedNode Is Me
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The plus/minus fields are reset before drawing because DrawPlusMinus fills some of them only
    ''' while they are still 0, and DrawLines treats 0 as "no box".
    ''' </summary>
    Public Sub OnDrawNode(ByVal g As Graphics)
        If Me.IsVisible = False Then Return
        Me.SetBounds(g)

        Me.plusMinusBorderT = 0
        Me.plusMinusBorderB = 0
        Me.plusMinusBorderR = 0
        Me.plusMinusMiddleX = 0
        Try
            DrawBackGround(g)
            DrawPlusMinus(g)
            DrawLines(g)
            DrawIcon(g)
            DrawText(g)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Public Property DrawSmallPoint() As Boolean
        Get
            Return meDrawSmallPoint
        End Get
        Set(ByVal value As Boolean)
            meDrawSmallPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Invalidates the full width of the tree view across this row, with a pixel of margin above
    ''' and two below, using the bounds from the last paint.
    ''' </summary>
    Public Sub Refresh()
        If Me.TreeView Is Nothing Then Return
        Dim clpRct As New Rectangle(meBounds.X - 1, meBounds.Y - 1, TreeView.Width, meBounds.Height + 3)
        Me.TreeView.Invalidate(clpRct)
    End Sub
    ''' <summary>
    ''' Level 2 with no scrolling gives indtSize 25, and the row starts at x = 25 + 25 = 50, because
    ''' the indent is added both in the constructor and afterwards. The row width is the text width
    ''' plus 30 plus the icon width, and the text starts 20 + icon width + 4 pixels to the right of
    ''' the row.
    ''' </summary>
    Protected Overridable Sub SetBounds(ByVal g As Graphics)
        Try
            Dim indtSize As Integer = Me.Level * 10 + 5
            Dim width As Integer = 20
            Dim strMes As SizeF
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                ' The text is measured with the tree view's font, although DrawText paints it with
                ' this node's Font.
                strMes = g.MeasureString(Me.Text, TreeView.Font, New Size(TreeView.DisplayRectangle.Width, Bounds.Height), sf, Me.Text.Length, 1)
            End Using
            Dim strFntSize As Integer = CInt(strMes.Width)
            Dim imgWidth As Integer = CInt(GetIconWidth())

            meBounds = New Rectangle(indtSize, Me.Bounds.Y, strFntSize + width + 10, Bounds.Height - 1)
            meBounds.X -= GetScrollPos(False)
            meBounds.X += indtSize
            meBounds.Width += imgWidth

            meTextBounds = meBounds
            meTextBounds.X += width
            ' Centres the measured text vertically, then nudges it down 2 pixels for rows taller
            ' than 16 and 1 pixel otherwise.
            meTextBounds.Y += (meTextBounds.Height / 2 - strMes.Height / 2)
            If meTextBounds.Height > 16 Then
                meTextBounds.Y += 2
            Else
                meTextBounds.Y += 1
            End If

            meIconBounds = meTextBounds
            meIconBounds.Width = imgWidth
            meIconBounds.X += 1
            meTextBounds.X += (imgWidth + 4)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Protected Overridable Function GetIconWidth() As Long
        Dim w As Long = 0
        Dim Img As Image = GetIcon()
        If Img IsNot Nothing Then
            w += Img.Width
        End If
        Return w
    End Function
    ''' <summary>
    ''' The selected image index is used while the node is selected or forced. A negative or
    ''' out-of-range index, or a missing tree view or image list, yields no icon.
    ''' </summary>
    Private Function GetIcon() As Image
        Try
            Dim imgIndx As Integer = Me.ImageIndex
            If IsSelected Or ForceSelection Then
                imgIndx = Me.SelectedImageIndex
            End If

            If imgIndx < 0 Then Return Nothing
            If TreeView Is Nothing Then
                Return Nothing
            Else
                If TreeView.ImageList Is Nothing Then
                    Return Nothing
                Else
                    If TreeView.ImageList.Images.Count > imgIndx Then
                        Return TreeView.ImageList.Images(imgIndx)
                    Else
                        Return Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function
    Protected Overridable Sub DrawIcon(ByVal g As Graphics)
        If meBounds.Width <= 0 Or meBounds.Height <= 0 Then Return
        Dim Img As Image = GetIcon()
        If Img Is Nothing Then Return

        ' The icon box inherits the text's downward nudge, so subtracting 2 or 1 here cancels it
        ' and centres the image within the row.
        Dim sgcut As Integer = CInt(meIconBounds.Height / 2 - Img.Height / 2)
        If meIconBounds.Height > 16 Then
            sgcut -= 2
        Else
            sgcut -= 1
        End If
        g.DrawImage(Img, meIconBounds.X, meIconBounds.Y + sgcut)
    End Sub

    ''' <summary>
    ''' Returns the connector X recorded at the last paint, which is 0 if the node has not been
    ''' drawn yet.
    ''' </summary>
    Public Function GetVerticleLinePos() As Integer
        Return plusMinusMiddleX
    End Function
    ''' <summary>
    ''' The horizontal connector runs from the expander's right edge, or from its centre X when no
    ''' box was drawn, to the icon. The vertical segments toward the previous and next siblings
    ''' start at the box's top and bottom edges when those are known, so they do not cross the box.
    ''' </summary>
    Protected Overridable Sub DrawLines(ByVal g As Graphics)
        Dim to_lft As Integer = meIconBounds.X
        Dim from_lft As Integer = to_lft - 5
        Dim half_ht As Integer = CInt(meBounds.Height / 2)
        Dim mid_ht As Integer = meBounds.Y + half_ht
        Dim blackColor As Color = Color.Gray

        Dim p As New Pen(blackColor)
        If Me.plusMinusBorderR > 0 Then
            from_lft = Me.plusMinusBorderR
        Else
            from_lft = plusMinusMiddleX
        End If
        g.DrawLine(p, from_lft, mid_ht, to_lft, mid_ht)

        from_lft = plusMinusMiddleX
        If HasNodeBefore(Me) Or HasParent(Me) Then
            If Me.plusMinusBorderT > 0 Then
                mid_ht = Me.plusMinusBorderT
            End If

            g.DrawLine(p, from_lft, mid_ht, from_lft, Me.Bounds.Y)
        End If

        If HasNodeAfter(Me) Then
            If Me.plusMinusBorderB > 0 Then
                mid_ht = Me.plusMinusBorderB
            End If
            g.DrawLine(p, from_lft, mid_ht, from_lft, Me.Bounds.Bottom)
        End If

        DrawParentLines(g, blackColor)
        p.Dispose()
    End Sub
    ''' <summary>
    ''' Each ancestor that has a following sibling still has a line running past this row, so its
    ''' connector X is drawn down through this row's full height.
    ''' </summary>
    Private Sub DrawParentLines(ByVal g As Graphics, ByVal clr As Color)
        Dim pnt As SipTreeNode = CType(Me.Parent, SipTreeNode)

        Dim p As New Pen(clr)
        While Not pnt Is Nothing
            If HasNodeAfter(pnt) Then
                Dim lft_from As Integer = pnt.GetVerticleLinePos()
                g.DrawLine(p, lft_from, Me.meBounds.Top, lft_from, meBounds.Bottom)
            End If
            pnt = CType(pnt.Parent, SipTreeNode)
        End While
        p.Dispose()
    End Sub
    Private Function HasParent(ByVal nde As SipTreeNode) As Boolean
        Return nde.Parent IsNot Nothing
    End Function
    Private Function HasNodeAfter(ByVal nde As SipTreeNode) As Boolean
        If Me.TreeView IsNot Nothing AndAlso Me.TreeView.Nodes.Count = 0 Then Return False
        Return nde.NextNode IsNot Nothing
    End Function
    ''' <summary>
    ''' The tree's first root node is treated as having nothing before it.
    ''' </summary>
    Private Function HasNodeBefore(ByVal nde As SipTreeNode) As Boolean
        If Me.TreeView IsNot Nothing Then
            If Me.TreeView.Nodes.Count = 0 Then Return False
            If nde Is Me.TreeView.Nodes(0) Then Return False
        End If
        Return nde.PrevNode IsNot Nothing
    End Function

    Private plusMinusBorderT As Integer = 0
    Private plusMinusBorderB As Integer = 0
    Private plusMinusBorderR As Integer = 0
    Private plusMinusMiddleX As Integer = 0

    Protected Overridable Sub DrawPlusMinus(ByVal g As Graphics)
        If meBounds.Width <= 0 Or meBounds.Height <= 0 Then Return

        Dim drwPlusMinus As Boolean = True
        If (Nodes.Count < 1 And meDrawSmallPoint = False) Then drwPlusMinus = False
        If Me.meSmallPoint Then drwPlusMinus = False

        Dim top As Integer = meBounds.Y
        Dim left As Integer = meBounds.X

        ' Rows taller than 16 centre the 16-pixel glyph area. For example, a 20-high row moves top
        ' down by 2.
        If meBounds.Height > 16 Then
            top += (meBounds.Height - 16) / 2
        End If

        ' An 8-by-8 box spanning left+7 to left+15 and top+4 to top+12, filled with the tree's
        ' back colour so lines behind it are hidden.
        If drwPlusMinus Then
            Using br As New SolidBrush(TreeView.BackColor)
                g.FillRectangle(br, left + 7, top + 4, 8, 8)
            End Using
            g.DrawLine(Pens.Gray, left + 8, top + 4, left + 14, top + 4)
            g.DrawLine(Pens.Gray, left + 7, top + 5, left + 7, top + 11)
            g.DrawLine(Pens.Gray, left + 15, top + 5, left + 15, top + 11)
            g.DrawLine(Pens.Gray, left + 8, top + 12, left + 14, top + 12)

            Me.plusMinusBorderR = left + 15
            Me.plusMinusBorderT = top + 4
            Me.plusMinusBorderB = top + 12
        End If
        If Nodes.Count > 0 Then
            Dim p1 As New Pen(Color.FromArgb(255, 41, 66, 114))
            ' The horizontal bar at top+8 is always drawn; the vertical bar at left+11 is added
            ' only when collapsed, turning the minus into a plus.
            g.DrawLine(p1, left + 9, top + 8, left + 13, top + 8)
            If Not IsExpanded Then
                g.DrawLine(p1, left + 11, top + 6, left + 11, top + 10)
            End If
            p1.Dispose()
        ElseIf meDrawSmallPoint Then
            ' Childless nodes get a 3-pixel dot. Its edges become the line anchors only if no box
            ' already set them.
            g.FillRectangle(Brushes.Black, left + 10, top + 7, 3, 3)
            If Me.plusMinusBorderR = 0 Then Me.plusMinusBorderR = left + 13
            If Me.plusMinusBorderT = 0 Then Me.plusMinusBorderT = top + 7
            If Me.plusMinusBorderB = 0 Then Me.plusMinusBorderB = top + 10
        End If
        Me.plusMinusMiddleX = left + 11

    End Sub
    Protected Overridable Sub DrawBackGround(ByVal g As Graphics)
        If meBounds.Width <= 0 Or meBounds.Height <= 0 Then Return
        ' With OnlyForceSelection set, the tree's selection is ignored and only ForceSelection
        ' highlights the node.
        If (IsSelected And Not Me.OnlyForceSelection) Or Me.ForceSelection Then
            Dim tcl As Color = Color.FromArgb(255, 255, 255, 240)
            Dim tcr As Color = Color.FromArgb(255, 255, 255, 215)
            Dim bcr As Color = Color.FromArgb(255, 255, 254, 175)
            Dim bcl As Color = Color.FromArgb(255, 252, 254, 160)
            Dim rct As Rectangle = GetSelBounds()
            RectangleFiller.FillRectangle(g, rct, tcl, tcr, bcr, bcl)
            Using selPen As New Pen(Color.FromArgb(244, 225, 155))
                g.DrawRectangle(selPen, rct)
            End Using
        Else
            Using br As New SolidBrush(TreeView.BackColor)
                g.FillRectangle(br, meBounds)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Starts 2 pixels left of the icon and keeps the row width, so the highlight covers both the
    ''' icon and the text.
    ''' </summary>
    Protected Overridable Function GetSelBounds() As Rectangle
        Return New Rectangle(meIconBounds.X - 2, meBounds.Y, meBounds.Width, meBounds.Height)
    End Function
    Protected Overridable Sub DrawText(ByVal g As Graphics)
        If meBounds.Width <= 0 Or meBounds.Height <= 0 Then Return
        Dim brClr As Color = Me.ForeColor
        ' A fully transparent colour, such as an unset Color, falls back to black so the text
        ' stays visible.
        If brClr.A = 0 Then brClr = Color.Black

        Using br As New SolidBrush(brClr), sf As New StringFormat(StringFormatFlags.NoWrap)
            g.DrawString(Me.Text, Font, br, meTextBounds, sf)
        End Using
    End Sub
    ''' <summary>
    ''' Any click left of the expander's right edge counts, including the indent area. If nothing
    ''' was drawn, the border stays 0 and this returns False.
    ''' </summary>
    Public Function IsPlusMinusClick(ByVal e As TreeNodeMouseClickEventArgs) As Boolean
        If e.X < Me.plusMinusBorderR Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsImageClick(ByVal e As TreeNodeMouseClickEventArgs) As Boolean
        Return Me.meIconBounds.Contains(e.X, e.Y)
    End Function
    ''' <summary>
    ''' Takes Y from the base bounds before testing, so the check follows the row's current vertical
    ''' position even when no repaint has happened since scrolling. X still comes from the last
    ''' paint.
    ''' </summary>
    Public Function ContainsPoint(ByVal p As Point) As Boolean
        meBounds.Y = MyBase.Bounds.Y
        If p.X >= meBounds.X And p.X <= meBounds.X + meBounds.Width And p.Y >= meBounds.Y And p.Y <= meBounds.Y + meBounds.Height Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Asks Win32 for the tree view's horizontal (0) or vertical (1) scroll position. Any failure
    ''' is reported and treated as 0.
    ''' </summary>
    Private Function GetScrollPos(ByVal isVert As Boolean) As Integer
        Dim pos As Integer = 0
        Try
            Dim vert As Integer = 0
            If isVert Then vert = 1
            pos = WindowsAPI.User32.GetScrollPos(TreeView.Handle, vert)
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
            pos = 0
        End Try
        Return pos
    End Function

End Class
End Namespace
