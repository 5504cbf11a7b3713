Imports Common.Diagnostics

Namespace Controls
Public Class SipContextMenu
    Inherits ContextMenuStrip

    '==========================================================================
    Public Enum CheckType As Integer
        NoCheck = 0
        Check = 1
        Radio = 2
        Image = 3
    End Enum

#Region " Properties and sub overrides "
    ''' <summary>
    ''' Shadows the base event so handlers also get SourceControl, the control the menu was opened
    ''' for. It is raised only for items that have no subitems and are not track items.
    ''' </summary>
    Public Shadows Event ItemClicked(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As ToolStripItemClickedEventArgs)
    ''' <summary>
    ''' Raised after an item's Checked value was flipped, either by a mouse click with the check
    ''' glyph visible or by Space. The sender is the item.
    ''' </summary>
    Public Event CheckClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
    ''' <summary>
    ''' Default style for every item without its own entry. It is read at each lookup, so changing
    ''' it takes effect at the next paint or click.
    ''' </summary>
    Public CheckStyle As CheckType = CheckType.Check
    ''' <summary>
    ''' Per-item style overrides keyed by item. The same instance is also returned by
    ''' SpecificItemCheckStyle.
    ''' </summary>
    Public meSpecificItemCheckStyle As New Dictionary(Of ToolStripItem, CheckType)

    '==========================================================================
    Protected Overrides Sub OnItemAdded(ByVal e As System.Windows.Forms.ToolStripItemEventArgs)
        MyBase.OnItemAdded(e)
        ' Only items added to this strip's own Items arrive here. Submenu items are hooked later
        ' in itm_DropDownOpening, so DropDownOpening is attached here to start that chain.
        If (TypeOf (e.Item) Is ToolStripMenuItem) Then
            With CType(e.Item, ToolStripMenuItem)
                AddHandler .DropDownOpening, AddressOf itm_DropDownOpening
                AddHandler .Click, AddressOf Item_Click
            End With
        End If
        ' Paint is hooked for every item type, separators included, because Item_Paint draws the
        ' whole item itself.
        AddHandler e.Item.Paint, AddressOf Item_Paint
    End Sub

    '==========================================================================
    Protected Overrides Sub OnItemClicked(ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        '------------------ Disable default activation ------------------
    End Sub

    '==========================================================================
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Space toggles the selected item in place and other keys keep base keyboard navigation.
        ' Example: a selected, unchecked Radio item becomes checked, its radio siblings are
        ' cleared and CheckClicked fires.
        If (e.KeyCode = Keys.Space) Then
            'Toggle checked state when pressing space
            For Each itm As ToolStripItem In Me.Items
                ' Only items in this strip's own Items are scanned. Items whose effective style is
                ' NoCheck are skipped, while Image items do toggle here.
                If (TypeOf (itm) Is ToolStripMenuItem) AndAlso (itm.Selected) AndAlso (GetItemCheckStyle(itm) <> CheckType.NoCheck) Then
                    CType(itm, ToolStripMenuItem).Checked = Not (CType(itm, ToolStripMenuItem).Checked)
                    SetRadioChecks(CType(itm, ToolStripMenuItem))
                    RaiseEvent CheckClicked(itm, New ToolStripItemClickedEventArgs(itm))
                End If
            Next
        Else
            MyBase.OnKeyDown(e)
        End If
    End Sub

    '==========================================================================
    Protected Overridable Sub Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '------------------ Handle click events ------------------
        Dim ia As New ToolStripItemClickedEventArgs(CType(sender, ToolStripItem))
        ' Decides whether the click is a command: an item with a dropdown only opens it and never
        ' raises ItemClicked.
        Dim itemHasSubitems As Boolean
        ' Records whether ItemClicked was raised, so the base OnItemClicked is forwarded in
        ' exactly those cases.
        Dim fireItemClicked As Boolean = False

        'try to cast the item as a ToolStripMenuItem. If we can't,
        'then we know it's a separator and has no subitems
        Try
            ' Click is also hooked on submenu items that are not ToolStripMenuItem, such as
            ' separators, so this cast can throw; the catch treats such items as leaves.
            If (CType(sender, ToolStripMenuItem).DropDownItems.Count = 0) Then
                itemHasSubitems = False
            Else
                itemHasSubitems = True
            End If
        Catch ex As Exception
            'If we can't cast to type ToolStripMenuItem 
            'then we know it's a separator and has no subitems
            ErrorReporting.ReportError(ex)
            itemHasSubitems = False
        End Try

        ' There are three outcomes. With a visible glyph, the click toggles and may also be a
        ' command. With a check column but no glyph (Image style, or a track item hiding its
        ' check), the click is a plain command. Without a check column, it is always a plain
        ' command when the item is a leaf.
        If Me.ShowCheckMargin And (GetItemCheckStyle(CType(sender, ToolStripItem)) <> CheckType.NoCheck) Then
            'Only CheckMargin visible
            If (IsCheckVisible(sender)) Then
                'CheckMargin is clicked
                With CType(sender, ToolStripMenuItem)
                    If (.Checked) Then
                        .Checked = False
                    Else
                        .Checked = True
                    End If
                    ' The other radio items are cleared whether this item is now checked or
                    ' unchecked, so a radio level can end with none checked.
                    SetRadioChecks(CType(sender, ToolStripMenuItem))
                End With
                ' CheckClicked fires on every click of an item with a visible glyph, even when the
                ' cursor was over the text.
                RaiseEvent CheckClicked(sender, ia)
                ' Only the horizontal position is tested (x from 6 to 18). Example: a click at
                ' x=12 only toggles; a click at x=80 on the text toggles and also raises
                ' ItemClicked.
                If Not (Me.InCheckArea(CType(sender, ToolStripItem), True)) Then
                    If Not (itemHasSubitems) And Not (Me.IsSipTrackToolItem(sender)) Then
                        fireItemClicked = True
                        RaiseEvent ItemClicked(sender, Me.SourceControl, ia)
                    End If
                End If
            Else
                ' This covers items in the check column whose glyph is not shown, which behave
                ' like plain commands.
                If Not (itemHasSubitems) And Not (Me.IsSipTrackToolItem(sender)) Then
                    fireItemClicked = True
                    RaiseEvent ItemClicked(sender, Me.SourceControl, ia)
                End If
            End If
        Else
            'No CheckMargin visible
            If Not (itemHasSubitems) And Not (Me.IsSipTrackToolItem(sender)) Then
                fireItemClicked = True
                RaiseEvent ItemClicked(sender, Me.SourceControl, ia)
            End If
        End If

        If fireItemClicked Then
            ' Reaches the base handling suppressed by the empty OnItemClicked override, only after
            ' this class's ItemClicked was raised.
            MyBase.OnItemClicked(ia)
        End If
    End Sub

    '==========================================================================
    Private Sub SetRadioChecks(ByVal inItm As ToolStripMenuItem)
        Try
            ' Only Radio items clear siblings; other styles leave the menu unchanged.
            If (GetItemCheckStyle(inItm) = CheckType.Radio) Then
                ' A top-level item (no OwnerItem) forms a group with this menu's Items. A submenu
                ' item forms a group with its parent's DropDownItems. Separators do not split a
                ' group.
                If (inItm.OwnerItem Is Nothing) Then
                    For Each itm As ToolStripItem In Me.Items
                        ' The clicked item is excluded by reference, and non-menu items are
                        ' skipped.
                        If (Object.ReferenceEquals(itm, inItm) = False) And (TypeOf (itm) Is ToolStripMenuItem) Then
                            ' Each sibling is tested by its own effective style, so Check items at
                            ' the same level keep their state.
                            If (Me.IsRadioItem(itm)) Then
                                CType(itm, ToolStripMenuItem).Checked = False
                            End If
                        End If
                    Next
                Else
                    ' If the owner is not a ToolStripMenuItem, nothing is cleared.
                    If (TypeOf (inItm.OwnerItem) Is ToolStripMenuItem) Then
                        With CType(inItm.OwnerItem, ToolStripMenuItem)
                            For Each itm As ToolStripItem In .DropDownItems
                                If (Object.ReferenceEquals(itm, inItm) = False) And (TypeOf (itm) Is ToolStripMenuItem) Then
                                    If (Me.IsRadioItem(itm)) Then
                                        CType(itm, ToolStripMenuItem).Checked = False
                                    End If
                                End If
                            Next
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    '==========================================================================
    Private Function IsRadioItem(ByVal itm As ToolStripItem) As Boolean
        ' An item with no per-item entry counts as a radio item only when the menu-wide style
        ' is Radio.
        Dim retVal As Boolean = (GetItemCheckStyle(itm) = CheckType.Radio)

        ' An entry for the item other than Radio makes it non-radio even when the menu-wide style
        ' is Radio.
        If Me.SpecificItemCheckStyle.ContainsKey(itm) Then
            If (Me.SpecificItemCheckStyle(itm) <> CheckType.Radio) Then
                retVal = False
            End If
        End If
        Return retVal
    End Function

    '==========================================================================
    Private Sub itm_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs every time a submenu opens. Removing each handler before adding it leaves one
        ' subscription per item however often the submenu opens, because RemoveHandler of a
        ' handler that was never added does nothing.
        With CType(sender, ToolStripMenuItem)
            For Each itm As ToolStripItem In .DropDownItems
                ' Hooks the item's own DropDownOpening, so its children are hooked in turn when it
                ' opens.
                Me.TryAddHandler(itm)
                RemoveHandler itm.Paint, AddressOf Item_Paint
                AddHandler itm.Paint, AddressOf Item_Paint
                RemoveHandler itm.Click, AddressOf Item_Click
                AddHandler itm.Click, AddressOf Item_Click
            Next
        End With
    End Sub

    '==========================================================================
    Private Sub TryAddHandler(ByVal itm As ToolStripItem)
        Try
            ' TryCast yields Nothing for non-menu items, which have no dropdown and are skipped.
            Dim miItem As ToolStripMenuItem = TryCast(itm, ToolStripMenuItem)
            If Not (miItem Is Nothing) Then
                RemoveHandler miItem.DropDownOpening, AddressOf itm_DropDownOpening
                AddHandler miItem.DropDownOpening, AddressOf itm_DropDownOpening
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
#End Region

#Region " Drawings "
    '==========================================================================
    Private Sub Item_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        '------------------ Draw each item ------------------
        Dim itm As Object = sender
        ' The style is read first; for separators it is unused because painting stops after the
        ' line.
        Dim itmCheckType As CheckType = GetItemCheckStyle(CType(itm, ToolStripItem))

        ' Fills the clip rectangle with a fixed light grey so the steps below start from a uniform
        ' background.
        Using bgBrush As New SolidBrush(Color.FromArgb(255, 240, 240, 240))
            e.Graphics.FillRectangle(bgBrush, e.ClipRectangle)
        End Using

        ' Separators get only the background and a line, so the casts to menu item below never see
        ' them.
        If (Me.IsSepItem(itm)) Then
            DrawSeparatror(e.Graphics, CType(itm, ToolStripSeparator))
            Exit Sub
        End If

        ' itm is typed Object, so Selected is resolved at run time. The highlight and border are
        ' drawn before the glyph, image and text so they stay underneath.
        If (itm.Selected) Then
            DrawBackground(e.Graphics, e.ClipRectangle)
            DrawRowBorder(e.Graphics, e.ClipRectangle)
        End If
        ' NoCheck and Image items get no glyph; an Image item's picture is placed by DrawImage.
        If (itmCheckType = CheckType.Check) Then
            DrawCheck(e.Graphics, CType(itm, ToolStripMenuItem))
        ElseIf (itmCheckType = CheckType.Radio) Then
            DrawRadio(e.Graphics, CType(itm, ToolStripMenuItem))
        End If
        DrawImage(e.Graphics, CType(itm, ToolStripItem))
        ' Track items show a slider and value label in place of their text.
        If (Me.IsSipTrackToolItem(itm)) Then
            DrawTrack(e.Graphics, CType(itm, SipMenuTrackItem))
        Else
            DrawText(e.Graphics, CType(itm, ToolStripItem))
        End If
        ' The arrow is drawn last and only for items that have subitems.
        DrawArrow(e.Graphics, CType(itm, ToolStripItem))
    End Sub

    '==========================================================================
    Private Sub DrawSeparatror(ByVal g As System.Drawing.Graphics, ByVal itm As ToolStripSeparator)
        Const leftIndent As Integer = 8
        ' The line runs from x=8 to Width-16 at mid height. Example: width 200, height 7 gives y =
        ' CInt(3.5) = 4 and a line from (8,4) to (184,4).
        Dim x2 As Integer = itm.Width - 16
        Dim y As Integer = CInt(itm.Height / 2)
        Dim fPen As Pen
        If (itm.Enabled) Then
            fPen = Pens.Gray
        Else
            fPen = Pens.Gray
        End If
        g.DrawLine(fPen, leftIndent, y, x2, y)
    End Sub

    '==========================================================================
    Private Sub DrawTrack(ByVal g As System.Drawing.Graphics, ByVal itm As SipMenuTrackItem)
        ' Starts at 8 and moves 25 px for each visible margin, the same as DrawText, so the track
        ' begins where text would.
        Dim leftIndent As Integer = 8
        Dim y_track As Integer = CInt(itm.Height / 2 - 2)
        Dim w_track As Integer = 0
        Dim w_value As Integer = 0
        Dim l As Integer
        Dim y As Integer
        Dim fSz As SizeF
        Dim rct As Rectangle
        Dim col As Color

        Using noWrap As New StringFormat(StringFormatFlags.NoWrap)
            ' Measures MaxValue's digits so the space for the value label fits the longest value.
            fSz = g.MeasureString(itm.MaxValue.ToString, itm.Font, Me.Size, noWrap, itm.MaxValue.ToString.Length, 1)
        End Using
        col = Color.Black
        If (itm.Enabled) Then
            col = Color.Black
        Else
            col = Color.Gray
        End If
        If (Me.ShowImageMargin) Then
            leftIndent += 25
        End If
        If (Me.ShowCheckMargin) Then
            leftIndent += 25
        End If

        ' Example: Width 200 with both margins (leftIndent 58) and a label 20 px wide gives
        ' w_track = 200 - 58 - 18 - 20 = 104.
        w_track = CInt(itm.Width - leftIndent - 18 - fSz.Width)

        ' In the same example the label starts at x = 200 - 14 - 20 = 166, 4 px after the track
        ' ends at 162.
        l = CInt(itm.Width - 14 - fSz.Width)
        y = CInt(itm.Height / 2 - fSz.Height / 2)

        'Track
        w_value = CInt((w_track - 2) / itm.MaxValue * itm.Value)
        ' The thumb is 3x10 px and is placed by Value/MaxValue along w_track-2. Example: MaxValue
        ' 100, Value 50, w_track 104 gives w_value 51 and thumb x 109.
        rct.Location = New Point(leftIndent + w_value, CInt(itm.Height / 2 - 5))
        rct.Size = New Size(3, 10)
        Using trackPen As New Pen(col), trackBrush As New SolidBrush(col)
            ' The track outline is 4 px high, starting 2 px above the item's vertical middle.
            g.DrawRectangle(trackPen, leftIndent, y_track, w_track, 4)
            g.DrawString(itm.Value.ToString, itm.Font, trackBrush, l, y)
            g.FillRectangle(trackBrush, rct)
        End Using
    End Sub

    '==========================================================================
    Private Sub DrawRadio(ByVal g As System.Drawing.Graphics, ByVal itm As ToolStripMenuItem)
        Dim x As Integer = 5
        ' Example: Height 22 gives y = 3. The glyph starts at x=5, the left edge of the x range
        ' used by InCheckArea.
        Dim y As Integer = CInt(itm.Height / 2 - 7 - 1)
        Dim img As Bitmap = Nothing

        ' A glyph is drawn only when IsCheckVisible, the same test Item_Click uses to toggle, so
        ' the check is clickable exactly where it is shown. Selected and Checked pick one of four
        ' images.
        If (IsCheckVisible(itm)) Then
            If (itm.Selected And itm.Checked) Then
                img = GlobMain.Glob2.Image.RadioBoxCheckedAct
            ElseIf (itm.Selected) Then
                img = GlobMain.Glob2.Image.RadioBoxUncheckedAct
            ElseIf (itm.Checked) Then
                img = GlobMain.Glob2.Image.RadioBoxCheckedNorm
            Else
                img = GlobMain.Glob2.Image.RadioBoxUncheckedNorm
            End If
            g.DrawImage(img, x, y, img.Width, img.Height)
        End If
    End Sub

    '==========================================================================
    Protected Overridable Sub DrawCheck(ByVal g As System.Drawing.Graphics, ByVal itm As ToolStripMenuItem)
        ' Overridable, so a derived menu can draw its own check glyph. Its layout and image choice
        ' follow the same rules as DrawRadio.
        Dim x As Integer = 5
        Dim y As Integer = CInt(itm.Height / 2 - 7 - 1)
        Dim img As Bitmap = Nothing

        If (IsCheckVisible(itm)) Then
            If (itm.Selected And itm.Checked) Then
                img = GlobMain.Glob2.Image.CheckBoxCheckedAct
            ElseIf (itm.Selected) Then
                img = GlobMain.Glob2.Image.CheckBoxUncheckedAct
            ElseIf (itm.Checked) Then
                img = GlobMain.Glob2.Image.CheckBoxCheckedNorm
            Else
                img = GlobMain.Glob2.Image.CheckBoxUncheckedNorm
            End If
            g.DrawImage(img, x, y, img.Width, img.Height)
        End If
    End Sub

    '==========================================================================
    Private Sub DrawArrow(ByVal g As System.Drawing.Graphics, ByVal itm As ToolStripItem)
        Dim b As Brush = Brushes.Black
        Dim r_x As Integer
        Dim r_y As Integer

        Try
            ' The cast throws for items that are not ToolStripMenuItem; the catch reports the
            ' error and nothing is drawn.
            If (CType(itm, ToolStripMenuItem).DropDownItems.Count > 0) Then
                r_x = CInt(itm.Width - 10)
                r_y = CInt(itm.Height / 2 - 3)
                If (itm.Enabled) Then
                    b = Brushes.Black
                Else
                    b = Brushes.Gray
                End If
                ' Example: Width 200 and Height 22 give the triangle (190,8), (190,16), (194,12),
                ' pointing right.
                Dim p(2) As Point
                p(0) = New Point(r_x, r_y)
                p(1) = New Point(r_x, r_y + 8)
                p(2) = New Point(r_x + 4, r_y + 4)
                g.FillPolygon(b, p)
            End If
        Catch ex As Exception
            'Itm is a Separator.... We ignore
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    '==========================================================================
    Private Sub DrawImage(ByVal g As System.Drawing.Graphics, ByVal itm As ToolStripItem)
        Const leftIndent As Integer = 6

        ' An Image-style item's picture sits at x=6, in the check column, whatever the margins.
        ' Other items draw their image only when ShowImageMargin is set, 25 px further right if
        ' the check margin is shown.
        If (Me.GetItemCheckStyle(itm) = CheckType.Image) Then
            'Iamge=Check
            If Not (itm.Image Is Nothing) Then
                g.DrawImage(itm.Image, leftIndent, 2, itm.Image.Width, itm.Image.Height)
            End If
        Else
            'Normal
            Dim l As Integer = leftIndent
            If (Me.ShowCheckMargin) Then
                l += 25
            End If
            If Not (itm.Image Is Nothing) Then
                If (Me.ShowImageMargin) Then
                    g.DrawImage(itm.Image, l, 2, itm.Image.Width, itm.Image.Height)
                End If
            End If
        End If
    End Sub

    '==========================================================================
    Private Sub DrawText(ByVal g As System.Drawing.Graphics, ByVal itm As ToolStripItem)
        ' ConvertText maps Nothing to "" so MeasureString and Equals below get a string.
        Dim txt As String = ConvertText(itm.Text)
        Const leftIndent As Integer = 8
        ' Starts at 8, plus 25 per visible margin: both margins put the text at x=58.
        Dim l As Integer = leftIndent
        Dim noWrap As New StringFormat(StringFormatFlags.NoWrap)
        Dim fSz As SizeF = g.MeasureString(txt, itm.Font, Me.Size, noWrap, txt.Length, 1)
        Dim y As Integer = CInt(itm.Height / 2 - fSz.Height / 2)
        Dim fPen As Pen
        Dim fBrush As Brush

        ' Enabled items use a new pen and brush in ForeColor that are disposed at the end.
        ' Disabled items use the shared Gray pen and brush, which must not be disposed, hence the
        ' matching test at the end.
        If (itm.Enabled) Then
            fPen = New Pen(itm.ForeColor)
            fBrush = New SolidBrush(itm.ForeColor)
        Else
            fPen = Pens.Gray
            fBrush = Brushes.Gray
        End If
        If (Me.ShowImageMargin) Then
            l += 25
        End If
        If (Me.ShowCheckMargin) Then
            l += 25
        End If

        ' This exact text draws ")" followed by a drawn hook: a short stub, a 9 px drop, a 6 px
        ' line back to the left, and two short diagonals making a left-pointing arrowhead.
        If (txt.Equals("#rbrckt#")) Then
            txt = ")"
            fSz = g.MeasureString(txt, itm.Font, Me.Size, noWrap, txt.Length, 1)
            y = CInt(itm.Height / 2 - fSz.Height / 2)
            g.DrawString(txt, itm.Font, fBrush, New Point(l, y - 1))
            g.DrawLine(fPen, l + fSz.Width - 3, y + 1 + fSz.Height / 3, l + fSz.Width, y + 1 + fSz.Height / 3)
            g.DrawLine(fPen, l + fSz.Width, y + 1 + fSz.Height / 3, l + fSz.Width, y + 10 + fSz.Height / 3)
            g.DrawLine(fPen, l + fSz.Width - 6, y + 10 + fSz.Height / 3, l + fSz.Width, y + 10 + fSz.Height / 3)
            g.DrawLine(fPen, l + fSz.Width - 6, y + 10 + fSz.Height / 3, l + fSz.Width - 4, y + 8 + fSz.Height / 3)
            g.DrawLine(fPen, l + fSz.Width - 6, y + 10 + fSz.Height / 3, l + fSz.Width - 4, y + 12 + fSz.Height / 3)
        Else
            g.DrawString(txt, itm.Font, fBrush, New Point(l, y))
        End If
        noWrap.Dispose()
        If (itm.Enabled) Then
            fPen.Dispose()
            fBrush.Dispose()
        End If
    End Sub

    '==========================================================================
    Private Function ConvertText(ByVal inText As String) As String
        ' Nothing compares equal to "" here in Visual Basic, so both become "".
        If (inText = Nothing) Then
            inText = ""
        End If
        Return (inText)
    End Function

    '==========================================================================
    Private Sub DrawBackground(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
        ' Highlight for the selected row: four pale yellow shades are passed to
        ' RectangleFiller.FillRectangle over the item's clip rectangle.
        Dim c1 As Color = Color.FromArgb(255, 255, 255, 240)
        Dim c2 As Color = Color.FromArgb(255, 255, 255, 215)
        Dim c3 As Color = Color.FromArgb(255, 255, 254, 175)
        Dim c4 As Color = Color.FromArgb(255, 252, 254, 160)

        RectangleFiller.FillRectangle(g, r, c1, c2, c3, c4)
    End Sub

    '==========================================================================
    Private Sub DrawRowBorder(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
        '------------------ Draw rectangle for border ------------------
        Using p As New Pen(Color.FromArgb(244, 225, 100))
            ' Only the top and bottom edges are drawn, from x=0, using the rectangle's width and
            ' height but not its position.
            g.DrawLine(p, 0, 0, r.Width, 0)
            g.DrawLine(p, 0, r.Height - 1, r.Width, r.Height - 1)
        End Using
    End Sub
#End Region

#Region " Check area "
    '==========================================================================
    Private Function InCheckArea(ByVal itm As ToolStripItem) As Boolean
        ' This overload tests both axes, x against the glyph column and y against the glyph's
        ' height.
        Return (InCheckArea(itm, False))
    End Function

    '==========================================================================
    Protected Function InCheckArea(ByVal itm As ToolStripItem, ByVal checkOnlyX As Boolean) As Boolean
        ' Example: Height 22 gives y_chk 4, so y must be 5 to 19.
        Dim y_chk As Integer = CInt(itm.Height / 2 - 7)
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim yi As Integer = 0

        x = itm.Owner.PointToClient(Cursor.Position).X
        ' The item's top is taken as the sum of the heights of the items before it in its owner.
        ' Example: heights 22, 7 before it give 29, so y is measured from the item's top.
        For i As Integer = 0 To itm.Owner.Items.Count - 1
            If (Object.ReferenceEquals(itm, itm.Owner.Items(i))) Then
                Exit For
            End If
            yi += itm.Owner.Items(i).Height
        Next
        y = itm.Owner.PointToClient(Cursor.Position).Y - yi

        Dim retVal As Boolean = False
        If (checkOnlyX) Then
            ' The bounds are strict: x from 6 to 18 counts as the check column.
            retVal = ((x > 5) And (x < 19))
        Else
            retVal = ((x > 5) And (x < 19) And (y > y_chk) And (y < (y_chk + 16)))
        End If
        Return (retVal)
    End Function
#End Region

#Region " Misc "
    '==========================================================================
    Public ReadOnly Property SpecificItemCheckStyle() As Dictionary(Of ToolStripItem, CheckType)
        Get
            ' This returns the same dictionary as the public field, so entries added through
            ' either are seen by GetItemCheckStyle.
            Return (meSpecificItemCheckStyle)
        End Get
    End Property

    '==========================================================================
    Private Function GetItemCheckStyle(ByVal itm As ToolStripItem) As CheckType
        '------------------ Get item check style ------------------
        Dim retVal As CheckType
        If (meSpecificItemCheckStyle.ContainsKey(itm)) Then
            retVal = meSpecificItemCheckStyle(itm)
        Else
            retVal = CheckStyle
        End If
        Return (retVal)
    End Function

    '==========================================================================
    Private Function IsCheckVisible(ByVal itm As Object) As Boolean
        Dim ret As Boolean = False

        ' True only for Check or Radio style with the check margin shown; a track item also needs
        ' ShowCheck. Image style never counts, so its clicks are plain commands.
        If (GetItemCheckStyle(CType(itm, ToolStripItem)) = CheckType.Check) Or (GetItemCheckStyle(CType(itm, ToolStripItem)) = CheckType.Radio) Then
            If (Me.ShowCheckMargin) Then
                ret = True
                'Is Sip Track
                If (TypeOf (itm) Is SipMenuTrackItem) Then
                    If (CType(itm, SipMenuTrackItem).ShowCheck) Then
                        ret = True
                    Else
                        ret = False
                    End If
                End If
            Else
                ret = False
            End If
        Else
            ret = False
        End If

        Return (ret)
    End Function

    '==========================================================================
    Private Function IsSipTrackToolItem(ByVal itm As Object) As Boolean
        Dim ret As Boolean = False
        ' Track items never raise ItemClicked and draw a slider instead of text.
        If (TypeOf (itm) Is SipMenuTrackItem) Then
            ret = True
        Else
            ret = False
        End If
        Return (ret)
    End Function

    '==========================================================================
    Private Function IsSepItem(ByVal itm As Object) As Boolean
        Dim ret As Boolean = False
        ' Separators are painted as a line only and stop Item_Paint early.
        If (TypeOf (itm) Is ToolStripSeparator) Then
            ret = True
        Else
            ret = False
        End If
        Return (ret)
    End Function
#End Region

End Class
End Namespace
