' Wraps an IIniFile object that lives in another process, reached through .NET Remoting over TCP,
' and forwards every IIniFile member to it unchanged. Open first asks a manager object at a fixed
' endpoint on the host to create a reader, then fetches a proxy for the object path held in url
' and loads the named file on the remote side. Host, port and url are kept so that Close can later
' ask the manager to release that reader. Because every forwarding member goes through the stored
' proxy and Close clears it, Close must be the last call on an instance.
Imports System

Public Class RemoteConfigFile
    Implements IIniFile

#Region "Properties"

    Protected m_remoteItf As IIniFile
    Protected m_hostname As String
    Protected m_port As Integer
    Protected m_url As String

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns Nothing rather than throwing on any failure: the exception message is written to the
    ''' console and rcf is still Nothing. An instance comes back only after the remote Load
    ''' succeeds.
    ''' </summary>
    Public Shared Function Open ( hostname As String, port As Integer, fileName As String ) As RemoteConfigFile
        Dim rcf As RemoteConfigFile = Nothing

        Try
            ' Get a NetRemotingConfig remoting object
            Dim netCfg As IRemoteConfigManager = GetManager ( hostname, port )
            If netCfg Is Nothing Then
                Throw New Exception ( "Connect error" )
            End If

            ' Open remote config file
            Dim url As String = ""
            ' A False result skips the whole block, so Open returns Nothing without writing any
            ' message.
            If netCfg.CreateIniFileReader ( url ) Then
                Try
                    ' Get the remote object
                    Dim remoteItf As IIniFile = TryCast ( Activator.GetObject ( GetType ( IIniFile ), "Tcp://" + hostname + ":" + port.ToString ( ) + "/" + url ), IIniFile )
                    If remoteItf Is Nothing Then
                        Throw New Exception ( "Connect error" )
                    End If

                    ' Load file
                    If Not remoteItf.Load ( fileName ) Then
                        Throw New Exception ( "File cannot be opened." )
                    End If

                    ' Create a RemoteConfig file
                    rcf = New RemoteConfigFile ( remoteItf, hostname, port, url )
                    Return rcf
                Catch
                    ' Release the reader created on the server for this url
                    netCfg.CloseIniFileReader ( url )
                    ' Rethrowing sends the error to the outer Catch, which prints the message, so
                    ' Open still returns Nothing.
                    Throw
                End Try
            End If
        Catch ex As Exception
            Console.WriteLine ( ex.Message )
        End Try

        Return rcf
    End Function


    ''' <summary>
    ''' Tries to get a Remote Config manager remoting object.
    ''' </summary>
    ''' <param name="hostname">Hostname/IP</param>
    ''' <param name="port">Port number.</param>
    ''' <returns>IRemoteConfigManager object, or null.</returns>
    Protected Shared Function GetManager ( hostname As String, port As Integer ) As IRemoteConfigManager
        Try
            ' The manager sits at the fixed object path RemoteConfigFile.nrc. GetObject only
            ' builds a proxy, so an unreachable host shows up on the first call made through it,
            ' not here.
            Return TryCast ( Activator.GetObject ( GetType ( IRemoteConfigManager ), "Tcp://" + hostname + ":" + port.ToString ( ) + "/RemoteConfigFile.nrc" ), IRemoteConfigManager )
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' New instance
    ''' </summary>
    Public Sub New ( remoteItf As IIniFile, hostname As String, port As Integer, url As String )
        m_remoteItf = remoteItf
        m_hostname = hostname
        m_port = port
        m_url = url
    End Sub

    ''' <summary>
    ''' Each forwarding member is one remote call, and any failure reaches the caller as an
    ''' exception.
    ''' </summary>
    Public Function GetAllText ( ) As String Implements IIniFile.GetAllText
        Return m_remoteItf.GetAllText ( )
    End Function

    Public Function GetValue ( valueName As String, defaultValue As Long ) As Long Implements IIniFile.GetValue
        Return m_remoteItf.GetValue ( valueName, defaultValue )
    End Function

    Public Function GetValue ( sectionName As String, valueName As String, defaultValue As Long ) As Long Implements IIniFile.GetValue
        Return m_remoteItf.GetValue ( sectionName, valueName, defaultValue )
    End Function

    Public Function GetValue ( sectionName As String, valueName As String, defaultValue As String ) As String Implements IIniFile.GetValue
        Return m_remoteItf.GetValue ( sectionName, valueName, defaultValue )
    End Function

    Public Function GetValue ( valueName As String, Optional defaultValue As String = "" ) As String Implements IIniFile.GetValue
        Return m_remoteItf.GetValue ( valueName, defaultValue )
    End Function

    Public Function [Load] ( fileName As String ) As Boolean Implements IIniFile.Load
        Return m_remoteItf.Load ( fileName )
    End Function

    Public Function Save ( ) As Boolean Implements IIniFile.Save
        Return m_remoteItf.Save ( )
    End Function

    Public Function SetAllText ( text As String ) As Boolean Implements IIniFile.SetAllText
        Return m_remoteItf.SetAllText ( text )
    End Function


#End Region

#Region "Properties"

    Public Property ValInt64 ( valueName As String ) As Long Implements IIniFile.ValInt64
        Get
            Return m_remoteItf.ValInt64 ( valueName )
        End Get

        Set ( value As Long )
            m_remoteItf.ValInt64 ( valueName ) = value
        End Set
    End Property

    Public Property ValInt64 ( sectionName As String, valueName As String ) As Long Implements IIniFile.ValInt64
        Get
            Return m_remoteItf.ValInt64 ( sectionName, valueName )
        End Get

        Set ( value As Long )
            m_remoteItf.ValInt64 ( sectionName, valueName ) = value
        End Set
    End Property

    Public Property ValStr ( valueName As String ) As String Implements IIniFile.ValStr
        Get
            Return m_remoteItf.ValStr ( valueName )
        End Get

        Set ( value As String )
            m_remoteItf.ValStr ( valueName ) = value
        End Set
    End Property

    Public Property ValStr ( sectionName As String, valueName As String ) As String Implements IIniFile.ValStr
        Get
            Return m_remoteItf.ValStr ( sectionName, valueName )
        End Get

        Set ( value As String )
            m_remoteItf.ValStr ( sectionName, valueName ) = value
        End Set
    End Property


#End Region

#Region "Methods"

    Public Sub Close ( )
        Try
            ' Get a NetRemotingConfig remoting object
            Dim netCfg As IRemoteConfigManager = GetManager ( m_hostname, m_port )
            ' If GetManager returned Nothing, this line throws and the fields below keep their
            ' values, so Close can be tried again.
            netCfg.CloseIniFileReader ( m_url )

            ' Release
            m_remoteItf = Nothing
            m_hostname = Nothing
            ' Assigning Nothing to an Integer sets it to 0.
            m_port = Nothing
            m_url = Nothing
        Catch ex As Exception
            Console.WriteLine ( ex.Message )
        End Try
    End Sub

#End Region

End Class
