' Fetches legal status entries for a server tab and draws them as a pie chart. When the chart
' raises rsSearch with a status string and tab id, the values are passed on unchanged to callers
' through RsSearch.
Imports VelneZa
Imports VelneZa.SpecificClasses.Analyse

Public Class LegalStatusAnalyse
    Public Event RsSearch(ByVal rs As String, ByVal svrTabId As Long)
    Public Sub Start(ByVal svrTabId As Long, ByVal isMemberbased As Boolean, Optional memLst() As Integer = Nothing)
        Dim serverTopLegalStatusRes As New List(Of Analyse.LegalStatusEntry)

        ' The call fills the list. On failure, an error dialog is shown and no chart is drawn.
        Dim success = _svrTopLs.GetLegalStatus(svrTabId, isMemberbased, serverTopLegalStatusRes, memLst)

        If Not success Then
            Dim msg As New Common.Forms.DialogBox
            msg.ShowError("Server Error in Analyse")
            Return
        End If

        ' Because the field is declared WithEvents, a creator assigned here is wired to LsSearch
        ' automatically.
        If _chrtCreatr Is Nothing Then
            _chrtCreatr = New ChartCreator
        End If

        _chrtCreatr.CreateRsPie(serverTopLegalStatusRes, isMemberbased, svrTabId)

    End Sub
    Private Sub LsSearch(ByVal rs As String, ByVal svrTabId As Long) Handles _chrtCreatr.rsSearch
        RaiseEvent RsSearch(rs, svrTabId)
    End Sub
    Private WithEvents _chrtCreatr As New ChartCreator
    Private ReadOnly _svrTopLs As New ServerTopLegalStatus
End Class
