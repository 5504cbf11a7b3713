' Edit context menu (Undo, Cut, Copy, Paste, Delete, Select All) bound to one SipFlatTextBox. Each
' item's Name stores its numeric ItemType value as text. The click handler turns that name back
' into an ItemType and calls the matching editing method on the box's inner text control.
Imports System.Windows.Forms


Namespace Controls
Public Class StandardContextMenu
    Inherits SipContextMenu

    ''' <summary>
    ''' These numbers are stored as item names, so GetItemIndex and the click handler depend on them
    ''' staying unique.
    ''' </summary>
    Public Enum ItemType
        Undo = 1
        Cut = 2
        Copy = 3
        Paste = 4
        [Delete] = 5
        SelectAll = 6
    End Enum

    Private meTextBox As SipFlatTextBox = Nothing

    Public Sub New(inTextBox As SipFlatTextBox)
        MyBase.New()

        meTextBox = inTextBox

        AddItem("Undo", StandardContextMenu.ItemType.Undo)
        MyBase.Items.Add(New ToolStripSeparator())
        AddItem("Cut", StandardContextMenu.ItemType.Cut)
        AddItem("Copy", StandardContextMenu.ItemType.Copy)
        AddItem("Paste", StandardContextMenu.ItemType.Paste)
        AddItem("Delete", StandardContextMenu.ItemType.Delete)
        MyBase.Items.Add(New ToolStripSeparator())
        AddItem("Select All", StandardContextMenu.ItemType.SelectAll)
        ShowImageMargin = False
        ShowCheckMargin = False

    End Sub

    ''' <summary>
    ''' Appends by inserting at the current item count.
    ''' </summary>
    Public Sub AddItem(inText As String, key As Long)
        Me.InsertItem(inText, key, Me.Items.Count)
    End Sub

    Public Sub InsertItem(inText As String, key As Long, pos As Long)
        Me.Items.Insert(CInt(pos), Me.CreateItem(inText, key))
    End Sub

    ''' <summary>
    ''' Separators have no numeric name and are skipped. When the type is absent, it returns
    ''' Items.Count, e.g. 8 for the default six items plus two separators, which InsertItem can use
    ''' as an append position.
    ''' </summary>
    Public Function GetItemIndex(t As ItemType) As Long
        For i As Integer = 0 To Me.Items.Count - 1
            Dim tsi As ToolStripItem = Me.Items(i)
            If IsNumeric(tsi.Name) AndAlso Convert.ToInt32(tsi.Name) = t Then
                Return i
            End If
        Next
        Return Me.Items.Count
    End Function

    Private Function CreateItem(inText As String, key As Long) As ToolStripItem
        ' The key goes through ItemType to an integer string, so key 4 gets Name "4".
        Return New ToolStripMenuItem(CorrectText(inText)) With {.Name = GetStr(CType(CInt(key), ItemType))}
    End Function

    Private Function CorrectText(inText As String) As String
        Return "    " & inText
    End Function

    Private Function GetStr(t As ItemType) As String
        Return Convert.ToInt32(t).ToString()
    End Function

    Private Sub StandardContextMenu_ItemClicked(sender As Object, srcCtrl As System.Windows.Forms.Control, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Me.ItemClicked
        ' Maps the clicked item's numeric Name back to its ItemType.
        Dim ndx As ItemType = CType(Convert.ToInt32(sender.name), ItemType)
        If ndx = ItemType.Undo Then
            meTextBox.TextBox.Undo()
        ElseIf ndx = ItemType.Cut Then
            meTextBox.TextBox.Cut()
        ElseIf ndx = ItemType.Copy Then
            meTextBox.TextBox.Copy()
        ElseIf ndx = ItemType.Paste Then
            meTextBox.TextBox.Paste()
            ' After pasting, all text takes the box's own font and colours so pasted formatting
            ' does not remain. The caret then goes to the start with nothing selected.
            meTextBox.TextBox.SelectAll()
            meTextBox.TextBox.SelectionFont = meTextBox.TextBox.Font
            meTextBox.TextBox.SelectionColor = meTextBox.TextBox.ForeColor
            meTextBox.TextBox.SelectionBackColor = meTextBox.TextBox.BackColor
            meTextBox.TextBox.Select(0, 0)
        ElseIf ndx = ItemType.Delete Then
            ' Replaces the current selection with nothing; with no selection, the text is
            ' unchanged.
            meTextBox.TextBox.SelectedText = ""
        ElseIf ndx = ItemType.SelectAll Then
            meTextBox.TextBox.SelectAll()
        End If
    End Sub

End Class
End Namespace
