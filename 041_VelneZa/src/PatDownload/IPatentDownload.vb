' WCF service contract for fetching document page, figure and bookmark data; client configuration
' finds it under the name PatDownload.IPatentDownload. GetFirstPages takes an array of document
' ids in one call, while GetAllPages and GetFigures each take a single id. GetBookMarkInfo
' identifies its document by three strings instead of an id.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace PatDownload
<ServiceContract(ConfigurationName:="PatDownload.IPatentDownload")> _
<GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Interface IPatentDownload

	<OperationContract(Action:="http://tempuri.org/IPatentDownload/GetFirstPages", ReplyAction:="http://tempuri.org/IPatentDownload/GetFirstPagesResponse")> _
	Function GetFirstPages(ByVal docId() As Integer) As FirstPageQueryResult

   <OperationContract(Action:="http://tempuri.org/IPatentDownload/GetAllPages", ReplyAction:="http://tempuri.org/IPatentDownload/GetAllPagesResponse")> _
   Function GetAllPages(ByVal docId As Integer) As AllPageQueryResult

   <OperationContract(Action:="http://tempuri.org/IPatentDownload/GetFigures", ReplyAction:="http://tempuri.org/IPatentDownload/GetFiguresResponse")> _
   Function GetFigures(ByVal docId As Integer) As AllFiguresQueryResult

	<OperationContract(Action:="http://tempuri.org/IPatentDownload/GetBookMarkInfo", ReplyAction:="http://tempuri.org/IPatentDownload/GetBookMarkInfoResponse")> _
	Function GetBookMarkInfo(ByVal cc As String, ByVal docNo As String, ByVal kd As String) As BookMarkInfoResult

End Interface
End Namespace
