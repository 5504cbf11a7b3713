' Wraps a Windows Forms drag so the cursor shows a text label for the kind of object being
' dragged. The caller passes a DragDropTypeOrder, and its Normal type picks the label set on the
' cursor before the drag. The cursor's GiveFeedback handler restores that label whenever
' ActDragType differs from Normal.
Imports System.Windows.Forms
Imports Common.Tools


Public Class DragDropManager
    Public Enum DragDropType
        NotSet
        ResultSet
        SearchObject
        PublicSegment
    End Enum

    ''' <summary>
    ''' Last type whose label the feedback handler applied; it starts as NotSet, so the first
    ''' feedback event resets the cursor unless Normal is also NotSet.
    ''' </summary>
    Public ActDragType As DragDropType = DragDropType.NotSet
    Private WithEvents meCursor As New Common.Tools.Cursor
    Private dragDropOrder As DragDropTypeOrder

    Public Class DragDropTypeOrder
        Public Normal As DragDropType = DragDropType.SearchObject
        Public ControlDown As DragDropType = DragDropType.NotSet
        Public Sub New(ByVal inNormal As DragDropType, ByVal inControlDown As DragDropType)
            Normal = inNormal
            ControlDown = inControlDown
        End Sub
    End Class

    Public Sub DoDragDrop(ByVal inCtrl As Control, ByVal d As DataObject, ByVal ddOrder As DragDropTypeOrder)
        dragDropOrder = ddOrder
        meCursor.SetDragCursor(inCtrl, GetDragDropText(dragDropOrder.Normal))
        ' Starts the drag with every effect allowed, so the drop target decides whether to copy,
        ' move or link.
        inCtrl.DoDragDrop(d, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Sets only the stored order and the cursor; the caller starts the drag itself.
    ''' </summary>
    Public Sub DoDragDrop(ByVal inCtrl As Control, ByVal ddOrder As DragDropTypeOrder)
        dragDropOrder = ddOrder
        meCursor.SetDragCursor(inCtrl, GetDragDropText(dragDropOrder.Normal))
    End Sub

    Private Sub meCursor_GiveFeedback(ByVal senderObj As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles meCursor.GiveFeedback
        Dim tControl As Control = CType(senderObj, Control)

        If ActDragType <> dragDropOrder.Normal Then
            meCursor.SetDragCursor(tControl, GetDragDropText(dragDropOrder.Normal))
            ActDragType = dragDropOrder.Normal
        End If
    End Sub

    ''' <summary>
    ''' NotSet, or any value without a label, yields an empty string.
    ''' </summary>
    Private Function GetDragDropText(ByVal tDragDrop As DragDropType) As String
        If tDragDrop = DragDropType.SearchObject Then
            Return "Search"
        Else
            If tDragDrop = DragDropType.ResultSet Then
                Return "Result Set"
            Else
                If tDragDrop = DragDropType.PublicSegment Then
                    Return "Public Segment"
                Else
                    Return ""
                End If
            End If
        End If
    End Function

End Class
