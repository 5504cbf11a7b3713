''' <summary>
''' The remoting object on a config host that opens and closes remote ini readers by URL.
''' </summary>
Public Interface IRemoteConfigManager
    Function CreateIniFileReader(ByRef url As String) As Boolean
    Sub CloseIniFileReader(url As String)
End Interface

''' <summary>
''' What IniFile_Obsolete and its remote proxy RemoteConfigFile_Obsolete offer.
''' </summary>
Public Interface IIniFile_Obsolete
    Function Load(ByVal fileName As String) As Boolean
    Function Save() As Boolean
    Function GetValue(ByVal sectionName As String, ByVal valueName As String, ByVal defaultValue As Long) As Long
    Function GetValue(ByVal sectionName As String, ByVal valueName As String, ByVal defaultValue As String) As String
    Function GetValue(ByVal valueName As String, ByVal defaultValue As Long) As Long
    Function GetValue(ByVal valueName As String, Optional ByVal defaultValue As String = "") As String
    Property ValStr(ByVal sectionName As String, ByVal valueName As String) As String
    Property ValInt64(ByVal sectionName As String, ByVal valueName As String) As Long
    Property ValStr(ByVal valueName As String) As String
    Property ValInt64(ByVal valueName As String) As Long
    Function GetAllText() As String
    Function SetAllText(ByVal text As String) As Boolean
End Interface

''' <summary>
''' Where SipSimpleForm keeps each window's bounds, by the window's name. Load returns False when
''' nothing is stored for the name.
''' </summary>
Public Interface IPositionSaver
    Function Load(ByVal name As String, ByRef width As Integer, ByRef height As Integer, ByRef x As Integer, ByRef y As Integer, ByRef isMax As Boolean) As Boolean
    Sub Save(ByVal name As String, ByVal width As Integer, ByVal height As Integer, ByVal x As Integer, ByVal y As Integer, ByVal isMax As Boolean)
End Interface
