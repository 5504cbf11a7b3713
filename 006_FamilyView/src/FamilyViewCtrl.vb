''' <summary>
''' Draws the families as a list: one row per family ([+]/[-] to show all its members, a check box
''' for all its documents, its representative document and the number of documents), and, when
''' opened, one row per visible document with its own check box. A click on a check box or a
''' document changes the selection; the family under the mouse is the hovered one. The control
''' takes the height of its rows.
''' </summary>
Public Class FamilyViewCtrl
    Inherits UserControl

    ''' <summary>
    ''' Each family header and each shown document takes one row of this height. OnPaint steps y by
    ''' it and stores it as each shown document's Height, which the hit tests then use.
    ''' </summary>
    Private Const RowHeight As Integer = 18
    ''' <summary>
    ''' Side of the drawn check boxes, and of the area OnMouseClick accepts as a click on one.
    ''' </summary>
    Private Const BoxSize As Integer = 12
    ''' <summary>
    ''' Family check boxes sit at this x, and document rows at twice it (40 px).
    ''' </summary>
    Private Const Indent As Integer = 20

    Private m_families As New List(Of Family)
    Private m_showFiled As Boolean
    Private m_showPublished As Boolean
    Private m_showTitle As Boolean
    Private m_tip As New ToolTip
    ''' <summary>
    ''' The document whose titles the tool tip shows now. OnMouseMove resets the tip text only when
    ''' the document under the mouse changes.
    ''' </summary>
    Private m_tipDoc As Document

    Public Sub New()
        ' Double buffering keeps the frequent Invalidate calls from hover changes from flickering.
        DoubleBuffered = True
        ' Selectable lets the Focus call in OnMouseDown give this control the keyboard focus.
        SetStyle(ControlStyles.Selectable, True)
    End Sub

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Families() As List(Of Family)
        Get
            Return m_families
        End Get
        Set(ByVal value As List(Of Family))
            ' The list reference is kept, so changes made to its families elsewhere show only
            ' after the next Invalidate.
            m_families = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Shows the filing date of each document.</summary>
    Public Property ShowFiled() As Boolean
        Get
            Return m_showFiled
        End Get
        Set(ByVal value As Boolean)
            m_showFiled = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Shows the publication date of each document.</summary>
    Public Property ShowPublished() As Boolean
        Get
            Return m_showPublished
        End Get
        Set(ByVal value As Boolean)
            m_showPublished = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Shows the (short) title of each document.</summary>
    Public Property ShowTitle() As Boolean
        Get
            Return m_showTitle
        End Get
        Set(ByVal value As Boolean)
            m_showTitle = value
            Invalidate()
        End Set
    End Property

    Private Function DocText(ByVal d As Document) As String
        ' Builds "CC DocNo Kd", then adds the filing date, the publication date and the first
        ' short title, each after three spaces. Each is added only when its flag is set and the
        ' value exists; Date.MinValue counts as no date.
        Dim t As String = d.CC & " " & d.DocNo & " " & d.Kd
        If m_showFiled AndAlso d.Filed <> Date.MinValue Then t &= "   " & d.Filed.ToShortDateString
        If m_showPublished AndAlso d.Published <> Date.MinValue Then t &= "   " & d.Published.ToShortDateString
        If m_showTitle AndAlso d.ShortTitle.Count > 0 Then t &= "   " & d.ShortTitle(0)
        Return t
    End Function

    Private Shared Function HasVisibleDoc(ByVal f As Family) As Boolean
        ' OnPaint and FamilyAt both use this test, so a family with no visible document is neither
        ' drawn nor clickable.
        Return f.AllDocs.Exists(Function(d) d.IsVisible)
    End Function

    Private Sub DrawBox(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal checked As Boolean, ByVal partly As Boolean)
        g.FillRectangle(SystemBrushes.Window, x, y, BoxSize, BoxSize)
        g.DrawRectangle(SystemPens.ControlDarkDark, x, y, BoxSize, BoxSize)
        ' A tick wins over the partial mark. The partial mark is a 7 px square (12 - 5) inset by 3
        ' px.
        If checked Then
            g.DrawLines(New Pen(ForeColor, 2), New Point() {New Point(x + 2, y + 6), New Point(x + 5, y + 9), New Point(x + 10, y + 3)})
        ElseIf partly Then
            g.FillRectangle(SystemBrushes.ControlDark, x + 3, y + 3, BoxSize - 5, BoxSize - 5)
        End If
    End Sub

    ''' <summary>Lays out and draws the visible families; positions are kept in the families and documents for the mouse.</summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim bold As New Font(Font, FontStyle.Bold)
        Dim y As Integer = 2
        For Each f As Family In m_families
            If Not HasVisibleDoc(f) Then Continue For
            Dim top As Integer = y
            Dim docs As List(Of Document) = f.AllDocs.FindAll(Function(d) d.IsVisible)
            ' The 8×8 expand box is stored for OnMouseClick. Its horizontal stroke is always
            ' drawn; the vertical stroke turns it into [+] while the family is closed.
            f.SetExpandPos(4, y + 4)
            g.DrawRectangle(SystemPens.ControlDarkDark, 4, y + 4, 8, 8)
            g.DrawLine(SystemPens.ControlText, 6, y + 8, 10, y + 8)
            If Not f.ShowAllMembers Then g.DrawLine(SystemPens.ControlText, 8, y + 6, 8, y + 10)
            f.SelectionXValue = Indent
            f.SelectionYValue = y + 2
            ' Only visible documents count here, so the box shows the partial mark when some but
            ' not all of them are selected.
            Dim anySel As Boolean = docs.Exists(Function(d) d.IsSelected)
            DrawBox(g, Indent, y + 2, f.AllSelected, anySel)
            Dim rep As Document = f.AllDocs.Find(Function(d) d.DocId = f.RepraesentDocId)
            ' If the representative DocId is not among the documents, the first visible one heads
            ' the row. The list cannot be empty, because families without a visible document were
            ' skipped above.
            If rep Is Nothing Then rep = docs(0)
            Dim head As String = DocText(rep) & "   (" & f.CountTotal & ")"
            g.DrawString(head, If(f.RepraesentativeSelected(f), bold, Font), If(f.Hover, SystemBrushes.HotTrack, SystemBrushes.ControlText), Indent + BoxSize + 6, y + 1)
            y += RowHeight
            For Each d As Document In docs
                If f.ShowAllMembers Then
                    d.SelectionXValue = 2 * Indent
                    d.SelectionYValue = y + 2
                    DrawBox(g, 2 * Indent, y + 2, d.IsSelected, False)
                    Dim t As String = DocText(d)
                    d.XPos = 2 * Indent + BoxSize + 6
                    d.YPos = y
                    d.Width = CInt(g.MeasureString(t, Font).Width)
                    d.Height = RowHeight
                    g.DrawString(t, If(d.DocId = f.RepraesentDocId, bold, Font), SystemBrushes.ControlText, d.XPos, y + 1)
                    y += RowHeight
                Else
                    ' A height of 0 marks the document as not laid out, so clicks and tool tips
                    ' ignore it while the family is closed.
                    d.Height = 0
                End If
            Next
            f.SetPosition(0, top)
            ' The family's bounds cover its header and its document rows, but not the 2 px gap
            ' after the separator. For example, an open family with 3 visible documents gets 18 +
            ' 3 × 18 = 72 px, and the next family starts 74 px lower.
            f.SetSize(Width, y - top)
            g.DrawLine(SystemPens.ControlLight, 0, y, Width, y)
            y += 2
        Next
        bold.Dispose()
        ' The height is set only when it differs, and never below 20. With no visible family, y
        ' stays 2 and the height becomes 20.
        If Height <> Math.Max(y, 20) Then Height = Math.Max(y, 20)
    End Sub

    Private Shared Function Inside(ByVal p As Point, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        ' Both edges are inclusive, so a 12 px box accepts 13 pixels across. Callers pass Height -
        ' 1 for document rows so that two adjacent rows never both match.
        Return p.X >= x AndAlso p.X <= x + w AndAlso p.Y >= y AndAlso p.Y <= y + h
    End Function

    Private Function FamilyAt(ByVal p As Point) As Family
        ' The lower bound is exclusive, so a point in the gap after a family hits no family.
        Return m_families.Find(Function(f) HasVisibleDoc(f) AndAlso p.Y >= f.PosY AndAlso p.Y < f.PosY + f.Height)
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Focus is taken before the base call, so MouseDown handlers already see the control
        ' focused.
        Focus()
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Left click: [+]/[-] opens or closes the family, its check box selects or deselects all its
    ''' visible documents, a document's check box or text toggles that document.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        Dim f As Family = FamilyAt(e.Location)
        If e.Button = MouseButtons.Left AndAlso f IsNot Nothing Then
            ' The expand box is tested first and the family check box second. Document rows are
            ' tested only while the family is open.
            If Inside(e.Location, f.ExpandX, f.ExpandY, 8, 8) Then
                f.ShowAllMembers = Not f.ShowAllMembers
            ElseIf Inside(e.Location, f.SelectionXValue, f.SelectionYValue, BoxSize, BoxSize) Then
                ' The new state is the opposite of AllSelected, so a partly selected family
                ' becomes fully selected. Hidden documents keep their state.
                f.IsSelected = Not f.AllSelected
                For Each d As Document In f.AllDocs
                    If d.IsVisible Then d.IsSelected = f.IsSelected
                Next
            ElseIf f.ShowAllMembers Then
                For Each d As Document In f.AllDocs
                    ' Both the document's check box and its text toggle it. Its Height from the
                    ' last paint decides whether it was laid out.
                    If d.Height > 0 AndAlso (Inside(e.Location, d.SelectionXValue, d.SelectionYValue, BoxSize, BoxSize) OrElse
                                             Inside(e.Location, d.XPos, d.YPos, d.Width, d.Height - 1)) Then
                        d.IsSelected = Not d.IsSelected
                    End If
                Next
            End If
            Invalidate()
        End If
        MyBase.OnMouseClick(e)
    End Sub

    ''' <summary>Marks the family under the mouse as hovered and shows the titles of the document under it.</summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim hovered As Family = FamilyAt(e.Location)
        Dim doc As Document = Nothing
        For Each f As Family In m_families
            ' Invalidating only on a change of hover avoids a repaint on every mouse move.
            If f.Hover <> (f Is hovered) Then
                f.SetHover(f Is hovered)
                Invalidate()
            End If
            For Each d As Document In f.AllDocs
                ' Only laid-out documents of the hovered family can show a tip. If rows
                ' overlapped, the last match would win.
                d.ShowToolTip = f Is hovered AndAlso d.Height > 0 AndAlso Inside(e.Location, d.XPos, d.YPos, d.Width, d.Height - 1)
                If d.ShowToolTip Then doc = d
            Next
        Next
        If doc IsNot m_tipDoc Then
            m_tipDoc = doc
            ' The titles are joined with line feeds, and an empty text removes the tip.
            m_tip.SetToolTip(Me, If(doc Is Nothing, "", String.Join(vbLf, doc.Title)))
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' Leaving the control clears the hover of every family, since OnMouseMove no longer runs.
        For Each f As Family In m_families
            f.SetHover(False)
        Next
        Invalidate()
    End Sub

End Class
