' WCF service contracts for the main server interface, Itf, and the user server interface,
' UserServerItf; client configuration finds each under its own name. Every operation returns an
' Integer and passes results back through ByRef parameters, which WCF carries in the reply. Each
' Itf operation also returns an error message in errMsg.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace WcfProxy
<GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")> _
<ServiceContract(ConfigurationName:="Itf")> _
Friend Interface Itf
	''' <summary>
	''' snStr comes back by reference here, while GetPubKeys takes it by value alongside the client
	''' public key.
	''' </summary>
	<OperationContract(Action:="http://tempuri.org/Itf/GetSnStr", ReplyAction:="http://tempuri.org/Itf/GetSnStrResponse")> _
	Function GetSnStr(ByRef snStr As String, ByVal pubKeyClient As String, ByRef errMsg As String) As Integer
	<OperationContract(Action:="http://tempuri.org/Itf/GetPubKeys", ReplyAction:="http://tempuri.org/Itf/GetPubKeysResponse")> _
	Function GetPubKeys(ByVal snStr As String, ByVal pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer

	''' <summary>
	''' Unlike SyncRequest, this variant also takes the server public key and returns pubKeySvrtme;
	''' xmlStr is ByRef, so the reply may replace the request text.
	''' </summary>
	<OperationContract(Action:="http://tempuri.org/Itf/SyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SyncEncRequestResponse")> _
	Function SyncEncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, ByVal pubKeySvr As String) As Integer
	<OperationContract(Action:="http://tempuri.org/Itf/SyncRequest", ReplyAction:="http://tempuri.org/Itf/SyncRequestResponse")> _
	Function SyncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer
	<OperationContract(Action:="http://tempuri.org/Itf/SymmSyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncRequestResponse")> _
	Function SymmSyncEncRequest(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer
	''' <summary>
	''' The only operation that returns symmKey, along with snStr and the replaced xmlStr.
	''' </summary>
	<OperationContract(Action:="http://tempuri.org/Itf/SymmSyncEncLogin", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncLoginResponse")> _
	Function SymmSyncEncLogin(ByVal typstr As String, ByVal pubKeyClient As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String, ByRef symmKey As String) As Integer

End Interface

<GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")> _
<ServiceContract(ConfigurationName:="UserServerItf")> _
Friend Interface UserServerItf
	''' <summary>
	''' This operation has no errMsg, so besides xmlStr only retCode and the Integer result report
	''' the outcome.
	''' </summary>
	<OperationContract(Action:="http://tempuri.org/UserServerItf/SyncEncRequestUserServer", ReplyAction:="http://tempuri.org/UserServerItf/SyncEncRequestUserServerResponse")> _
	Function SyncEncRequestUserServer(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByVal pubKeyClient As String, ByVal sessnStr As String) As Integer
End Interface
End Namespace
