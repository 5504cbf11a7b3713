' Handles drops onto a schema by testing formats in a fixed order, and the first format present
' wins. "SynonymGroups" moves the groups into this schema. "Synonyms" builds a new group around
' them and shows its dialog. Text becomes a new group of parsed synonyms, also with a dialog.
' Dropped files are imported with INAVHL. The order matters because SynonymGroupDragHandler
' supplies groups, text and temp files together, so an in-application drag moves the groups
' instead of importing copies. With isDrop False, only the effect is reported.
Imports BELTETO.UO
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class SynonymGroupDropHandler
    Inherits DropHandler

    Public Sub New(ByVal s As Schema)
        m_schema = s
    End Sub


    ''' <summary>
    ''' Drophandling für SynonymGroup
    ''' </summary>
    Public Overloads Overrides Function HandleDrop(ByVal isDrop As Boolean, _
                                        ByVal data As System.Windows.Forms.IDataObject, _
                                        ByVal keystate As Integer, _
                                        ByRef effect As System.Windows.Forms.DragDropEffects) As Boolean

        If data.GetDataPresent("SynonymGroups") Then
            If isDrop Then
                ' autoConvert True is passed here, while the drag handler stored the list with
                ' False.
                Dim grps As List(Of SynonymGroup) = data.GetData("SynonymGroups", True)

                For Each grp As SynonymGroup In grps
                    ' Assigning Schema moves each dropped group into this schema, hence the Move
                    ' effect.
                    grp.Schema = m_schema
                Next
            End If
            effect = DragDropEffects.Move
            Return True
        End If
        If data.GetDataPresent("Synonyms") Then
            If isDrop Then
                Dim syns As List(Of Synonym) = data.GetData("Synonyms", True)
                Dim synGrp As New SynonymGroup(m_schema, "Dropped synonyms", syns)
                Dim res As DialogResult = synGrp.ShowDialog(True)
                ' Cancelling the dialog clears the new group's Schema, so nothing is added.
                If res = Windows.Forms.DialogResult.Cancel Then
                    synGrp.Schema = Nothing
                End If
            End If
            effect = DragDropEffects.Move
            Return True
        End If
        If data.GetDataPresent(DataFormats.Text) Then
            If isDrop Then
                Dim txt As String = data.GetData(DataFormats.Text).ToString
                Dim synGrp As SynonymGroup = m_schema.CreateNewItem
                synGrp.Name = "Dropped Text Elements"
                ' The text is split into synonyms of the new group, and cancelling the dialog
                ' removes the group again.
                SynonymGroup.GetSynonymsFromText(txt, synGrp)
                If synGrp.ShowDialog(True) = DialogResult.Cancel Then
                    synGrp.Schema = Nothing
                End If
            End If
            effect = DragDropEffects.Copy
            Return True
        End If

        If data.GetDataPresent(DataFormats.FileDrop) Then
            If isDrop Then
                Dim files As String() = data.GetData(DataFormats.FileDrop)
                For Each file As String In files
                    ' Paths that do not exist as files, such as folders, are skipped, and each
                    ' existing file's groups are placed in this schema.
                    If IO.File.Exists(file) Then

                        Dim inav As New INAVHL(file)
                        Dim grps As SynonymGroup() = inav.Import
                        For Each seg As SynonymGroup In grps
                            seg.Schema = m_schema
                        Next
                    End If

                Next
            End If
            effect = DragDropEffects.Copy
            Return True
        End If

        Dim formats As String() = data.GetFormats()


        Return MyBase.HandleDrop(isDrop, data, keystate, effect)
    End Function

    Protected m_schema As Schema
End Class
End Namespace
