Imports System
Imports System.CodeDom.Compiler
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.ServiceModel.Description
Namespace WcfProxy

''' <summary>
''' Contract for the user server reached through CreateUserServerProxyObject; its single operation
''' carries the encrypted request in xmlStr and, since xmlStr is ByRef, returns the encrypted reply
''' in that same parameter.
''' </summary>
<GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 ServiceContractAttribute(ConfigurationName:="UserServerItf")>  _
Interface UserServerItf
    
    <OperationContractAttribute(Action:="http://tempuri.org/UserServerItf/SyncEncRequestUserServer", ReplyAction:="http://tempuri.org/UserServerItf/SyncEncRequestUserServerResponse")>  _
    Function SyncEncRequestUserServer(ByVal typstr As String, ByRef xmlStr As String, ByVal procNo As Long, ByRef retCode As Long, ByVal pubKeyClient As String, ByVal sessnStr As String) As Integer

End Interface


End Namespace
