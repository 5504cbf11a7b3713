''' <summary>
''' A TreeView that repeats its ItemTemplate and ItemContainerStyle on every level, so a plain
''' DataTemplate and one TreeViewItem style serve the whole tree; the children of an item come from
''' the style (for instance a setter of ItemsSource).
''' </summary>
Public Class AdvancedTree
    Inherits TreeView

    Protected Overrides Function GetContainerForItemOverride() As DependencyObject
        Return New AdvancedTreeItem()
    End Function

    Protected Overrides Function IsItemItsOwnContainerOverride(item As Object) As Boolean
        Return TypeOf item Is AdvancedTreeItem
    End Function

    Protected Overrides Sub PrepareContainerForItemOverride(element As DependencyObject, item As Object)
        MyBase.PrepareContainerForItemOverride(element, item)
        AdvancedTreeItem.PassOn(Me, element)
    End Sub
End Class

''' <summary>
''' An item of the AdvancedTree; hands the tree's template and style on to its own items.
''' </summary>
Public Class AdvancedTreeItem
    Inherits TreeViewItem

    Protected Overrides Function GetContainerForItemOverride() As DependencyObject
        Return New AdvancedTreeItem()
    End Function

    Protected Overrides Function IsItemItsOwnContainerOverride(item As Object) As Boolean
        Return TypeOf item Is AdvancedTreeItem
    End Function

    Protected Overrides Sub PrepareContainerForItemOverride(element As DependencyObject, item As Object)
        MyBase.PrepareContainerForItemOverride(element, item)
        PassOn(Me, element)
    End Sub

    Friend Shared Sub PassOn(parent As ItemsControl, element As DependencyObject)
        Dim child = TryCast(element, AdvancedTreeItem)
        If child Is Nothing Then Return
        If child.ItemTemplate Is Nothing Then child.ItemTemplate = parent.ItemTemplate
        If child.ItemContainerStyle Is Nothing Then child.ItemContainerStyle = parent.ItemContainerStyle
    End Sub
End Class
