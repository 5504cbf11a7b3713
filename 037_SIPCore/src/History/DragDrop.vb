Imports System.Windows
Imports System.Windows.Controls

Namespace History
''' <summary>
''' Drags the selected history entry out of the history list: from the first column the entry itself
''' (format "shEntryToLoad", its id: the main window runs its search again), from the other columns
''' its result ("serverTabId", when the entry has one).
''' </summary>
Public Class DragDrop
    Public Shared Sub Start(ByVal grid As DataGrid, ByVal entryColumn As Boolean)
        Dim ety = TryCast(grid.SelectedItem, HistoryEntryViewModel)
        If ety Is Nothing Then Return
        Dim data As New DataObject()
        If entryColumn OrElse ety.RstId <= 0 Then
            data.SetData("shEntryToLoad", ety.Id.ToString())
        Else
            data.SetData("serverTabId", ety.RstId.ToString())
        End If
        System.Windows.DragDrop.DoDragDrop(grid, data, DragDropEffects.Copy)
    End Sub
End Class
End Namespace
