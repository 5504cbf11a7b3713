' Builds a two-row ribbon: a gray top row of menu buttons, and a white row beneath it that shows
' the item buttons of the selected menu. Menus and items are registered by name in dictionaries.
' Each menu's items live in their own fill-docked panel, which is swapped into the item row when
' that menu is selected by a click or by SelectMenu. Clicking an item raises ItemClicked with that
' control, while clicking a menu only switches the item row. RectangleFiller separately paints a
' rectangle as two stacked vertical gradients, lower half first and upper half over it.
Option Explicit On
Imports Common.Controls
Imports Common.Diagnostics

Namespace Controls
Public Class RectangleFiller
    ''' <summary>
    ''' The lower half is painted first so that the upper half's gradient covers the one row where
    ''' the two halves overlap.
    ''' </summary>
    Public Shared Sub FillRectangle(ByVal g As Graphics, ByVal rect As Rectangle, ByVal c1 As Color, ByVal c2 As Color, ByVal c3 As Color, ByVal c4 As Color)
        FillSecondHalf(g, rect, c3, c4)
        FillFirstHalf(g, rect, c1, c2)
    End Sub

    Public Shared Sub FillRectangle(ByVal g As Graphics, ByVal rect As Rectangle)
        ' The default shading runs from light gray at the top to a darker gray at the bottom.
        Dim c1 As Color = Color.FromArgb(255, 242, 242, 242)
        Dim c2 As Color = Color.FromArgb(255, 235, 235, 235)
        Dim c3 As Color = Color.FromArgb(255, 221, 221, 221)
        Dim c4 As Color = Color.FromArgb(255, 209, 209, 209)
        FillSecondHalf(g, rect, c3, c4)
        FillFirstHalf(g, rect, c1, c2)
    End Sub

    Private Shared Sub FillFirstHalf(ByVal g As Graphics, ByVal rect As Rectangle, ByVal c1 As Color, ByVal c2 As Color)
        ' fill the first half of the rectangle in a gradient
        Try

            ' CInt rounds halves to even, so for a height of 21 this half is 10 rows tall, and for
            ' 23 it is 12.
            Dim rectThisSide As New Rectangle(rect.X, rect.Y, rect.Width, CInt(rect.Height / 2))

            Dim gradientBrush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush( _
            rectThisSide, c1, c2, Drawing2D.LinearGradientMode.Vertical)

            g.FillRectangle(gradientBrush, rectThisSide)
            gradientBrush.Dispose()
        Catch ex As Exception
            ' Drawing errors are reported and swallowed, so the other half is still drawn. For
            ' example, a height of 1 gives this half zero rows, and the gradient brush rejects a
            ' zero-height rectangle.
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Shared Sub FillSecondHalf(ByVal g As Graphics, ByVal rect As Rectangle, ByVal c1 As Color, ByVal c2 As Color)
        ' fill the second half of the rectangle in a gradient
        Try
            ' This half starts one row above the midpoint and runs to the bottom edge. For a height of
            ' 22 the upper half covers rows 0 to 10 and this one covers rows 10 to 21.
            Dim rectThisSide As New Rectangle(rect.X, rect.Y + CInt(rect.Height / 2) - 1, rect.Width, rect.Height - CInt(rect.Height / 2) + 1)

            Dim gradientBrush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush( _
            rectThisSide, c1, c2, Drawing2D.LinearGradientMode.Vertical)

            g.FillRectangle(gradientBrush, rectThisSide)
            gradientBrush.Dispose()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
End Class

''' <summary>
''' Panel that hosts the ribbon. Callers add menus, then items under a menu name, and handle
''' ItemClicked.
''' </summary>
Public Class SipRibbonMenu
    Inherits Panel
    Public Event ItemClicked(ByVal itm As Control)
    Private mItemMenuBG As SipControlBackGround
    Private mMenuList As New SipRibbonMenuList
    Private mItemList As New SipRibbonItemList
    Private mItemPanelList As New Dictionary(Of String, Panel)
    Private mMenuPanel As New Panel, mItemPanel As New Panel
    ''' <summary>
    ''' Seed for the names given to unnamed controls. It is incremented before each use, so the
    ''' first generated name begins with -9999998.
    ''' </summary>
    Private mCtrlNameIdx As Integer = -9999999
    ''' <summary>
    ''' Name of the menu whose items the item row shows. The first menu added sets it.
    ''' </summary>
    Private mSecletedMenu As String = ""
    Public Sub New()
        CreatePanels()
    End Sub


    Private Sub CreatePanels()
        mMenuPanel.Height = 22
        mMenuPanel.Dock = DockStyle.Top

        mItemPanel.Height = 22
        mItemPanel.Dock = DockStyle.Top
        mMenuPanel.BackColor = Color.FromArgb(255, 242, 242, 242)
        mItemPanel.BackColor = Color.White
        ' Top-docked controls added later are docked first, so adding the menu panel last keeps it
        ' above the item row.
        Controls.Add(mItemPanel)
        Controls.Add(mMenuPanel)
    End Sub

    Public Overloads Function AddMenu(ByVal inText As String, ByVal inName As String) As Control
        Return AddMenu(inText, inName, False)
    End Function

    Public Overloads Function AddMenu(ByVal inText As String, ByVal inName As String, ByVal highlighted As Boolean) As Control
        Return AddMenu(CreateStdMenuControl(inText, inName, highlighted))
    End Function

    Public Overloads Function AddMenu(ByVal ctrl As Control) As Control
        ' Checked before the add so that only the first menu is selected automatically.
        Dim first As Boolean = mMenuList.Count = 0
        CorrectCtrl(ctrl)
        ' Dictionary.Add throws on a name already used, before the control reaches the panel.
        mMenuList.Add(ctrl.Name, ctrl)
        mMenuPanel.Controls.Add(ctrl)
        ' Moving each new control to the front makes it dock last, so left-docked controls line up
        ' left to right in the order they were added.
        mMenuPanel.Controls.SetChildIndex(ctrl, 0)
        If first Then
            mSecletedMenu = ctrl.Name
            SetMenuSelected(ctrl.Name)
        End If
        AddHandler ctrl.Click, AddressOf Menu_Click
        Return ctrl
    End Function

    Private Function CreateStdMenuControl(ByVal inText As String, ByVal inName As String, ByVal highlighted As Boolean) As Control
        Dim menuCtrl As New SipToolStripDropDownButtonControl
        menuCtrl.Name = inName
        menuCtrl.Text = inText
        menuCtrl.BackColor = Color.Transparent
        menuCtrl.BackGroundStyle = SipToolStripDropDownButtonControl.SipToolButtonBGStyle.flat
        menuCtrl.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.normal
        menuCtrl.Dock = DockStyle.Left
        menuCtrl.DropDownStyle = SipDropDownButton.SipDropDownButtonStyle.DropDownButton
        menuCtrl.FixedBackColor = Color.Transparent
        menuCtrl.FixedText = True
        menuCtrl.IsForToolStrip = True
        menuCtrl.PaintBorder = True
        ' Width is the measured text plus 20 pixels of padding. The height of 22 matches the menu
        ' row.
        menuCtrl.Size = New Size((Tools.Text.GetTextSize(inText, menuCtrl.Font).Width) + 20, 22)
        menuCtrl.TextAlign = SipSimpleButton.SipButtonTextAlign.center
        If highlighted Then
            menuCtrl.FixedMStat = Constants.MouseState.hover
        End If
        Return menuCtrl
    End Function

    Public Function AddMenuItemSeparator(ByVal inMenuName As String) As Control
        ' The separator gets an empty name, so CorrectCtrl assigns it a generated one and a menu
        ' can hold several separators without a key clash.
        Return AddMenuItem(inMenuName, CreateStdMenuItemControl("", "", True))
    End Function

    Public Overloads Function AddMenuItem(ByVal inMenuName As String, ByVal inItemText As String, ByVal inItemName As String) As Control
        Return AddMenuItem(inMenuName, CreateStdMenuItemControl(inItemText, inItemName, False))
    End Function

    Public Overloads Function AddMenuItem(ByVal inMenuName As String, ByVal ctrl As Control) As Control
        CorrectCtrl(ctrl)
        ' Items may be registered under a name that no menu has yet. The first item for a name
        ' creates its dictionary and its fill-docked panel.
        If Not mItemList.ContainsKey(inMenuName) Then
            mItemList.Add(inMenuName, New Dictionary(Of String, Control))
            mItemPanelList.Add(inMenuName, New Panel)
            mItemPanelList(inMenuName).Dock = DockStyle.Fill
            mItemPanelList(inMenuName).BackColor = Color.Transparent
        End If
        mItemList(inMenuName).Add(ctrl.Name, ctrl)
        AddHandler ctrl.Click, AddressOf MenuItem_Click
        mItemPanelList(inMenuName).Controls.Add(ctrl)
        mItemPanelList(inMenuName).Controls.SetChildIndex(ctrl, 0)
        ' Shows the panel when its menu is already selected but the row is still empty, as when
        ' the first menu was auto-selected before its items existed. Later items join the already
        ' attached panel directly.
        If mSecletedMenu = inMenuName And mItemPanel.Controls.Count = 0 Then
            AddMenuItems(inMenuName)
        End If
        Return ctrl
    End Function

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only item clicks raise ItemClicked; menu clicks go to Menu_Click instead.
        RaiseEvent ItemClicked(CType(sender, Control))
    End Sub

    Private Sub CorrectCtrl(ByVal ctrl As Control)
        ctrl.Dock = DockStyle.Left
        If ctrl.Name.Length = 0 Then
            mCtrlNameIdx += 1
            ' Example: the first unnamed control, added at millisecond 345, is named
            ' "-9999998345".
            ctrl.Name = mCtrlNameIdx.ToString & Now.Millisecond.ToString
        End If
    End Sub

    Public Function CreateStdMenuItemControl(ByVal inText As String, ByVal inName As String, ByVal isSeparator As Boolean) As Control
        Dim btn As New SipToolStripButtonControl
        btn.Name = inName
        btn.Text = inText
        btn.Dock = DockStyle.Left
        btn.UseFixedBackColor = True
        btn.FixedBackColor = Color.White
        If isSeparator Then
            btn.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.separator
            btn.Size = New Size(5, 22)
            ' Disabled, so a separator raises no Click and never fires ItemClicked.
            btn.Enabled = False
        Else
            btn.Size = New Size((Tools.Text.GetTextSize(inText, btn.Font).Width) + 20, 22)
        End If
        Return btn
    End Function

    Private Sub Menu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender.Name is bound late. The clicked menu's name is also the key of its item panel.
        SelectMenu(CStr(sender.Name))
    End Sub

    Public Sub SelectMenu(ByVal inMenuName As String)
        ' The name is not checked against mMenuList. A name with no items just leaves the item row
        ' empty.
        mSecletedMenu = inMenuName
        AddMenuItems(inMenuName)
        SetMenuSelected(inMenuName)
    End Sub

    Private Sub SetMenuSelected(ByVal inMenuName As String)
        For Each ctrl As Control In mMenuList.Values
            If ctrl.Name = inMenuName Then
                If TypeOf ctrl Is SipToolStripDropDownButtonControl Then
                    ' The selected menu turns white to blend with the white item row beneath it,
                    ' while the others match the gray menu row. Controls of other types keep their
                    ' colors.
                    CType(ctrl, SipToolStripDropDownButtonControl).FixedBackColor = Color.White
                End If
            Else
                If TypeOf ctrl Is SipToolStripDropDownButtonControl Then
                    CType(ctrl, SipToolStripDropDownButtonControl).FixedBackColor = Color.FromArgb(255, 242, 242, 242)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only menus with at least one item have a panel; for any other name the item row is left
    ''' empty. Clear only detaches the old panel, which stays in mItemPanelList for reuse.
    ''' </summary>
    Private Sub AddMenuItems(ByVal inMenuName As String)
        mItemPanel.Controls.Clear()
        If mItemPanelList.ContainsKey(inMenuName) Then
            mItemPanel.Controls.Add(mItemPanelList(inMenuName))
        End If
    End Sub

End Class
''' <summary>
''' Menu controls keyed by their names.
''' </summary>
Public Class SipRibbonMenuList
    Inherits Dictionary(Of String, Control)
End Class

''' <summary>
''' For each menu name, that menu's item controls keyed by item name.
''' </summary>
Public Class SipRibbonItemList
    Inherits Dictionary(Of String, Dictionary(Of String, Control))
End Class

End Namespace
