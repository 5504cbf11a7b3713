Imports System
Imports System.CodeDom.Compiler
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.ServiceModel.Description
Namespace WcfProxy

''' <summary>
''' Client-side WCF contract for the channel built by CreateProxyObject; each Action and ReplyAction
''' string must match the service's exactly or the call is not dispatched.
''' </summary>
<GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 ServiceContractAttribute(ConfigurationName:="Itf")>  _
Interface Itf
    
    ''' <summary>
    ''' ByRef parameters come back in the reply message, so snStr and errMsg are filled by the
    ''' service alongside the Integer result.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/Itf/GetSnStr", ReplyAction:="http://tempuri.org/Itf/GetSnStrResponse")>  _
    Function GetSnStr(ByRef snStr As String, ByVal pubKeyClient As String, ByRef errMsg As String) As Integer
    
    <OperationContractAttribute(Action:="http://tempuri.org/Itf/GetPubKeys", ReplyAction:="http://tempuri.org/Itf/GetPubKeysResponse")>  _
    Function GetPubKeys(ByVal snStr As String, ByVal pubKeyClient As String, ByRef pubKeySvr As String, ByRef pubKeySvrTme As String, ByRef errMsg As String) As Integer
    
    ''' <summary>
    ''' procNo and retCode are Long here, while IMessageComp passes procNo as Integer, which widens
    ''' without loss.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/Itf/SyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SyncEncRequestResponse")>  _
    Function SyncEncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef pubKeySvrtme As String, ByRef errMsg As String, ByRef snStr As String, ByVal pubKeySvr As String) As Integer
    
    ''' <summary>
    ''' Same parameters as SyncEncRequest without its two key strings; SymmSyncEncRequest below has
    ''' exactly this shape as well.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/Itf/SyncRequest", ReplyAction:="http://tempuri.org/Itf/SyncRequestResponse")>  _
    Function SyncRequest(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer
    
    <OperationContractAttribute(Action:="http://tempuri.org/Itf/SymmSyncEncRequest", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncRequestResponse")>  _
    Function SymmSyncEncRequest(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String) As Integer
    
    ''' <summary>
    ''' The only operation in this contract that takes a client public key and also returns a
    ''' symmKey.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/Itf/SymmSyncEncLogin", ReplyAction:="http://tempuri.org/Itf/SymmSyncEncLoginResponse")>  _
    Function SymmSyncEncLogin(ByVal typstr As String, ByVal pubKeyClient As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByRef errMsg As String, ByRef snStr As String, ByRef symmKey As String) As Integer
    
End Interface

End Namespace
