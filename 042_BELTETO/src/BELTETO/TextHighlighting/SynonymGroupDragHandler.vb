' Collects synonym groups for a drag and fills the data object with an OR query of their terms,
' plain text, and the group list under "SynonymGroups". Each group is also exported to a temporary
' .inavsg file through INAVHL, and the files are offered as a file drop list. ProcessResult
' deletes those files after the drag, so it relies on GetDragData having created m_files first.
Imports BELTETO.UO

Namespace BELTETO.TextHighlighting
Public Class SynonymGroupDragHandler
    Inherits DragHandler

    Protected m_items As List(Of SynonymGroup)
    Protected m_files As System.Collections.Specialized.StringCollection

    Public Sub New()
        m_items = New List(Of SynonymGroup)
    End Sub

    Public Overrides Sub AddItem(itm As Object)
        ' Items that are not a SynonymGroup are dropped silently.
        Dim sg As SynonymGroup = TryCast(itm, SynonymGroup)
        If sg IsNot Nothing Then
            m_items.Add(sg)
        End If

    End Sub


    Public Overrides Sub GetDragData(data As DataObject, ByRef effect As DragDropEffects)
        Dim strSearch As String = ""
        Dim first As Boolean = False
        Dim text As String = ""
        Dim sg As SynonymGroup
        For Each sg In m_items
            For Each item As Synonym In sg.GetAllItems()
                ' A term enters the query only if its group and the synonym are both visible and
                ' it is not a regex. The plain text still lists every expression.
                If sg.Visible AndAlso (Not item.ExpressionIsRegEx And item.Visible) Then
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

        Next

        data.SetData("search_phrase", strSearch)
        data.SetText(text)

        m_files = New System.Collections.Specialized.StringCollection

        Dim fileName As String
        For Each sg In m_items
            ' The group name becomes the file name in the temp folder. CleanFilename then replaces
            ' characters such as / and ?, so a group named A/B yields A_B.inavsg while the path's
            ' backslashes stay.
            fileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & sg.Name & ".inavsg"
            fileName = FileTools.CleanFilename(fileName)
            Dim inav As New INAVHL(fileName)
            Dim grps(0) As SynonymGroup
            grps(0) = sg
            ' Only files whose export succeeded are offered and later deleted.
            If inav.TryExport(grps) Then
                m_files.Add(fileName)
            End If
        Next
        ' The file drop list is set only when at least one export worked, so an empty list is
        ' never offered.
        If m_files.Count > 0 Then
            data.SetFileDropList(m_files)
        End If

        data.SetData("SynonymGroups", False, m_items)
        effect = DragDropEffects.Copy Or DragDropEffects.Move
    End Sub


    Public Overrides Sub ProcessResult(effect As DragDropEffects)
        Dim fileName As String
        For Each fileName In m_files
            System.IO.File.Delete(fileName)
        Next
    End Sub

End Class
End Namespace
