Imports VelneZa

''' <summary>
''' The server request of TopAppBuilderUserClass: the user's applicant groups ranked by their
''' count in a result table (process AnlTopApp, reply RN/topapp rows of id, name and count).
''' </summary>
Partial Public Class TopAppBuilderUserClass

    Friend ReadOnly Property __FrmTpApp As FormTopAppUserClass
        Get
            Return frmTpApp
        End Get
    End Property

    Private Function GetAnlFromServer(ByRef xml As String, ByVal svrTabId As Long) As Boolean
        Dim req As New Common.Data.XML.Manager
        req.AddTable("par")
        req.AddNew()
        req.ValNum("svrtabid") = svrTabId
        req.ValBool("isUserAss") = True
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopApp, req.Source, xml, 0, False, False)
    End Function
End Class
