' Collects Synonym objects for a drag and, when the drag starts, packs them into the data object
' three ways. "search_phrase" receives an OR query, plain text receives one expression per line,
' and "Synonyms" receives the list itself. ProcessResult does nothing, because no temporary files
' are made.
Imports BELTETO.UO

Namespace BELTETO.TextHighlighting
Public Class SynonymDragHandler
    Inherits DragHandler

    Protected m_items As List(Of Synonym)

    Public Sub New()
        m_items = New List(Of Synonym)
    End Sub

    Public Overrides Sub AddItem(itm As Object)
        m_items.Add(itm)
    End Sub


    Public Overrides Sub GetDragData(data As DataObject, ByRef effect As DragDropEffects)
        Dim strSearch As String = ""
        Dim first As Boolean = False
        Dim text As String = ""
        For Each item As Synonym In m_items
            ' Only visible, non-regex expressions go into the query, but every expression goes
            ' into the plain text.
            If Not item.ExpressionIsRegEx And item.Visible Then
                ' first becomes True once a term has been written, so " OR " comes before each
                ' later term. For example, foo and bar baz give foo OR "bar baz".
                If first Then
                    strSearch &= " OR "
                End If
                If item.Expression.Contains(" ") Then
                    strSearch &= """" & item.Expression & """"
                Else
                    strSearch &= item.Expression
                End If
                first = True
            End If
            text &= item.Expression & vbNewLine
        Next
        data.SetData("search_phrase", strSearch)
        data.SetText(text)
        ' Stored with autoConvert False, so only the "Synonyms" format itself offers the list.
        data.SetData("Synonyms", False, m_items)
        effect = DragDropEffects.Copy Or DragDropEffects.Move
    End Sub


    Public Overrides Sub ProcessResult(effect As DragDropEffects)
    End Sub

End Class
End Namespace
