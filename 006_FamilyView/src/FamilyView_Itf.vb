''' <summary>
''' Keeps the constructor's document ids in the shared DocIdsLst; GetDocids returns whatever a new
''' FamVwMngr reports.
''' </summary>
Public Class FamilyView_Itf
    Public Sub New(ByVal memLst() As Integer, ByVal docIds() As Integer)
        DocIdsLst = docIds
    End Sub

    Public Function GetDocids() As Integer()
        Dim A As New FamVwMngr
        Return A.GetDocIds
    End Function

End Class
