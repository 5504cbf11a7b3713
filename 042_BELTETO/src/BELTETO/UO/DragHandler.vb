Imports System.Windows.Forms

Namespace BELTETO.UO

    ''' <summary>
    ''' Drag source: collects the dragged items, fills the data object and is told the result.
    ''' </summary>
    Public MustInherit Class DragHandler

        Public MustOverride Sub AddItem(ByVal itm As Object)
        Public MustOverride Sub GetDragData(ByVal data As DataObject, ByRef effect As DragDropEffects)
        Public MustOverride Sub ProcessResult(ByVal effect As DragDropEffects)

        ''' <summary>
        ''' Runs the drag from the control and hands the outcome to ProcessResult.
        ''' </summary>
        Public Sub DoDragDrop(ByVal source As Control)
            Dim data As New DataObject
            Dim effect As DragDropEffects = DragDropEffects.None
            GetDragData(data, effect)
            ProcessResult(source.DoDragDrop(data, effect))
        End Sub

    End Class

End Namespace
