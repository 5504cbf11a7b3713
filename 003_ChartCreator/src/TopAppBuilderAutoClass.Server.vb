Imports VelneZa

''' <summary>
''' The server request of TopAppBuilderAutoClass: the top groups of the program's automatic
''' applicant grouping in a result table (process AnlTopApp, reply RN/topapp rows of id, name,
''' count in the table and count in all patents), at most maxCnt of them (all for -1).
''' </summary>
Partial Public Class TopAppBuilderAutoClass

    Friend ReadOnly Property __frmTpApp As FormTopAppAutoClass
        Get
            Return frmTpApp
        End Get
    End Property

    Private Function getAnlFromServer(ByRef xml As String, ByVal maxCnt As Long, ByVal svrTabId As Long) As Boolean
        Dim req As New Common.Data.XML.Manager
        req.AddTable("par")
        req.AddNew()
        req.ValNum("svrtabid") = svrTabId
        req.ValBool("isUserAss") = False
        req.ValNum("maxCnt") = maxCnt
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopApp, req.Source, xml, 0, False, False)
    End Function
End Class
