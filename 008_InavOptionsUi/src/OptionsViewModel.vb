' Backs an options dialog. The constructor loads language, login, timeout, proxy, server-source
' and fulltext-language settings from the INI, user-option, network-option and proxy stores into
' private fields. Each setter records a lowercased group key through AddPropertyChanged and raises
' change notification. Save writes back only the groups whose key is recorded, except shortcuts
' and fulltext order, which it writes and uploads every time. The view's commands call Ok (save,
' then close through ActionClose), Save, the proxy test, and six handlers that move languages
' between two lists and reorder the second. ActionClose must be assigned before the OK or Cancel
' command runs, because both invoke it.
Imports Shortcuts
Imports System.Collections.ObjectModel
Imports WPFCommon
Imports System.ComponentModel
Imports VelneZa
Imports System.Net
Imports System.Windows.Data

Public Class OptionsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Holds the lowercased group keys changed since construction: "language", "useproxy",
    ''' "autologin", "timeout", "proxy" and "serversettings". Save is not the only reader:
    ''' ChangedLanguage checks it too. Save never clears it, so a later Apply or OK writes the same
    ''' groups again.
    ''' </summary>
    Private ReadOnly _propertyChangedList As New List(Of String)

    '#################################################################################
    '#### Properties Fulltexts
    '#################################################################################

    Private ReadOnly _usrId As Long = 0
    ''' <summary>
    ''' Read by BuildFulltextList: rows flagged isMt are kept only when this is True.
    ''' </summary>
    Private ReadOnly _isPlusServiceActive As Boolean = False

    ''' <summary>
    ''' Holds the languages offered for selection. The constructor removes every language that is
    ''' already in the order list, so each language sits in only one of the two lists.
    ''' </summary>
    Private ReadOnly __fulltexts As New ObservableCollection(Of FulltextValue)

    ''' <summary>
    ''' The move handlers index __fulltexts with this view's CurrentPosition. Positions and indexes
    ''' only line up while the default view stays unsorted and unfiltered.
    ''' </summary>
    Public Property Fulltexts As ICollectionView = CollectionViewSource.GetDefaultView(__fulltexts)

    ''' <summary>
    ''' Holds the user's ordered languages. Save writes them, in this order, as the fullTextOrder
    ''' table.
    ''' </summary>
    Private ReadOnly __fulltextorders As New ObservableCollection(Of FulltextValue)

    ''' <summary>
    ''' This view's CurrentPosition drives the CanExecute checks of the five order commands and
    ''' picks the item the handlers move.
    ''' </summary>
    Public Property Fulltextorders As ICollectionView = CollectionViewSource.GetDefaultView(__fulltextorders)


#Region "Settings"

    Private _englishSelected As Boolean = False
    Public Property EnglishSelected() As Boolean
        Get
            Return _englishSelected
        End Get
        Set(ByVal value As Boolean)
            _englishSelected = value
            ' Both language setters record the same "language" key, so any toggle counts as a
            ' language change for ChangedLanguage and Save, even if it is set back. The setters do
            ' not clear each other.
            AddPropertyChanged("language")
            OnPropertyChanged("EnglishSelected")
        End Set
    End Property

    Private _germanSelected As Boolean = False
    Public Property GermanSelected() As Boolean
        Get
            Return _germanSelected
        End Get
        Set(ByVal value As Boolean)
            _germanSelected = value
            AddPropertyChanged("language")
            OnPropertyChanged("GermanSelected")
        End Set
    End Property


    ''' <summary>
    ''' Has its own key, separate from "Proxy". A change to this flag alone makes Save write only
    ''' UseProxy before saving the proxy config.
    ''' </summary>
    Private _useProxy As Boolean = False
    Public Property UseProxy() As Boolean
        Get
            Return _useProxy
        End Get
        Set(ByVal value As Boolean)
            _useProxy = value
            AddPropertyChanged("UseProxy")
            OnPropertyChanged("UseProxy")
        End Set
    End Property


    Private _autoLogin As Boolean = False
    Public Property AutoLogin() As Boolean
        Get
            Return _autoLogin
        End Get
        Set(ByVal value As Boolean)
            _autoLogin = value
            AddPropertyChanged("AutoLogin")
            OnPropertyChanged("AutoLogin")
        End Set
    End Property

    ''' <summary>
    ''' The default of 5 is replaced in the constructor by the value from InavUserIni.
    ''' </summary>
    Private _timeout As Integer = 5
    Public Property TimeOut() As Integer
        Get
            Return _timeout
        End Get
        Set(ByVal value As Integer)
            _timeout = value
            AddPropertyChanged("TimeOut")
            OnPropertyChanged("TimeOut")
        End Set
    End Property

    Private _proxyAdr As String = ""
    Public Property ProxyAdr() As String
        Get
            Return _proxyAdr
        End Get
        Set(ByVal value As String)
            _proxyAdr = value
            ' Address, port, user and password all share the "Proxy" key. When any of them
            ' changes, Save rewrites all four together with UseProxy.
            AddPropertyChanged("Proxy")
            OnPropertyChanged("ProxyAdr")
        End Set
    End Property

    ''' <summary>
    ''' Kept as text for binding. Save and the proxy test parse it with Integer.TryParse, so a
    ''' non-numeric entry such as "80a" is stored as port 0.
    ''' </summary>
    Private _proxyPort As String = ""
    Public Property ProxyPort() As String
        Get
            Return _proxyPort
        End Get
        Set(ByVal value As String)
            _proxyPort = value
            AddPropertyChanged("Proxy")
            OnPropertyChanged("ProxyPort")
        End Set
    End Property

    Private _proxyUser As String = ""
    Public Property ProxyUser() As String
        Get
            Return _proxyUser
        End Get
        Set(ByVal value As String)
            _proxyUser = value
            AddPropertyChanged("Proxy")
            OnPropertyChanged("ProxyUser")
        End Set
    End Property

    Private _proxyPw As String = ""
    Public Property ProxyPw() As String
        Get
            Return _proxyPw
        End Get
        Set(ByVal value As String)
            _proxyPw = value
            AddPropertyChanged("Proxy")
            OnPropertyChanged("ProxyPw")
        End Set
    End Property

    Private _proxyStatus As String = ""
    ''' <summary>
    ''' Has no setter. TestAndSaveProxyInfo assigns the field and raises the notification itself.
    ''' </summary>
    Public ReadOnly Property ProxyStatus() As String
        Get
            Return _proxyStatus
        End Get
    End Property


    Private _useNetworkSettings As Boolean = False
    Public Property UseNetworkSettings() As Boolean
        Get
            Return _useNetworkSettings
        End Get
        Set(ByVal value As Boolean)
            ' The two source flags are kept opposite. Each setter writes the other backing field
            ' directly and notifies for both properties, so paired radio buttons stay in sync
            ' without recursing through the other setter.
            _useNetworkSettings = value
            _useMySettings = Not value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseNetworkSettings")
            OnPropertyChanged("UseMySettings")
        End Set
    End Property

    Private _useMySettings As Boolean = False
    Public Property UseMySettings() As Boolean
        Get
            Return _useMySettings
        End Get
        Set(ByVal value As Boolean)
            _useMySettings = value
            _useNetworkSettings = Not value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseMySettings")
            OnPropertyChanged("UseNetworkSettings")
        End Set
    End Property

    ''' <summary>
    ''' Although ReadOnly, the constructor may still assign it. It becomes False when the network
    ''' options force distributed data.
    ''' </summary>
    Private ReadOnly _allowUseMySettings As Boolean = True
    Public ReadOnly Property AllowUseMySettings As Boolean
        Get
            Return _allowUseMySettings
        End Get
    End Property

    ''' <summary>
    ''' The three server choices do not clear each other. Save checks them in the order SIP, intern,
    ''' database and writes 1, 2 or 3 for the first that is set. If none is set, InternServerOption
    ''' is left unchanged.
    ''' </summary>
    Private _useSipServer As Boolean = False
    Public Property UseSipServer() As Boolean
        Get
            Return _useSipServer
        End Get
        Set(ByVal value As Boolean)
            _useSipServer = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseSipServer")
        End Set
    End Property

    Private _useInternServer As Boolean = False
    Public Property UseInternServer() As Boolean
        Get
            Return _useInternServer
        End Get
        Set(ByVal value As Boolean)
            _useInternServer = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseInternServer")
        End Set
    End Property

    Private _useDatabase As Boolean = False
    Public Property UseDatabase() As Boolean
        Get
            Return _useDatabase
        End Get
        Set(ByVal value As Boolean)
            _useDatabase = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseDatabase")
        End Set
    End Property

    ''' <summary>
    ''' Each service flag stands for a group of service ids. SetServices parses these ids and
    ''' GetServicesString builds them back into a list.
    ''' </summary>
    Private _useCorpAbstract As Boolean = False
    Public Property UseCorpAbstract() As Boolean
        Get
            Return _useCorpAbstract
        End Get
        Set(ByVal value As Boolean)
            _useCorpAbstract = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseCorpAbstract")
        End Set
    End Property

    Private _useAddFld As Boolean = False
    Public Property UseAddFld() As Boolean
        Get
            Return _useAddFld
        End Get
        Set(ByVal value As Boolean)
            _useAddFld = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseAddFld")
        End Set
    End Property

    Private _useDocComment As Boolean = False
    Public Property UseDocComment() As Boolean
        Get
            Return _useDocComment
        End Get
        Set(ByVal value As Boolean)
            _useDocComment = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("UseDocComment")
        End Set
    End Property

    Private _databasePath As String = ""
    Public Property DatabasePath() As String
        Get
            Return _databasePath
        End Get
        Set(ByVal value As String)
            _databasePath = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("DatabasePath")
        End Set
    End Property

    Private _internServerAddr As String = ""
    Public Property InternServerAddr() As String
        Get
            Return _internServerAddr
        End Get
        Set(ByVal value As String)
            _internServerAddr = value
            AddPropertyChanged("ServerSettings")
            OnPropertyChanged("InternServerAddr")
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Becomes True once either language setter has run after construction, and stays True, since
    ''' Save does not clear the list.
    ''' </summary>
    Public ReadOnly Property ChangedLanguage() As Boolean
        Get
            Return _propertyChangedList.Contains("language")
        End Get
    End Property


#Region "Shortcuts"
    ''' <summary>
    ''' Returns the shared DefaultList itself, so edits made in the view change that object
    ''' directly. Save serializes it as XML.
    ''' </summary>
    Public ReadOnly Property ShortCutList() As ShortcutList
        Get
            Return ShortcutList.DefaultList
        End Get
    End Property
#End Region

    Public Property ActionClose As Action

    Private _isOk As Boolean = False
    ''' <summary>
    ''' Set only by Ok, so the caller can tell OK apart from Cancel. Apply does not set it.
    ''' </summary>
    Public ReadOnly Property IsOk As Boolean
        Get
            Return _isOk
        End Get
    End Property


    Public Property OkCommand As RelayCommand

    Public Property CancelCommand As RelayCommand

    Public Property ApplyCommand As RelayCommand

    Public Property TestProxyCommand As RelayCommand

#Region "Fulltext Commands"
    Public Property MoveSelectedFtItemToOrderListCommand As RelayCommand
    Public Property RemoveSelectedOrderItemCommand As RelayCommand
    Public Property MoveSelectedOrderItemToFirstCommand As RelayCommand
    Public Property MoveSelectedOrderItemUpCommand As RelayCommand
    Public Property MoveSelectedOrderItemDownCommand As RelayCommand
    Public Property MoveSelectedOrderItemToLastCommand As RelayCommand
#End Region

    Public Property CommandHelp As RelayCommand

    ''' <summary>
    ''' Fills backing fields directly instead of going through the setters, then clears the change
    ''' list. As a result, a freshly opened dialog saves only shortcuts and fulltext order.
    ''' </summary>
    Public Sub New(ByVal proxyOpt As MessageCompClient.CustomProxyCfg, ByVal usrId As Long, ByVal isPlusServiceActive As Boolean)


        _usrId = usrId
        _isPlusServiceActive = isPlusServiceActive
        'Check wich language is selected
        If LngSelect.ExtendedInterface.Language.ToUpper().Trim = "EN" Then
            ' Only a language value that is "EN" after trimming and upper-casing selects English.
            ' Every other value, including an empty one, selects German.
            _englishSelected = True
        Else
            _germanSelected = True
        End If

        _autoLogin = INavOptions.InavUserIni.Instance.AutoLogin
        _timeout = INavOptions.InavUserIni.Instance.TimeOut

        _proxyAdr = proxyOpt.ProxyAddress
        ' Turned into text because ProxyPort is bound as a string.
        _proxyPort = proxyOpt.ProxyPort.ToString()
        _proxyUser = proxyOpt.ProxyUserName
        _proxyPw = proxyOpt.ProxyPassword
        _proxyStatus = ""
        _useProxy = proxyOpt.UseProxy


        'use networksettings
        'if downloadnetworkdistributesdata is setted use ntw settings
        If (ServerUserOptions.UserOptions.DownloadNetworkDistributedData() Or ServerNetworkOptions.NetworkOptions.ForceUseNtwDistributedData) Then
            ' When the user option or the forced network option asks for distributed data, only
            ' this flag is set. InitOptions is skipped, so the server choices, paths and service
            ' flags keep their defaults of False and empty.
            _useNetworkSettings = True

        Else
            'use my settings
            _useMySettings = True

            ' Reads the server choice and services from the local user options.
            InitOptions(True)

        End If

        ' A forced network option disables the personal-settings choice, on top of selecting
        ' network settings above.
        If (ServerNetworkOptions.NetworkOptions.ForceUseNtwDistributedData) Then _allowUseMySettings = False

        'Fulltext List
        BuildFulltextList(ServerUserOptions.UserOptions.ValStr("fulltextlanguages"), __fulltexts, "fulltextlanguages", True)

        ' The order list is not sorted, so the stored order is preserved. The available list above
        ' is sorted by FulltextValueComparer.
        BuildFulltextList(ServerUserOptions.UserOptions.ValStr("fulltextorder"), __fulltextorders, "fullTextOrder", False)

        ' Relies on FulltextValue equality to find the same language in both lists. Removal is
        ' done on __fulltexts, not on the list being iterated.
        For Each ftItem As FulltextValue In __fulltextorders
            If (__fulltexts.Contains(ftItem)) Then
                __fulltexts.Remove(ftItem)
            End If
        Next

        ' Discards any keys recorded during loading, so only edits made by the user count as
        ' changes.
        _propertyChangedList.Clear()


        OkCommand = New RelayCommand(Sub()
                                         Ok()
                                     End Sub)

        CancelCommand = New RelayCommand(Sub()
                                             _actionClose.Invoke()
                                         End Sub)

        ApplyCommand = New RelayCommand(Sub()
                                            Save()
                                        End Sub)

        TestProxyCommand = New RelayCommand(Sub()
                                                TestAndSaveProxyInfo()
                                            End Sub)

        ' A CanExecute result of True requires a selection. First and Up also require a position
        ' above 0, and Down and Last require one below the final index. For example, with three
        ' ordered items and position 2, Down and Last are disabled.
        MoveSelectedFtItemToOrderListCommand = New RelayCommand(Sub()
                                                                    MoveSelectedFtItemToOrderList()
                                                                End Sub,
                                                                Function()
                                                                    Return Fulltexts.CurrentPosition >= 0
                                                                End Function)
        RemoveSelectedOrderItemCommand = New RelayCommand(Sub()
                                                              RemoveSelectedOrderItem()
                                                          End Sub,
                                                Function()
                                                    Return Fulltextorders.CurrentPosition >= 0
                                                End Function)
        MoveSelectedOrderItemToFirstCommand = New RelayCommand(Sub()
                                                                   MoveSelectedOrderItemToFirst()
                                                               End Sub,
                                                           Function()
                                                               Return Fulltextorders.CurrentPosition > 0
                                                           End Function)
        MoveSelectedOrderItemUpCommand = New RelayCommand(Sub()
                                                              MoveSelectedOrderItemUp()
                                                          End Sub,
                                                Function()
                                                    Return Fulltextorders.CurrentPosition > 0
                                                End Function)
        MoveSelectedOrderItemDownCommand = New RelayCommand(Sub()
                                                                MoveSelectedOrderItemDown()
                                                            End Sub,
                                                    Function()
                                                        Return Fulltextorders.CurrentPosition >= 0 And Fulltextorders.CurrentPosition < __fulltextorders.Count - 1
                                                    End Function)
        MoveSelectedOrderItemToLastCommand = New RelayCommand(Sub()
                                                                  MoveSelectedOrderItemToLast()
                                                              End Sub,
                                                Function()
                                                    Return Fulltextorders.CurrentPosition >= 0 And Fulltextorders.CurrentPosition < __fulltextorders.Count - 1
                                                End Function)


        CommandHelp = New RelayCommand(Sub()
                                           HelpLink.OpenHelp("G_Lnk_Help_Options_")
                                       End Sub)

    End Sub


    ''' <summary>
    ''' Only the isLcl path is taken by the constructor. The default "81,58,134,127,144" applies
    ''' when no services are stored, and it turns on all three service flags. SetServices always
    ''' runs, so an empty list clears every flag.
    ''' </summary>
    Private Sub InitOptions(ByVal isLcl As Boolean)
        Dim serviceList As String = ""
        If isLcl Then
            Dim opt As Integer = ServerUserOptions.UserOptions.InternServerOption()
            InitOptionsFromString(opt.ToString())
            serviceList = ServerUserOptions.UserOptions.GetValStr("InternServerServices", "81,58,134,127,144", True)
        Else
            If (ServerNetworkOptions.NetworkOptions IsNot Nothing) Then
                Dim opt As Integer = ServerNetworkOptions.NetworkOptions.InternServerOption()
                InitOptionsFromString(opt.ToString())
                serviceList = ServerUserOptions.UserOptions.GetValStr("InternServerServices", "81,58,134,127,144", True)

            ElseIf (ServerNetworkOptions.NetworkOptions IsNot Nothing) Then
                Dim opt As Integer = ServerNetworkOptions.NetworkOptions.InternServerOption
                InitOptionsFromString(opt.ToString())
                serviceList = ServerNetworkOptions.NetworkOptions.GetValStr("InternServerServices", "81,58,134,127,144", True)

            End If

        End If
        SetServices(serviceList)
    End Sub


    ''' <summary>
    ''' Uses substring tests, not exact id matches. Corp abstract needs both 81 and 58, and doc
    ''' comment needs both 127 and 144. For example, "81,58,134" sets corp abstract and additional
    ''' fields but not doc comment.
    ''' </summary>
    Private Sub SetServices(ByVal str As String)
        _useCorpAbstract = str.Contains("81") And str.Contains("58")
        _useAddFld = str.Contains("134")
        _useDocComment = str.Contains("127") And str.Contains("144")
    End Sub

    ''' <summary>
    ''' The first character picks the server: empty or "1" selects SIP, "2" selects the intern
    ''' server and "3" selects the database. For longer strings, the text after the second character
    ''' becomes the address or path. Callers pass Integer.ToString, so option 2 arrives as "2",
    ''' which has length 1. The address and path are then loaded from their own user options
    ''' instead.
    ''' </summary>
    Private Sub InitOptionsFromString(ByVal strOpt As String)

        If (strOpt.Length = 0 OrElse strOpt.StartsWith("1")) Then
            _useSipServer = True
        ElseIf (strOpt.StartsWith("2")) Then
            _useInternServer = True
            If (strOpt.Length > 1) Then
                _internServerAddr = strOpt.Substring(2).Trim()
            End If
        ElseIf (strOpt.StartsWith("3")) Then
            _useDatabase = True
            If (strOpt.Length > 1) Then
                _databasePath = strOpt.Substring(2).Trim()
            End If
        End If
        If (strOpt.Length = 1) Then
            _internServerAddr = ServerUserOptions.UserOptions.InternServerAdr()
            _databasePath = ServerUserOptions.UserOptions.InternDbFilePath()
        End If
    End Sub

    ''' <summary>
    ''' Reads the rows of tableName from the XML and skips rows flagged isMt unless the plus service
    ''' is active. The rows are collected into a temporary list, sorted if requested, and then
    ''' copied into the same collection instance. Keeping that instance means the ICollectionView
    ''' built from it stays valid.
    ''' </summary>
    Private Sub BuildFulltextList(ByVal xml As String, ByVal fullTextList As ObservableCollection(Of FulltextValue), ByVal tableName As String, ByVal sort As Boolean)

        Dim tmpList As New List(Of FulltextValue)

        Dim man As New Common.Data.XML.Manager(xml)
        man.SetTable(tableName)
        While man.Next()
            Dim isMt As Boolean = man.ValBool("isMt")
            If (isMt) Then
                If (_isPlusServiceActive) Then
                    Dim item As FulltextValue = New FulltextValue(man.ValStr("language"), isMt)
                    tmpList.Add(item)
                End If
            Else
                Dim item As FulltextValue = New FulltextValue(man.ValStr("language"), isMt)
                tmpList.Add(item)
            End If
        End While

        If (sort) Then
            tmpList.Sort(New FulltextValueComparer)
        End If

        fullTextList.Clear()

        For Each item As FulltextValue In tmpList
            fullTextList.Add(item)
        Next

    End Sub

    ''' <summary>
    ''' Keys are lowercased, so Save's "X".ToLower() lookups match whatever casing the setter used.
    ''' For example, "TimeOut" is stored as "timeout", and a key already present is not added twice.
    ''' </summary>
    Private Sub AddPropertyChanged(ByVal [name] As String)

        If (Not _propertyChangedList.Contains([name].ToLower())) Then
            _propertyChangedList.Add([name].ToLower())
        End If
    End Sub

    ''' <summary>
    ''' Sets the flag before saving and closes only after Save returns. If Save throws, the dialog
    ''' is not closed.
    ''' </summary>
    Private Sub Ok()
        _isOk = True
        Save()
        _actionClose.Invoke()
    End Sub

    Private Sub Save()

        ' Each lookup lowercases its key to match what AddPropertyChanged stored.
        If (_propertyChangedList.Contains("AutoLogin".ToLower())) Then
            INavOptions.InavUserIni.Instance.AutoLogin = AutoLogin

        End If
        If (_propertyChangedList.Contains("TimeOut".ToLower())) Then
            INavOptions.InavUserIni.Instance.TimeOut = TimeOut
        End If

        If (_propertyChangedList.Contains("ServerSettings".ToLower())) Then
            ' A change to any server setting rewrites every server field, including the ones left
            ' untouched.
            ServerUserOptions.UserOptions.DownloadNetworkDistributedData = UseNetworkSettings
            ServerUserOptions.UserOptions.InternDbFilePath = DatabasePath
            ServerUserOptions.UserOptions.InternServerAdr = InternServerAddr
            ServerUserOptions.UserOptions.InternServerServices = GetServicesString()

            If UseSipServer Then
                ServerUserOptions.UserOptions.InternServerOption = 1
            ElseIf UseInternServer Then
                ServerUserOptions.UserOptions.InternServerOption = 2
            ElseIf UseDatabase Then
                ServerUserOptions.UserOptions.InternServerOption = 3
            End If


        End If

        'Shortcuts
        ServerUserOptions.UserOptions.ValClob("Shortcuts") = ShortcutList.DefaultList.ToXml()

        ' Shortcuts and fulltext order are written on every Save, whether changed or not. The
        ' order becomes one fullTextOrder row per item, with the language upper-cased.
        Dim manager As New Common.Data.XML.Manager()
        manager.AddTable("fullTextOrder")
        For Each item As FulltextValue In __fulltextorders
            manager.AddNew()
            manager.ValStr("language") = item.Lg.ToUpper()
            manager.ValBool("isMt") = item.IsMt
        Next
        ServerUserOptions.UserOptions.ValClob("fullTextOrder") = manager.Source
        ' Upload runs after every ServerUserOptions write in this method. The language and proxy
        ' settings saved below go to other stores.
        ServerUserOptions.UserOptions.Upload()


        ' If both language flags are set, German wins. The localisation database is then reloaded
        ' from Lng.db under the application base directory.
        If (_propertyChangedList.Contains("Language".ToLower())) Then
            'set language to TOP
            If (GermanSelected) Then
                INavOptions.InavUserIni.Instance.Language = "DE"
            ElseIf (EnglishSelected) Then
                INavOptions.InavUserIni.Instance.Language = "EN"
            End If

            LngSelect.LocalisationDb.Reload(AppDomain.CurrentDomain.BaseDirectory + "\Lng.db")
        End If

        ' When both proxy keys are recorded, the config is written twice, and the Proxy block
        ' below sets UseProxy again.
        If (_propertyChangedList.Contains("UseProxy".ToLower())) Then
            MessageCompClient.CustomProxyCfg.Default().UseProxy = UseProxy
            MessageCompClient.CustomProxyCfg.Default().SaveCfg()
        End If
        If (_propertyChangedList.Contains("Proxy".ToLower())) Then
            MessageCompClient.CustomProxyCfg.Default().ProxyAddress = ProxyAdr.Trim()
            Dim port As Integer = 0
            ' On a parse failure, TryParse sets port to 0 and that value is stored.
            Integer.TryParse(ProxyPort, port)
            MessageCompClient.CustomProxyCfg.Default().ProxyPort = port
            MessageCompClient.CustomProxyCfg.Default().ProxyUserName = ProxyUser
            MessageCompClient.CustomProxyCfg.Default().ProxyPassword = ProxyPw
            MessageCompClient.CustomProxyCfg.Default().UseProxy = UseProxy
            MessageCompClient.CustomProxyCfg.Default().SaveCfg()
        End If
    End Sub

    ''' <summary>
    ''' Builds the list that SetServices reads. With all three flags set, ",81,58,134,127,144" is
    ''' trimmed to "81,58,134,127,144". With none set, the result is an empty string.
    ''' </summary>
    Private Function GetServicesString() As String
        Dim serviceString As String = ""
        If (UseCorpAbstract) Then
            serviceString += ",81,58"
        End If
        If (UseAddFld) Then
            serviceString += ",134"
        End If
        If (UseDocComment) Then
            serviceString += ",127,144"
        End If
        Return serviceString.Trim(",".ToCharArray())
    End Function


    ''' <summary>
    ''' Copies the current field values into the default proxy config without recording the "Proxy"
    ''' key. Once validation passes, the config is saved and set as the global proxy even if the
    ''' connection test fails. If validation fails, nothing is saved. Any exception message becomes
    ''' the status, and the notification at the end is needed because ProxyStatus has no setter.
    ''' </summary>
    Private Sub TestAndSaveProxyInfo()
        Try


            MessageCompClient.CustomProxyCfg.Default().ProxyAddress = ProxyAdr.Trim()
            Dim port As Integer = 0
            Integer.TryParse(ProxyPort, port)
            MessageCompClient.CustomProxyCfg.Default().ProxyPort = port
            MessageCompClient.CustomProxyCfg.Default().ProxyUserName = ProxyUser
            MessageCompClient.CustomProxyCfg.Default().ProxyPassword = ProxyPw

            MessageCompClient.CustomProxyCfg.Default().UseProxy = UseProxy
            If (MessageCompClient.CustomProxyCfg.Default().Validate(False, _proxyStatus)) Then
                Dim proxy As IWebProxy = MessageCompClient.CustomProxyCfg.Default().GetProxy()
                Dim errorMessage As String = ""
                If (MessageCompClient.CustomProxyCfg.Default().TestProxy(proxy, errorMessage)) Then
                    _proxyStatus = LngSelect.My.Resources.strings.succesfullProxyConnect
                Else
                    _proxyStatus = LngSelect.My.Resources.strings.cannotConnect & ": " & errorMessage
                End If
                'Save Proxy
                MessageCompClient.CustomProxyCfg.Default().SaveCfg()
                'use it Global
                MessageCompClient.CustomProxyCfg.Default().SetGlobalProxy(proxy)
            End If
        Catch ex As Exception
            _proxyStatus = ex.Message
        End Try

        OnPropertyChanged("ProxyStatus")
    End Sub

#Region "Fulltext"
    ''' <summary>
    ''' Runs only with a selection, as guaranteed by CanExecute. The item is added to the order list
    ''' unless it is already there, and then removed from the available list.
    ''' </summary>
    Private Sub MoveSelectedFtItemToOrderList()

        If (Not Fulltextorders.Contains(__fulltexts(Fulltexts.CurrentPosition))) Then
            Dim selectedItem As FulltextValue = __fulltexts(Fulltexts.CurrentPosition)
            __fulltextorders.Add(selectedItem)
        End If
        If (Fulltexts.Contains(__fulltexts(Fulltexts.CurrentPosition))) Then __fulltexts.Remove(__fulltexts(Fulltexts.CurrentPosition))
        ' Resetting the position to -1 clears the selection, so the list commands report False
        ' until the user selects again.
        Fulltexts.MoveCurrentToPosition(-1)

    End Sub
    ''' <summary>
    ''' The reverse of MoveSelectedFtItemToOrderList: returns the selected ordered language to the
    ''' available list, then clears the selection.
    ''' </summary>
    Private Sub RemoveSelectedOrderItem()

        If (Not Fulltexts.Contains(__fulltextorders(Fulltextorders.CurrentPosition))) Then
            Dim selectedOrderItem As FulltextValue = __fulltextorders(Fulltextorders.CurrentPosition)
            __fulltexts.Add(selectedOrderItem)
        End If
        If (Fulltextorders.Contains(__fulltextorders(Fulltextorders.CurrentPosition))) Then __fulltextorders.Remove(__fulltextorders(Fulltextorders.CurrentPosition))
        Fulltextorders.MoveCurrentToPosition(-1)

    End Sub
    ''' <summary>
    ''' The item is removed and then inserted at index 0, so the collection raises two changes and
    ''' the selection is cleared afterwards.
    ''' </summary>
    Private Sub MoveSelectedOrderItemToFirst()

        Dim selectedOrderItem As FulltextValue = __fulltextorders(Fulltextorders.CurrentPosition)
        __fulltextorders.Remove(selectedOrderItem)
        __fulltextorders.Insert(0, selectedOrderItem)
        Fulltextorders.MoveCurrentToPosition(-1)


    End Sub

    ''' <summary>
    ''' IndexOf equals CurrentPosition while the view is unsorted. For example, the item at index 2
    ''' is removed and reinserted at index 1. Index 0 cannot move up.
    ''' </summary>
    Private Sub MoveSelectedOrderItemUp()

        Dim selectedOrderItem As FulltextValue = __fulltextorders(Fulltextorders.CurrentPosition)
        Dim selectedOrderItemIndex As Integer = __fulltextorders.IndexOf(selectedOrderItem)
        If (selectedOrderItemIndex > 0) Then
            __fulltextorders.Remove(selectedOrderItem)
            __fulltextorders.Insert(selectedOrderItemIndex - 1, selectedOrderItem)
            Fulltextorders.MoveCurrentToPosition(-1)
        End If


    End Sub
    ''' <summary>
    ''' For example, with four items, the item at index 1 is removed and reinserted at index 2.
    ''' Inserting at index+1 stays in range because the guard requires index &lt; Count-1.
    ''' </summary>
    Private Sub MoveSelectedOrderItemDown()


        Dim selectedOrderItem As FulltextValue = __fulltextorders(Fulltextorders.CurrentPosition)
        Dim selectedOrderItemIndex As Integer = __fulltextorders.IndexOf(selectedOrderItem)
        If (selectedOrderItemIndex < __fulltextorders.Count - 1) Then
            __fulltextorders.Remove(selectedOrderItem)
            __fulltextorders.Insert(selectedOrderItemIndex + 1, selectedOrderItem)
            Fulltextorders.MoveCurrentToPosition(-1)
        End If

    End Sub
    ''' <summary>
    ''' The item is removed and then appended, so it ends up last, and the selection is cleared.
    ''' </summary>
    Private Sub MoveSelectedOrderItemToLast()

        Dim selectedOrderItem As FulltextValue = __fulltextorders(Fulltextorders.CurrentPosition)
        __fulltextorders.Remove(selectedOrderItem)
        __fulltextorders.Add(selectedOrderItem)
        Fulltextorders.MoveCurrentToPosition(-1)

    End Sub

#End Region

End Class
