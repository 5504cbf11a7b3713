''' <summary>
''' User options kept in one shared instance, sent to the user options process and identified by
''' usrid. CreateOptions builds or replaces the instance, either from XML already received or by
''' requesting all options. UserOptions returns that instance, throwing until it exists. The typed
''' properties read and write options by fixed names through the base indexers.
''' </summary>
Public Class ServerUserOptions
    Inherits VelneZa.ServerOptions

    Private Shared g_userOptions As ServerUserOptions
    Public Shared ReadOnly Property UserOptions() As ServerUserOptions
        Get
            If g_userOptions Is Nothing Then
                Throw New InvalidOperationException("Options have not been initialised")
            End If
            Return g_userOptions
        End Get
    End Property


    Public Shared Sub CreateOptions(ByVal userid As Long, ByVal xml As Common.Data.XML.Manager)
        ServerUserOptions.CreateOptions(userid, xml, "optionList")
    End Sub


    Public Shared Sub CreateOptions(ByVal userid As Long, ByVal xml As Common.Data.XML.Manager, ByVal xmlTabName As String)
        g_userOptions = New ServerUserOptions(userid)
        g_userOptions.InitFromXml(xml, xmlTabName)
    End Sub

    Public Shared Sub CreateOptions(ByVal userid As Long)
        g_userOptions = New ServerUserOptions(userid)
        g_userOptions.InitAllOptions()
    End Sub

    ''' <summary>
    ''' CInt throws OverflowException for an id outside the Integer range.
    ''' </summary>
    Private Sub New(ByVal usrId As Long)
        MyBase.New(CInt(usrId), ServerObject.Type.SBOUserOptions)
    End Sub

#Region "Typed User Options"

    ''' <summary>
    ''' Stored under the key DefaultPubSgt, so uploads and downloads use that name rather than the
    ''' property name.
    ''' </summary>
    Public Property DefaultPublicSegment() As Integer
        Get
            Return Me.ValNum("DefaultPubSgt")
        End Get
        Set(ByVal value As Integer)
            Me.ValNum("DefaultPubSgt") = value
        End Set
    End Property

    ''' <summary>
    ''' Overrides the base property, which throws; ForceUseNtwDistributedData is not overridden here
    ''' and still throws.
    ''' </summary>
    Public Overrides Property DownloadNetworkDistributedData() As Boolean
        Get
            Return Me("DownloadNetworkDistributedData")
        End Get
        Set(ByVal value As Boolean)
            Me("DownloadNetworkDistributedData") = value
        End Set
    End Property

    ''' <summary>
    ''' The value is held as an Integer option, so a Long outside the Integer range fails the
    ''' narrowing conversion in the setter.
    ''' </summary>
    Public Property InavStartMode() As Long
        Get
            Return Me.ValNum("InavStartMode")
        End Get
        Set(ByVal value As Long)
            Me.ValNum("InavStartMode") = value
        End Set
    End Property

    ''' <summary>
    ''' describes which server access will be used for the user
    ''' </summary>
    Public Overrides Property InternServerOption() As Integer
        Get
            Return ValNum("InternServerOption")
        End Get
        Set(ByVal value As Integer)
            ValNum("InternServerOption") = value
        End Set
    End Property

    Public Overrides Property InternServerAdr() As String
        Get
            Return ValStr("InternServerAdr")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerAdr") = value
        End Set
    End Property

    Public Overrides Property InternDbFilePath() As String
        Get
            Return ValStr("InternDbFilePath")
        End Get
        Set(ByVal value As String)
            ValStr("InternDbFilePath") = value
        End Set
    End Property

    Public Overrides Property InternServerServices() As String
        Get
            Return ValStr("InternServerServices")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerServices") = value
        End Set
    End Property

#End Region

End Class
