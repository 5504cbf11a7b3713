''' <summary>
''' What IniFile and its remote proxy RemoteConfigFile offer: load, save, values by section and name.
''' </summary>
Public Interface IIniFile
    Function Load(fileName As String) As Boolean
    Function Save() As Boolean
    Function GetValue(sectionName As String, valueName As String, defaultValue As Long) As Long
    Function GetValue(sectionName As String, valueName As String, defaultValue As String) As String
    ''' <summary>
    ''' These overloads find a value by name alone, with no section given.
    ''' </summary>
    Function GetValue(valueName As String, defaultValue As Long) As Long
    Function GetValue(valueName As String, Optional defaultValue As String = "") As String
    Property ValStr(sectionName As String, valueName As String) As String
    Property ValInt64(sectionName As String, valueName As String) As Long
    Property ValStr(valueName As String) As String
    Property ValInt64(valueName As String) As Long
    ''' <summary>
    ''' GetAllText and SetAllText move the whole file as one string; SetAllText returns a Boolean
    ''' for success, like Load and Save.
    ''' </summary>
    Function GetAllText() As String
    Function SetAllText(contents As String) As Boolean
End Interface
