Namespace GlobalSearch

''' <summary>
''' Entry point to the saved searches on the server (process 118) for the logged-in user: one
''' instance, set to the user by Init; the work is done by SearchManager6.
''' </summary>
Public Class GlobalSearch_Itf

    Private Shared _instance As GlobalSearch_Itf
    Private _usrId As Int64
    Private ReadOnly _manager As New SearchManager6

    Public Shared ReadOnly Property Instance As GlobalSearch_Itf
        Get
            If _instance Is Nothing Then _instance = New GlobalSearch_Itf
            Return _instance
        End Get
    End Property

    Private Sub New()
    End Sub

    Public Sub Init(ByVal usrId As Int64)
        _usrId = usrId
    End Sub

    ''' <summary>The visible saved searches of the user and of the user's network, by id.</summary>
    Public Function OpenSearchList6(ByRef resStr As String) As Dictionary(Of Int32, Types.Search.Object)
        Return _manager.OpenSearch(resStr, SearchAction.openList, 0)
    End Function

    ''' <summary>The permissions of a search (reply text in xmlRes); False when the call failed.</summary>
    Public Function GetUserPms6(ByVal srchId As Int64, ByRef xmlRes As String) As Boolean
        Return _manager.GetUserPms(srchId, _usrId, xmlRes)
    End Function

    Public Sub SetUsrPms6(ByVal pmsXmlStr As String)
        _manager.SetUsrPms(pmsXmlStr, _usrId)
    End Sub

    ''' <summary>A search object as the XML that the server stores.</summary>
    Public Shared Function SearchObjectToXml(ByVal sObj As Types.Search.Object) As String
        Return New SearchManager6().CreateSearchXml(sObj)
    End Function

End Class

End Namespace
