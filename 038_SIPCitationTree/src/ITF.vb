''' <summary>
''' Keeps one TreeBuilder per memId in the shared DiagLst and relays that builder's patChange events
''' to its own subscribers. The builder field holds the tree last built or selected. Hide and
''' getStatus act on that builder, and changeStatus acts on the builder of the selected tab.
''' </summary>
Public Class Itf
    Public Event patChange(ByVal docId As String, ByVal memid As Integer, ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer)
    Private WithEvents builder As New TreeBuilder
    Public Sub setCitationTree(ByVal memId As Int64, ByVal User As IxsaLix.Types.User)
        If builder Is Nothing Then builder = New TreeBuilder
        Glob.user = User 'Hier wird der User der übergeben wurde weitergereicht
        ' A new builder is registered under memId before Build runs. A later call for the same
        ' memId then reuses it instead of creating another tab, and changeStatus can find it.
        If ((Not DiagLst.ContainsKey(memId))) Then 'Dann wir hier ein TAB angelegt
            builder = New TreeBuilder
            DiagLst.Add(memId, builder)
        Else
            builder = DiagLst.Item(memId)
        End If
        builder.Build(memId)
    End Sub
    Public Sub Hide()
        If Not builder Is Nothing Then builder.Hide()
    End Sub
    Private Sub tree_patChange(ByVal docId As String, ByVal memid As Integer, ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer) Handles builder.patChange
        RaiseEvent patChange(docId, memid, cc, docno, kd, status)
    End Sub
    Public Function getStatus()
        If builder.getStatus Is Nothing Then Return Nothing
        Return builder.getStatus
    End Function
    Public Sub changeStatus(ByVal docId As Integer, ByVal newStatus As Integer)
        ' The selected tab's Name is read as the memId, so the status change goes to the builder
        ' of the visible tab, which need not be the last one built.
        If Not builder.shwFrm.TabCtrl.SelectedTab.Name = "" And Not builder.shwFrm.TabCtrl.SelectedTab.Name = "Tab1" Then
            Dim memId As Int64 = builder.shwFrm.TabCtrl.SelectedTab.Name
            If Not memId.ToString = "" And memId > 0 Then
                builder = DiagLst.Item(memId)
                builder.changeStatus(docId, newStatus)
            End If
        End If
    End Sub
End Class
