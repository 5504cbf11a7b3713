''' <summary>
''' Gives callers one TreeBuilder per member id. setCitationTree takes the builder cached in the
''' shared DiagLst, or creates and caches one, then builds it. Hide and getStatus act on whichever
''' builder was set last, and changeStatus switches to the builder named by the selected tab.
''' Builder patChange events are re-raised unchanged, and WithEvents re-wires the handler on each
''' reassignment.
''' </summary>
Public Class CitationTree_Itf
    Private WithEvents builder As New TreeBuilder 'event passed from builder
    Public Event patChange(ByVal docId As Integer, ByVal memid As Integer, ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal status As Integer) 'passes forward builder event

    'draw the citation tree
    Public Sub setCitationTree(ByVal memId As Long)
        If builder Is Nothing Then builder = New TreeBuilder
        ' The server calls send the logged-in user's id.
        Glob.user = New IxsaLix.Types.User With {.Id = VelneZa.User.Login.ActiveUser.Id}

        'this is to show all the different fams' ct's
        If Not DiagLst.ContainsKey(memId) Then
            builder = New TreeBuilder
            DiagLst.Add(memId, builder)
        Else
            builder = DiagLst.Item(memId)
        End If

        builder.Build(memId)
    End Sub

    'hide the ct
    Public Sub Hide()
        If Not builder Is Nothing Then builder.Hide()
    End Sub

    Private Sub tree_patChange(ByVal docId As String, ByVal memid As Integer, ByVal cc As String, _
                               ByVal docno As String, ByVal kd As String, ByVal status As Integer) Handles builder.patChange
        RaiseEvent patChange(docId, memid, cc, docno, kd, status)
    End Sub

    Public Function getStatus()
        If builder.getStatus() Is Nothing Then
            Return Nothing
        End If
        Return builder.getStatus()
    End Function

    Public Sub changeStatus(ByVal docId As Integer, ByVal newStatus As Integer)
        ' The selected tab's name carries the memId; an empty name or "Tab1" means no member tab
        ' is active, and a non-numeric name throws on conversion.
        If Not (builder.shwFrm.TabCtrl.SelectedTab.Name = "" Or builder.shwFrm.TabCtrl.SelectedTab.Name = "Tab1") Then
            Dim memId As Long = builder.shwFrm.TabCtrl.SelectedTab.Name
            If Not (memId.ToString() = "" Or memId <= 0) Then
                ' Throws if DiagLst holds no builder for that memId.
                builder = DiagLst.Item(memId)
                builder.changeStatus(docId, newStatus)
            End If
        End If
    End Sub
End Class
