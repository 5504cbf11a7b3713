''' <summary>
''' Client proxy that forwards every IIniFile_Obsolete member to a remote object reached through
''' .NET Remoting over TCP. Open first gets a manager object at "RemoteConfigFile.nrc" on the given
''' host and port. It asks the manager to create a reader, which returns the reader's url ByRef,
''' then connects to that url and loads the file. If the load fails, Open closes the reader again.
''' Open returns Nothing on any failure, including a False from CreateIniFileReader, and writes
''' exceptions to the console. Close fetches the manager again, releases the reader by url and
''' clears the fields, after which the forwarding members have no remote object.
''' </summary>
Public Class RemoteConfigFile_Obsolete
  Implements IIniFile_Obsolete

#Region "Members"

  Protected m_remoteItf As IIniFile_Obsolete
  Protected m_hostname As String
  Protected m_port As Integer
  Protected m_url As String

#End Region

#Region "Functions"

  Public Shared Function Open(ByVal hostname As String, ByVal port As Integer, ByVal fileName As String) As RemoteConfigFile_Obsolete
    Dim ret As RemoteConfigFile_Obsolete = Nothing
    Try

      Dim cfgMgr As IRemoteConfigManager = GetManager(hostname, port)

      If cfgMgr Is Nothing Then Throw New Exception("Connect error")

      Dim url As String = ""

      If cfgMgr.CreateIniFileReader(url) Then

        Dim iniReader As IIniFile_Obsolete = TryCast(Activator.GetObject(GetType(IIniFile_Obsolete), "Tcp://" & hostname & ":" & port.ToString & "/" & url), IIniFile_Obsolete)

        If iniReader Is Nothing Then Throw New Exception("Connect error")

        If Not iniReader.Load(fileName) Then
          cfgMgr.CloseIniFileReader(url)
          Throw New Exception("File cannot be opened.")
        End If

        ret = New RemoteConfigFile_Obsolete(iniReader, hostname, port, url)
        Return ret
      End If
    Catch ex As Exception
      Console.WriteLine(ex.Message)
    End Try
    Return ret
  End Function

  Protected Shared Function GetManager(ByVal hostname As String, ByVal port As Integer) As IRemoteConfigManager
    Try
      Return TryCast(Activator.GetObject(GetType(IRemoteConfigManager), "Tcp://" & hostname & ":" & port.ToString & "/RemoteConfigFile.nrc"), IRemoteConfigManager)
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  Public Sub New(ByVal remoteItf As IIniFile_Obsolete, ByVal hostname As String, ByVal port As Integer, ByVal url As String)
    m_remoteItf = remoteItf
    m_hostname = hostname
    m_port = port
    m_url = url
  End Sub

  Public Function GetAllText() As String Implements IIniFile_Obsolete.GetAllText
    Return m_remoteItf.GetAllText
  End Function

  Public Function GetValue(ByVal valueName As String, ByVal defaultValue As Long) As Long Implements IIniFile_Obsolete.GetValue
    Return m_remoteItf.GetValue(valueName, defaultValue)
  End Function

  Public Function GetValue(ByVal sectionName As String, ByVal valueName As String, ByVal defaultValue As Long) As Long Implements IIniFile_Obsolete.GetValue
    Return m_remoteItf.GetValue(sectionName, valueName, defaultValue)
  End Function

  Public Function GetValue(ByVal sectionName As String, ByVal valueName As String, ByVal defaultValue As String) As String Implements IIniFile_Obsolete.GetValue
    Return m_remoteItf.GetValue(sectionName, valueName, defaultValue)
  End Function

  Public Function GetValue(ByVal valueName As String, Optional ByVal defaultValue As String = "") As String Implements IIniFile_Obsolete.GetValue
    Return m_remoteItf.GetValue(valueName, defaultValue)
  End Function

  Public Function Load(ByVal fileName As String) As Boolean Implements IIniFile_Obsolete.Load
    Return m_remoteItf.Load(fileName)
  End Function

  Public Function Save() As Boolean Implements IIniFile_Obsolete.Save
    Return m_remoteItf.Save()
  End Function

  Public Function SetAllText(ByVal text As String) As Boolean Implements IIniFile_Obsolete.SetAllText
    Return m_remoteItf.SetAllText(text)
  End Function

  Public Property ValInt64(ByVal valueName As String) As Long Implements IIniFile_Obsolete.ValInt64
    Get
      Return m_remoteItf.ValInt64(valueName)
    End Get
    Set(ByVal value As Long)
      m_remoteItf.ValInt64(valueName) = value
    End Set
  End Property
  Public Property ValInt64(ByVal sectionName As String, ByVal valueName As String) As Long Implements IIniFile_Obsolete.ValInt64
    Get
      Return m_remoteItf.ValInt64(sectionName, valueName)
    End Get
    Set(ByVal value As Long)
      m_remoteItf.ValInt64(sectionName, valueName) = value
    End Set
  End Property
  Public Property ValStr(ByVal valueName As String) As String Implements IIniFile_Obsolete.ValStr
    Get
      Return m_remoteItf.ValStr(valueName)
    End Get
    Set(ByVal value As String)
      m_remoteItf.ValStr(valueName) = value
    End Set
  End Property
  Public Property ValStr(ByVal sectionName As String, ByVal valueName As String) As String Implements IIniFile_Obsolete.ValStr
    Get
      Return m_remoteItf.ValStr(sectionName, valueName)
    End Get
    Set(ByVal value As String)
      m_remoteItf.ValStr(sectionName, valueName) = value
    End Set
  End Property

  Public Sub Close()
    Try
      RemoteConfigFile_Obsolete.GetManager(m_hostname, m_port).CloseIniFileReader(m_url)

      m_remoteItf = Nothing
      m_hostname = Nothing
      m_port = Nothing
      m_url = Nothing
    Catch ex As Exception
      Console.WriteLine(ex.Message)
    End Try
  End Sub

#End Region
End Class
