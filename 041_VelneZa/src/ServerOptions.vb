''' <summary>
''' Keeps a client-side cache of named server options, keyed by the trimmed, lower-cased name, and
''' keeps it in step with a server process through XML payloads. Reads go through the typed
''' indexers. An unknown name is filled from a bulk load (InitAllOptions, InitOptions or
''' InitFromXml), from a single-option download, or from a default, and whichever is chosen is
''' cached. Once any bulk load has succeeded, mInitAllDone stops all further per-option downloads.
''' Writes change the cached value only when it differs and record the name in syncOptLst. They
''' reach the server only when Upload is called, which clears that list on success. Subclasses
''' choose the identity sent with each request and implement the typed properties that throw here.
''' </summary>
Public Class ServerOptions
            Inherits Dictionary(Of String, ServerOption)

        ''' <summary>
        ''' Lower-cased names changed locally since the last successful Upload, each held once.
        ''' Values are read from the dictionary at upload time, so several edits to one option send
        ''' only the latest.
        ''' </summary>
        Private syncOptLst As New List(Of String)
        ''' <summary>
        ''' Server process that every request and upload goes to; subclasses pass their own through
        ''' the three-argument constructor.
        ''' </summary>
        Private mServerProcess As ServerObject.Type = ServerObject.Type.SBOUserOptions
        ''' <summary>
        ''' Becomes True after a successful bulk load. From then on, a name missing from the cache
        ''' gets its default instead of a server round trip, even if only a subset of names was
        ''' loaded.
        ''' </summary>
        Private mInitAllDone As Boolean = False

#Region "Constructors"

        ''' <summary>
        ''' User id sent as the identity value by GetIdentityVal; it stays 0 with the parameterless
        ''' constructor.
        ''' </summary>
        Protected meUsrId As Integer = 0
        Public Sub New()
        End Sub
        Public Sub New(usrId As Integer)
            meUsrId = usrId
        End Sub

        Public Sub New(usrId As Integer, inServerProcess As ServerObject.Type)
            meUsrId = usrId
            mServerProcess = inServerProcess
        End Sub
#End Region

#Region "Getter/Setter"
        ''' <summary>
        ''' Default indexer, so Me("x") reads or writes a boolean option. Reading may download the
        ''' option; writing compares against the cached value without downloading. Because that
        ''' comparison read caches the default False for an unknown name, assigning False to a name
        ''' never seen before changes nothing and sends nothing on Upload.
        ''' </summary>
        Default Public Property ValBool(name As String) As Boolean
            Get
                Return GetValBool(name, False, True)
            End Get
            Set(value As Boolean)
                Dim val As Boolean = GetValBool(name, False, False)
                ' val = Not value is True only when the cached value differs from the new one,
                ' e.g. cached False and new True.
                If val = Not value Then
                    If ContainsKey(name.Trim.ToLower) Then
                        Item(name.Trim.ToLower).ValBool = value
                    Else
                        Add(name.Trim.ToLower, New ServerOption(name, value))
                    End If
                    ' The type is forced to BOOL even if the option was cached as another type, so
                    ' the upload sends it as a boolean.
                    Item(name.Trim.ToLower).Type = ServerOption.OptionType.BOOL
                    AddToSyncList(name)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the cached value, filling the cache first on a miss. On a miss before any bulk
        ''' load, the option is downloaded when allowDownload is True. If the download fails or the
        ''' server does not list the name, an option holding defVal is cached, so later calls never
        ''' retry the server. A cached option of another type returns its ValBool field, which is
        ''' False unless set.
        ''' </summary>
        Public Function GetValBool(name As String, defVal As Boolean, allowDownload As Boolean) As Boolean
            If Not ContainsKey(name.Trim.ToLower) Then
                Dim opt As ServerOption = Nothing
                If mInitAllDone Then
                    'only return default value
                    opt = New ServerOption(name, defVal)
                Else
                    If Not allowDownload OrElse Not DownloadOption(name, opt) Then
                        opt = New ServerOption(name, defVal)
                    End If
                End If
                Add(name.Trim.ToLower, opt)
            End If
            Return Item(name.Trim.ToLower).ValBool
        End Function

        ''' <summary>
        ''' Same lookup order as GetValBool, for integer options; a miss that cannot be downloaded
        ''' caches defVal as a NUMBER option.
        ''' </summary>
        Public Function GetValNum(name As String, defVal As Integer, allowDownload As Boolean) As Integer
            If Not ContainsKey(name.Trim.ToLower) Then
                Dim opt As ServerOption = Nothing
                If mInitAllDone Then
                    'only return default value
                    opt = New ServerOption(name, defVal)
                Else
                    If Not allowDownload OrElse Not DownloadOption(name, opt) Then
                        opt = New ServerOption(name, defVal)
                    End If
                End If

                Add(name.Trim.ToLower, opt)
            End If
            Return Item(name.Trim.ToLower).ValNum
        End Function

        ''' <summary>
        ''' Reads default to 0 and may download. Writes change the cache and mark the name for
        ''' upload only when the value differs, and they force the type to NUMBER, so setting 0 on
        ''' an unknown name does nothing.
        ''' </summary>
        Public Property ValNum(name As String) As Integer
            Get
                Return GetValNum(name, 0, True)
            End Get
            Set(value As Integer)
                Dim val As Integer = GetValNum(name, 0, False)
                If Not value = val Then
                    If ContainsKey(name.Trim.ToLower) Then
                        Item(name.Trim.ToLower).ValNum = value
                    Else
                        Add(name.Trim.ToLower, New ServerOption(name, value))
                    End If
                    Item(name.Trim.ToLower).Type = ServerOption.OptionType.NUMBER
                    AddToSyncList(name)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same lookup order as the other getters, for string options; ValStr and ValClob share the
        ''' cached entry this returns.
        ''' </summary>
        Public Function GetValStr(name As String, defVal As String, allowDownload As Boolean) As String
            If Not ContainsKey(name.Trim.ToLower) Then
                Dim opt As ServerOption = Nothing
                If mInitAllDone Then
                    '@futureReserach.. problem:
                    '@initial, database option field has value = empty
                    '@some time later, someone changes value of option
                    '   therefor this option value will be cached in client
                    '   now, value is filled, but differs to database value
                    '   later, on next client start, option doesn't get loaded again, because
                    '   the client assumes (mInitAllDone=true), that all options has already 
                    '   been loaded. - Server doesn't sent this (changed) option again
                    '@how currently solved:
                    '   this case ist solved by calling allOptions with key='mrgupd.reqChng.basOptns'

                    'only return default value
                    opt = New ServerOption(name, defVal)
                Else
                    If Not allowDownload OrElse Not DownloadOption(name, opt) Then
                        opt = New ServerOption(name, defVal)
                    End If
                End If
                ' The key is checked again before Add, which throws ArgumentException on an
                ' existing key.
                If Not ContainsKey(name.Trim.ToLower) Then
                    Add(name.Trim.ToLower, opt)
                End If
            End If
            Return Item(name.Trim.ToLower).ValStr
        End Function

        ''' <summary>
        ''' Shared writer for ValStr and ValClob. It stores the text, sets the given type so the
        ''' upload labels it STRING or CLOB, and marks the name for upload; callers reach it only
        ''' after finding the value changed.
        ''' </summary>
        Private Sub SetValStr(name As String, val As String, t As ServerOption.OptionType)
            If ContainsKey(name.Trim.ToLower) Then
                Item(name.Trim.ToLower).ValStr = val
            Else
                Add(name.Trim.ToLower, New ServerOption(name, val))
            End If
            Item(name.Trim.ToLower).Type = t
            AddToSyncList(name)
        End Sub

        ''' <summary>
        ''' Same lookup order as the other getters, for dates; a miss that cannot be downloaded
        ''' caches an option holding New DateTime(0), the zero-tick date, which ValDate also uses as
        ''' its default.
        ''' </summary>
        Private Function GetValDate(name As String, defVal As DateTime, allowDownload As Boolean) As DateTime
            If Not ContainsKey(name.Trim.ToLower) Then
                Dim opt As ServerOption = Nothing
                If mInitAllDone Then
                    'only return default value
                    opt = New ServerOption(name, New DateTime(0))
                Else
                    If Not allowDownload OrElse Not DownloadOption(name, opt) Then
                        opt = New ServerOption(name, New DateTime(0))
                    End If
                End If

                Add(name.Trim.ToLower, opt)
            End If
            Return Item(name.Trim.ToLower).ValDate
        End Function

        ''' <summary>
        ''' String option with an empty-string default. The setter compares with Equals, which is
        ''' case-sensitive, and a Nothing value throws NullReferenceException there.
        ''' </summary>
        Public Property ValStr(name As String) As String
            Get
                Return GetValStr(name, "", True)
            End Get
            Set(value As String)
                Dim val As String = GetValStr(name, "", False)
                If Not value.Equals(val) Then
                    SetValStr(name, value, ServerOption.OptionType.STRING)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same storage as ValStr; the only difference is that a changed value is uploaded with
        ''' type CLOB.
        ''' </summary>
        Public Property ValClob(name As String) As String
            Get
                Return GetValStr(name, "", True)
            End Get
            Set(value As String)
                Dim val As String = GetValStr(name, "", False)
                If Not value.Equals(val) Then
                    SetValStr(name, value, ServerOption.OptionType.CLOB)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date option whose default is the zero-tick DateTime. A write marks the name for upload
        ''' only when the date differs, and it forces the type to DATE.
        ''' </summary>
        Public Property ValDate(name As String) As DateTime
            Get
                Return GetValDate(name, New DateTime(0), True)
            End Get
            Set(value As DateTime)
                Dim val As DateTime = GetValDate(name, New DateTime(0), False)
                If Not val.Equals(value) Then
                    If ContainsKey(name.Trim.ToLower) Then
                        Item(name.Trim.ToLower).ValDate = value
                    Else
                        Add(name.Trim.ToLower, New ServerOption(name, value))
                    End If
                    Item(name.Trim.ToLower).Type = ServerOption.OptionType.DATE
                    AddToSyncList(name)
                End If
            End Set
        End Property

#End Region

#Region "Init Values"

        ''' <summary>
        ''' Sends every name in syncOptLst with its current cached type and value as an action-15
        ''' payload. With an empty list nothing is sent. The list is cleared only when the server
        ''' process reports success, so a failed upload keeps the names for the next call.
        ''' </summary>
        Public Sub Upload()
            Dim pl As String
            Dim txt As String = ""
            Dim resId As Long = 0
            Dim res As Boolean

            If syncOptLst.Count > 0 Then
                pl = Me.CreateXml(syncOptLst.ToArray, False)
                res = SimpleInterface.ExecuteProcess(mServerProcess, pl, txt, resId, False, False)
                If res Then
                    ClearSyncList()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Requests every option for this identity through the allOptions flag; the empty name list
        ''' means no placeholders are added afterwards.
        ''' </summary>
        Public Sub InitAllOptions()
            InitOptions(New String() {}, True)
        End Sub

        Public Sub InitOptions(name As String())
            InitOptions(name, False)
        End Sub

        ''' <summary>
        ''' Sends an action-16 request for the given names, or for all options when all is True,
        ''' loads the reply into the cache and sets mInitAllDone. Any requested name the server did
        ''' not return is cached as a NUMBER option with value 0. Later reads of it then give 0,
        ''' False or an empty string instead of a download. If the process call fails, nothing
        ''' changes.
        ''' </summary>
        Public Sub InitOptions(name As String(), all As Boolean)
            Dim res As String = ""
            Dim pl As String = Me.CreateXml(name, True, all)
            Dim resId As Long = 0
            Dim x As Common.Data.XML.Manager

            If SimpleInterface.ExecuteProcess(mServerProcess, pl, res, resId, False, False) Then
                x = New Common.Data.XML.Manager(res)
                Me.InitFromXml(x)
                mInitAllDone = True
                For Each item As String In name
                    If Not ContainsKey(item.Trim.ToLower) Then
                        Add(item.Trim.ToLower, New ServerOption(item.Trim.ToLower, 0))
                    End If
                Next
            End If

        End Sub

        Public Sub InitFromXml(xml As Common.Data.XML.Manager)
            Me.InitFromXml(xml, "optionList")
        End Sub

        ''' <summary>
        ''' Loads every row of the named table, replacing any cached option with the same key so
        ''' server values win over local ones. The flag is set whenever the XML is valid, even if
        ''' the table is missing. Rows do not touch syncOptLst, so an option edited locally and then
        ''' overwritten here is still uploaded, with the server's value.
        ''' </summary>
        Public Sub InitFromXml(x As Common.Data.XML.Manager, xmlTabName As String)
            If x.IsValid Then
                mInitAllDone = True
                If x.SetTable(xmlTabName) Then
                    Dim key As String
                    Dim o As ServerOption
                    While x.Next
                        key = x.ValStr("name").Trim.ToLower
                        o = GetOption(x)

                        ' Remove then Add, because a plain Add would throw on an existing key.
                        If ContainsKey(key) Then
                            Me.Remove(key)
                        End If
                        Add(key, o)
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' Requests one option by name. It returns True and sets outOption only when the call
        ''' succeeds and the reply contains that name; on False, callers build the default
        ''' themselves.
        ''' </summary>
        Private Function DownloadOption(name As String, ByRef outOption As ServerOption) As Boolean
            Dim txt As String = ""
            Dim pl As String = Me.CreateXml(New String() {name}, True)
            Dim resId As Long = 0
            Dim res As Boolean

            If SimpleInterface.ExecuteProcess(mServerProcess, pl, txt, resId, False, False) Then
                res = CreateOptionFromXML(txt, name, outOption)
            Else
                res = False
            End If

            Return res
        End Function

        Private Sub AddToSyncList(name As String)
            If Not syncOptLst.Contains(name.Trim.ToLower) Then
                syncOptLst.Add(name.Trim.ToLower)
            End If
        End Sub

        Private Sub ClearSyncList()
            syncOptLst.Clear()
        End Sub

        Private Function CreateOptionFromXML(xml As String, name As String, ByRef outOpt As ServerOption) As Boolean
            Return CreateOptionFromXML(xml, name, "optionList", outOpt)
        End Function

        ''' <summary>
        ''' Scans the table for the first row whose name equals the wanted one after trimming and
        ''' lower-casing both; later rows with the same name are ignored.
        ''' </summary>
        Private Function CreateOptionFromXML(xml As String, name As String, xmlTabName As String, ByRef outOpt As ServerOption) As Boolean
            Dim x As New Common.Data.XML.Manager(xml)
            Dim res As Boolean = False

            If x.IsValid AndAlso x.SetTable(xmlTabName) Then
                While x.Next
                    If x.ValStr("name").Trim.ToLower.Equals(name.Trim.ToLower) Then
                        outOpt = GetOption(x)
                        res = True
                        Exit While
                    End If
                End While
            End If
            Return res
        End Function

        ''' <summary>
        ''' Builds an option from the current row. It starts as a NUMBER option holding 0, then
        ''' takes its type from the type column (1 BOOL, 2 NUMBER, 3 DATE, 4 STRING, 5 CLOB) and
        ''' reads value to match. A type outside these leaves every value at its default, and the
        ''' name keeps the server's casing.
        ''' </summary>
        Private Function GetOption(x As Common.Data.XML.Manager) As ServerOption
            Dim o As New ServerOption(x.ValStr("name"), 0)
            o.Type = x.ValNum("type")
            If o.Type = ServerOption.OptionType.BOOL Then
                o.ValBool = x.ValBool("value")
            ElseIf o.Type = ServerOption.OptionType.NUMBER Then
                o.ValNum = x.ValNum("value")
            ElseIf o.Type = ServerOption.OptionType.STRING Then
                o.ValStr = x.ValStr("value")
            ElseIf o.Type = ServerOption.OptionType.CLOB Then
                o.ValStr = x.ValStr("value")
            ElseIf o.Type = ServerOption.OptionType.DATE Then
                o.ValDate = x.ValDate("value")
            End If

            Return o
        End Function

        ''' <summary>
        ''' Builds the payload shared by requests and uploads. The info row holds the identity key
        ''' and value, the allOptions flag when asked, includeHelpLinks False and the two-letter
        ''' language of the installed UI culture; the optionList table follows. Action 16 asks for
        ''' options by name only, while action 15 carries names with types and values.
        ''' </summary>
        Public Function CreateXml(names As String(), isRequest As Boolean, Optional requestAllOptions As Boolean = False) As String
            Dim x As New Common.Data.XML.Manager
            x.AddTable("info")
            x.AddNew()
            x.ValStr(GetIdentityKey()) = GetIdentityVal()
            If requestAllOptions Then
                x.ValBool("allOptions") = True
            End If
            x.ValBool("includeHelpLinks") = False

            x.ValStr("osLanguage") = System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName

            If isRequest Then
                x.ValNum("action") = 16
                Me.AddKeyValue(x, names, False)
            Else
                x.ValNum("action") = 15
                Me.AddKeyValue(x, names, True)
            End If
            Return x.Source
        End Function

        ''' <summary>
        ''' Overridable so a subclass can send a different identity; the key and value become one
        ''' column of the info row.
        ''' </summary>
        Protected Overridable Function GetIdentityKey() As String
            Return "usrid"
        End Function
        Protected Overridable Function GetIdentityVal() As String
            Return meUsrId.ToString
        End Function

        ''' <summary>
        ''' Adds one row per name, trimmed and lower-cased. Values are written only for uploads and
        ''' only for names in the cache, so a name missing from the cache is sent with no type or
        ''' value. typeName carries the enum name, e.g. BOOL for type 1.
        ''' </summary>
        Private Sub AddKeyValue(x As Common.Data.XML.Manager, names As String(), withValue As Boolean)
            Dim o As ServerOption
            x.AddTable("optionList")

            For Each key As String In names
                key = key.Trim.ToLower
                x.AddNew()
                x.ValStr("name") = key

                If withValue AndAlso ContainsKey(key) Then
                    o = Item(key)
                    x.ValNum("type") = Convert.ToInt32(o.Type)

                    If o.Type = ServerOption.OptionType.BOOL Then
                        x.ValStr("typeName") = [Enum].GetName(GetType(ServerOption.OptionType), ServerOption.OptionType.BOOL)
                        x.ValBool("value") = o.ValBool
                    ElseIf o.Type = ServerOption.OptionType.NUMBER Then
                        x.ValStr("typeName") = [Enum].GetName(GetType(ServerOption.OptionType), ServerOption.OptionType.NUMBER)
                        x.ValNum("value") = o.ValNum
                    ElseIf o.Type = ServerOption.OptionType.STRING Then
                        x.ValStr("typeName") = [Enum].GetName(GetType(ServerOption.OptionType), ServerOption.OptionType.STRING)
                        x.ValStr("value") = o.ValStr
                    ElseIf o.Type = ServerOption.OptionType.CLOB Then
                        x.ValStr("typeName") = [Enum].GetName(GetType(ServerOption.OptionType), ServerOption.OptionType.CLOB)
                        x.ValStr("value") = o.ValStr
                    ElseIf o.Type = ServerOption.OptionType.DATE Then
                        x.ValStr("typeName") = [Enum].GetName(GetType(ServerOption.OptionType), ServerOption.OptionType.DATE)
                        x.ValDate("value") = o.ValDate
                    End If
                End If
            Next
        End Sub

#End Region

#Region "Virtual Props"
        ''' <summary>
        ''' These typed properties throw NotImplementedException unless a subclass overrides them;
        ''' each subclass below overrides only some of them.
        ''' </summary>
        Public Overridable Property InternServerOption() As Integer
            Get
                Throw New NotImplementedException
            End Get
            Set(value As Integer)
                Throw New NotImplementedException
            End Set
        End Property
        Public Overridable Property InternServerAdr() As String
            Get
                Throw New NotImplementedException
            End Get
            Set(value As String)
                Throw New NotImplementedException
            End Set
        End Property
        Public Overridable Property InternDbFilePath() As String
            Get
                Throw New NotImplementedException
            End Get
            Set(value As String)
                Throw New NotImplementedException
            End Set
        End Property
        Public Overridable Property ForceUseNtwDistributedData() As Boolean
            Get
                Throw New NotImplementedException
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException
            End Set
        End Property
        Public Overridable Property DownloadNetworkDistributedData As Boolean
            Get
                Throw New NotImplementedException
            End Get
            Set(value As Boolean)
                Throw New NotImplementedException
            End Set
        End Property

        Public Overridable Property InternServerServices() As String
            Get
                Throw New NotImplementedException
            End Get
            Set(value As String)
                Throw New NotImplementedException
            End Set
        End Property

#End Region

#Region "Iternal Class"

        ''' <summary>
        ''' One cached option. All value fields exist at once; Type says which one is meaningful,
        ''' but each typed getter reads its own field regardless of Type.
        ''' </summary>
        Public Class ServerOption
            Public Type As OptionType = 0
            Public Name As String = ""
            Public ValNum As Integer = 0
            Public ValBool As Boolean = False
            Public ValStr As String = ""
            Public ValDate As DateTime = New DateTime(0)

            ''' <summary>
            ''' Each constructor sets the type that matches its value argument; CLOB options are
            ''' built with the string constructor and retyped afterwards.
            ''' </summary>
            Public Sub New(inName As String, vNum As Integer)
                Name = inName
                ValNum = vNum
                Type = OptionType.NUMBER
            End Sub
            Public Sub New(inName As String, vBool As Boolean)
                Name = inName
                ValBool = vBool
                Type = OptionType.BOOL
            End Sub
            Public Sub New(inName As String, vStr As String)
                Name = inName
                ValStr = vStr
                Type = OptionType.STRING
            End Sub
            Public Sub New(inName As String, vDate As DateTime)
                Name = inName
                ValDate = vDate
                Type = OptionType.DATE
            End Sub

            ''' <summary>
            ''' These numbers are what travels in the type column, both in uploads and in parsed
            ''' replies.
            ''' </summary>
            Public Enum OptionType
                BOOL = 1
                NUMBER = 2
                [DATE] = 3
                [STRING] = 4
                CLOB = 5
            End Enum
        End Class

#End Region

    End Class

    ''' <summary>
    ''' Network-wide options, sent to the network options process. One shared instance is built by a
    ''' CreateOptions overload and read through NetworkOptions; the public constructor builds a
    ''' separate instance identified by a network id.
    ''' </summary>
    Public Class ServerNetworkOptions
        Inherits ServerOptions

        ''' <summary>
        ''' Shared instance; each CreateOptions call replaces it with a fresh one.
        ''' </summary>
        Private Shared g_ntwOptions As ServerNetworkOptions
        ''' <summary>
        ''' Throws InvalidOperationException until a CreateOptions overload has run.
        ''' </summary>
        Public Shared ReadOnly Property NetworkOptions As ServerNetworkOptions
            Get
                If g_ntwOptions Is Nothing Then
                    Throw New InvalidOperationException("Options have not been initialised")
                End If
                Return g_ntwOptions
            End Get
        End Property

        Public Shared Sub CreateOptions(ByVal userid As Long, ByVal x As Common.Data.XML.Manager)
            ServerNetworkOptions.CreateOptions(userid, x, "optionList")
        End Sub

        ''' <summary>
        ''' Loads from XML already received, so no request is sent; the flag set by InitFromXml then
        ''' stops per-option downloads.
        ''' </summary>
        Public Shared Sub CreateOptions(ByVal userid As Long, ByVal xml As Common.Data.XML.Manager, ByVal xmlTabName As String)
            g_ntwOptions = New ServerNetworkOptions(userid)
            g_ntwOptions.InitFromXml(xml, xmlTabName)
        End Sub

        ''' <summary>
        ''' Fetches all options from the server. If that call fails the instance stays empty and
        ''' later reads try per-option downloads.
        ''' </summary>
        Public Shared Sub CreateOptions(ByVal userid As Long)
            g_ntwOptions = New ServerNetworkOptions(userid)
            g_ntwOptions.InitAllOptions()
        End Sub

        ''' <summary>
        ''' CInt throws OverflowException for an id outside the Integer range.
        ''' </summary>
        Private Sub New(ByVal usrId As Long)
            MyBase.New(CInt(usrId), ServerObject.Type.SBONetworkOptions)
        End Sub

        Private mNetworkId As Integer = 0
        ''' <summary>
        ''' With a network id above 0, requests identify by treeid instead of usrid, and the user id
        ''' is 0.
        ''' </summary>
        Public Sub New(ByVal inNetworkId As Long, isNetworkId As Integer)
            MyBase.New(0, ServerObject.Type.SBONetworkOptions)
            mNetworkId = inNetworkId
        End Sub

        ''' <summary>
        ''' Sends treeid and the network id when one was given, otherwise usrid and the user id.
        ''' </summary>
        Protected Overrides Function GetIdentityKey() As String
            If mNetworkId > 0 Then
                Return "treeid"
            Else
                Return "usrid"
            End If
        End Function
        Protected Overrides Function GetIdentityVal() As String
            If mNetworkId > 0 Then
                Return mNetworkId.ToString
            Else
                Return meUsrId.ToString
            End If
        End Function

#Region "Typed Network Options"

        ''' <summary>
        ''' Each typed property below maps to the option of the same name;
        ''' DownloadNetworkDistributedData is not overridden here and still throws.
        ''' </summary>
        Public Overrides Property InternServerOption() As Integer
            Get
                Return Me.ValNum("InternServerOption")
            End Get
            Set(value As Integer)
                Me.ValNum("InternServerOption") = value
            End Set
        End Property

        Public Overrides Property InternServerAdr() As String
            Get
                Return Me.ValStr("InternServerAdr")
            End Get
            Set(value As String)
                Me.ValStr("InternServerAdr") = value
            End Set
        End Property
        Public Overrides Property InternDbFilePath() As String
            Get
                Return Me.ValStr("InternDbFilePath")
            End Get
            Set(value As String)
                Me.ValStr("InternDbFilePath") = value
            End Set
        End Property
        Public Overrides Property ForceUseNtwDistributedData() As Boolean
            Get
                ' Me(...) goes through the default boolean indexer.
                Return Me("ForceUseNtwDistributedData")
            End Get
            Set(value As Boolean)
                Me("ForceUseNtwDistributedData") = value
            End Set
        End Property
        Public Overrides Property InternServerServices() As String
            Get
                Return Me.ValStr("InternServerServices")
            End Get
            Set(value As String)
                Me.ValStr("InternServerServices") = value
            End Set
        End Property
#End Region

    End Class
