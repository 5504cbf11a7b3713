' Reads and writes the permission settings of one object through a server process. GetPmsObject
' sends an "info" request with action m_actionoffset+1, and Parse turns the reply tables into
' User, UserGroup and Network objects and Permission entries, all gathered in a PmsObject.
' ApplyPms sends action m_actionoffset+2 with "treepms", "grppms" and "usrpms" tables of new
' masks, then passes each returned table to CheckStatus with "OK". Masks are Int64 bit sets, and
' PmsObject derives each user's effective mask by OR-ing the network, group and user entries over
' the users each target expands to. The process type given to the constructor selects the server
' process for both requests.
Imports Common


Public Class Permissions
    Inherits ServerCommClass

    ''' <summary>
    ''' Process type handed to ExecuteProcess for both the read and the apply request; it is set
    ''' only by the constructors.
    ''' </summary>
    Protected m_procno As ServerObject.Type
    ''' <summary>
    ''' Base of the action codes: the read request sends offset+1 (10001 with the default) and the
    ''' apply request sends offset+2 (10002).
    ''' </summary>
    Protected m_actionoffset As Int64 = 10000

    Sub New(t As ServerObject.Type)
        m_procno = t
    End Sub

    ''' <summary>
    ''' The first constructor uses the base class's parameterless constructor, so m_userId is then
    ''' whatever that leaves; this one passes userid on to the base.
    ''' </summary>
    Sub New(userid As Int32, t As ServerObject.Type)
        MyBase.New(userid)
        m_procno = t
    End Sub

    ''' <summary>
    ''' errcode is not inspected here, unlike in ApplyPms. The reply goes straight to Parse, and
    ''' Parse's validity check is the step that turns a malformed reply into an exception.
    ''' </summary>
    Public Function GetPmsObject(objectid As Int64) As PmsObject
        Dim outserial As String
        Dim xmlparams As String
        xmlparams = GetPmsXml(m_userId, objectid)
        outserial = ""
        Dim errcode As Int64
        ' outserial is set to empty before the call and is read afterwards as the reply text.
        SimpleInterface.ExecuteProcess(Me.m_procno, xmlparams, outserial, errcode, False, False)

        Return Me.Parse(outserial, objectid)
    End Function

    ''' <summary>
    ''' The tables are read in a fixed order because later tables look up objects built by earlier
    ''' ones: "tree" must come before "grp", and "user" before "grprel", "treerel" and "usrpms". A
    ''' table the reply lacks is skipped because SetTable returns False.
    ''' </summary>
    Protected Function Parse(xml As String, objectid As Int64) As PmsObject
        Dim usrDict As New Dictionary(Of Int64, User)
        Dim grpDict As New Dictionary(Of Int64, UserGroup)
        Dim netwDict As New Dictionary(Of Int64, Network)
        Dim usrPmsDict As New Dictionary(Of Int64, Permission)
        Dim usrGrpPmsDict As New Dictionary(Of Int64, Permission)
        Dim usrNetPmsDict As New Dictionary(Of Int64, Permission)
        Dim xmlm As New Common.Data.XML.Manager(xml)

        If Not xmlm.IsValid Then
            ' The exception message is the raw reply text itself.
            Throw New Exception(xml)
        End If

        If xmlm.SetTable("tree") Then
            While xmlm.Next
                Dim nw As New Network
                nw.ID = xmlm.ValNum("treeid")
                nw.Name = xmlm.ValStr("name")
                ' Dictionary.Add throws ArgumentException if two tree rows carry the same treeid.
                netwDict.Add(nw.ID, nw)
            End While
        End If
        If xmlm.SetTable("grp") Then
            While xmlm.Next
                Dim g As New UserGroup
                g.ID = xmlm.ValNum("grpid")
                g.Name = xmlm.ValStr("name")
                grpDict.Add(g.ID, g)
                Dim tmp As Int64 = xmlm.ValNum("treeid")
                ' The indexer throws KeyNotFoundException when the group's treeid has no tree row.
                ' For example, a grp row with treeid 5 and no tree row 5 aborts the whole parse.
                netwDict(tmp).AddGrp(g)
                'eig. sollte die treeid an dieser stelle immer gefüllt sein
            End While
        End If
        If xmlm.SetTable("user") Then
            While xmlm.Next
                Dim u As New User
                u.ID = xmlm.ValNum("usrid")
                u.Name = xmlm.ValStr("name")
                usrDict.Add(u.ID, u)
            End While
        End If
        If xmlm.SetTable("grprel") Then
            While xmlm.Next
                Dim grpid As Int64 = xmlm.ValNum("grpid")
                Dim usrid As Int64 = xmlm.ValNum("usrid")
                ' Membership rows that name an unknown group or user are skipped without error.
                If grpDict.ContainsKey(grpid) AndAlso usrDict.ContainsKey(usrid) Then
                    grpDict(grpid).AddUser(usrDict(usrid))
                Else
                    'no group or no user with this ID in table
                End If
            End While
        End If
        If xmlm.SetTable("treerel") Then
            While xmlm.Next
                Dim treeid As Int64 = xmlm.ValNum("treeid")
                Dim usrid As Int64 = xmlm.ValNum("usrid")
                If usrDict.ContainsKey(usrid) Then
                    ' Only the user is checked. An unknown treeid throws KeyNotFoundException, and
                    ' a user listed twice for the same network makes Network.AddUser throw.
                    netwDict(treeid).AddUser(usrDict(usrid))
                Else
                    'no user with this ID in table
                    '##Network consists of a not existing user!!!
                End If
            End While
        End If
        If xmlm.SetTable("treepms") Then
            While xmlm.Next
                Dim treeid As Int64 = xmlm.ValNum("treeid")
                Dim tmp As Int64 = xmlm.ValNum("pms")
                ' Permission rows for unknown networks are dropped, and a second row for the same
                ' treeid makes Add throw. ID is 0 here, not the object id that CreatePermission
                ' would set.
                If netwDict.ContainsKey(treeid) Then
                    Dim pm As New Permission
                    pm.ID = 0
                    pm.C = netwDict(treeid)
                    pm.PMS = tmp
                    usrNetPmsDict.Add(treeid, pm)
                End If
            End While
        End If
        If xmlm.SetTable("grppms") Then
            While xmlm.Next
                Dim grpid As Int64 = xmlm.ValNum("grpid")
                Dim tmp As Int64 = xmlm.ValNum("pms")
                If grpDict.ContainsKey(grpid) Then
                    Dim pm As New Permission
                    pm.ID = 0
                    pm.C = grpDict(grpid)
                    pm.PMS = tmp
                    usrGrpPmsDict.Add(grpid, pm)
                End If
            End While
        End If
        If xmlm.SetTable("usrpms") Then
            While xmlm.Next
                Dim usrid As Int64 = xmlm.ValNum("usrid")
                Dim tmp As Int64 = xmlm.ValNum("pms")
                Dim pm As New Permission
                pm.ID = 0
                ' Unlike groups and networks, an unknown user is kept as a placeholder User, so
                ' usrid 42 becomes "[USER42]". That placeholder also appears in the PmsObject's
                ' user list. If several rows share a usrid, the first one wins.
                If Not usrDict.ContainsKey(usrid) Then usrDict.Add(usrid, New User(usrid, "[USER" & usrid.ToString & "]"))
                pm.C = usrDict(usrid)
                pm.PMS = tmp
                If Not usrPmsDict.ContainsKey(usrid) Then usrPmsDict.Add(usrid, pm)
            End While
        End If

        ' The three permission dictionaries are handed over by reference through SetPms, so later
        ' PmsObject.ApplyPms calls change these same instances.
        Dim pmsobj As New PmsObject(objectid)
        For Each val As KeyValuePair(Of Int64, User) In usrDict
            pmsobj.AddUser(val.Value)
        Next
        For Each val As KeyValuePair(Of Int64, UserGroup) In grpDict
            pmsobj.AddGrp(val.Value)
        Next
        For Each val As KeyValuePair(Of Int64, Network) In netwDict
            pmsobj.AddNetwork(val.Value)
        Next

        pmsobj.SetPms(usrPmsDict, usrGrpPmsDict, usrNetPmsDict)

        Return pmsobj
    End Function

    ''' <summary>
    ''' Builds a one-row "info" table carrying the caller id, the read action and the object id.
    ''' </summary>
    Protected Function GetPmsXml(userid As Int64, id As Int64) As String
        Dim xmlm = New Common.Data.XML.Manager
        xmlm.AddTable("info")
        xmlm.AddNew()
        xmlm.ValNum("usrid") = userid
        xmlm.ValNum("action") = m_actionoffset + 1 '10001
        xmlm.ValNum("id") = id
        Return xmlm.Source
    End Function

    '################## Apply Permissions ##################

    Public Sub ApplyPms(objectid As Int64, usrpms As Dictionary(Of Int64, Permission), grppms As Dictionary(Of Int64, Permission), treepms As Dictionary(Of Int64, Permission))
        ' Sends the new masks to the server. A non-zero errcode throws with the reply text as the
        ' message, before the reply is parsed.
        Dim outserial As String
        Dim xmlparams As String
        xmlparams = GetApplyXml(m_userId, objectid, usrpms, grppms, treepms)
        outserial = ""
        Dim errcode As Int64
        SimpleInterface.ExecuteProcess(Me.m_procno, xmlparams, outserial, errcode, False, False)
        If errcode <> 0 Then
            Throw New Exception(outserial)
        End If

        ' This reply is not run through IsValid, unlike in Parse.
        Dim xmlm As New Common.Data.XML.Manager(outserial)

        ' Each status table is checked only if the reply contains it. What CheckStatus does with
        ' "OK" is decided there.
        If xmlm.SetTable("treepms") Then
            Me.CheckStatus(xmlm, "OK")
        End If
        If xmlm.SetTable("grppms") Then
            Me.CheckStatus(xmlm, "OK")
        End If
        If xmlm.SetTable("usrpms") Then
            Me.CheckStatus(xmlm, "OK")
        End If
    End Sub

    ''' <summary>
    ''' The dictionary keys are ignored here, and each row's id comes from the Permission's C.ID. An
    ''' empty dictionary produces no table at all, and a Nothing dictionary throws on Count.
    ''' </summary>
    Protected Function GetApplyXml(usrid As Int32, objectid As Int64, usrpms As Dictionary(Of Int64, Permission), grppms As Dictionary(Of Int64, Permission), treepms As Dictionary(Of Int64, Permission)) As String
        Dim xmlm = New Common.Data.XML.Manager
        xmlm.AddTable("info")
        xmlm.AddNew()
        xmlm.ValNum("usrid") = usrid
        xmlm.ValNum("action") = m_actionoffset + 2 '10002
        xmlm.ValNum("id") = objectid

        If treepms.Count > 0 Then
            xmlm.AddTable("treepms")
            For Each val As KeyValuePair(Of Int64, Permission) In treepms
                xmlm.AddNew()
                ' C must be set, or reading C.ID throws NullReferenceException.
                xmlm.ValNum("treeid") = val.Value.C.ID
                xmlm.ValNum("newpms") = val.Value.PMS
            Next
        End If

        If grppms.Count > 0 Then
            xmlm.AddTable("grppms")
            For Each val As KeyValuePair(Of Int64, Permission) In grppms
                xmlm.AddNew()
                xmlm.ValNum("grpid") = val.Value.C.ID
                xmlm.ValNum("newpms") = val.Value.PMS
            Next
        End If

        If usrpms.Count > 0 Then
            xmlm.AddTable("usrpms")
            For Each val As KeyValuePair(Of Int64, Permission) In usrpms
                xmlm.AddNew()
                xmlm.ValNum("usrid") = val.Value.C.ID
                xmlm.ValNum("newpms") = val.Value.PMS
            Next
        End If
        Return xmlm.Source
    End Function
    

    '################## Classes ##################

    Public Class Permission
        ''' <summary>
        ''' Parse stores 0 in m_id, while CreatePermission and the GetPermissions methods store the
        ''' PmsObject's object id.
        ''' </summary>
        Protected m_id As Int64
        ''' <summary>
        ''' The user, group or network the mask is granted to. ApplPms expands it to users through
        ''' GetUser.
        ''' </summary>
        Protected x As IPermittedObject
        Protected m_pms As Int64

        Public Property ID As Int64
            Get
                Return m_id
            End Get
            Set(value As Int64)
                m_id = value
            End Set
        End Property

        ''' <summary>
        ''' The backing field is Int64, so the full 64-bit permission mask can be stored.
        ''' </summary>
        Public Property PMS As Int64
            Get
                Return m_pms
            End Get
            Set(value As Int64)
                m_pms = value
            End Set
        End Property

        Public Property C As IPermittedObject
            Get
                Return x
            End Get
            Set(value As IPermittedObject)
                x = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Throws NullReferenceException if C was never set.
            Return x.ToString & " Permission: " & m_pms.ToString
        End Function
    End Class

    Public Class Network
        Implements IPermittedObject
        Protected m_id As Int64
        Protected m_name As String

        ''' <summary>
        ''' Members are keyed by ID, so adding the same user or group twice throws
        ''' ArgumentException.
        ''' </summary>
        Protected m_user As New Dictionary(Of Int64, User)
        Protected m_groups As New Dictionary(Of Int64, UserGroup)

        Public Property ID As Int64 Implements IPermittedObject.ID
            Get
                Return m_id
            End Get
            Set(value As Int64)
                m_id = value
            End Set
        End Property

        Public Property Name As String Implements IPermittedObject.Name
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property

        Public Sub AddUser(usr As User)
            m_user.Add(usr.ID, usr)
        End Sub

        Public Sub AddGrp(grp As UserGroup)
            m_groups.Add(grp.ID, grp)
        End Sub

        ''' <summary>
        ''' Returns only users added directly with AddUser (from "treerel"), not members of the
        ''' groups in m_groups. So a network mask reaches only those direct users in ApplPms.
        ''' </summary>
        Public Function GetUser() As User() Implements IPermittedObject.GetUser
            Dim l As New List(Of User)
            For Each val As KeyValuePair(Of Int64, User) In m_user
                l.Add(val.Value)
            Next
            Return l.ToArray()
        End Function

        Public Function GetGroups() As UserGroup()
            Dim l As New List(Of UserGroup)
            For Each val As KeyValuePair(Of Int64, UserGroup) In m_groups
                l.Add(val.Value)
            Next
            Return l.ToArray()
        End Function

        Public Overrides Function ToString() As String
            Return "[NETWORK " & m_id.ToString & "] " & m_name
        End Function
    End Class

    Public Class UserGroup
        Implements IPermittedObject
        Protected m_id As Int64
        Protected m_name As String

        ''' <summary>
        ''' Keyed by user ID, so adding the same user twice throws ArgumentException.
        ''' </summary>
        Protected m_user As New Dictionary(Of Int64, User)

        Sub New()

        End Sub

        Sub New(id As Int64, name As String)
            m_id = id
            m_name = name
        End Sub

        Public Property ID As Int64 Implements IPermittedObject.ID
            Get
                Return m_id
            End Get
            Set(value As Int64)
                m_id = value
            End Set
        End Property

        Public Property Name As String Implements IPermittedObject.Name
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property

        Public Sub AddUser(usr As User)
            m_user.Add(usr.ID, usr)
        End Sub

        ''' <summary>
        ''' Lists the group's direct members, the users a group mask is OR-ed into when effective
        ''' permissions are computed.
        ''' </summary>
        Public Function GetUser() As User() Implements IPermittedObject.GetUser
            Dim l As New List(Of User)
            For Each val As KeyValuePair(Of Int64, User) In m_user
                l.Add(val.Value)
            Next
            Return l.ToArray()
        End Function

        Public Overrides Function ToString() As String
            Return "[USERGROUP " & m_id.ToString & "] " & m_name
        End Function
    End Class

    Public Class User
        Implements IPermittedObject
        Protected m_id As Int64
        Protected m_name As String

        Sub New()

        End Sub

        Sub New(id As Int64, name As String)
            m_id = id
            m_name = name
        End Sub

        Public Property ID As Int64 Implements IPermittedObject.ID
            Get
                Return m_id
            End Get
            Set(value As Int64)
                m_id = value
            End Set
        End Property

        Public Property Name As String Implements IPermittedObject.Name
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return "[USER " & m_id.ToString & "] " & m_name
        End Function

        Public Function GetUser() As User() Implements IPermittedObject.GetUser
            ' A user expands to itself alone, so a user mask affects only that user.
            Return New User() {Me}
        End Function
    End Class

    ''' <summary>
    ''' Description of an object that can have permissions connected with it(User, Usergroup, Network...).
    ''' </summary>
    Public Class PmsObject
        Protected m_objectid As Int64
        ''' <summary>
        ''' The three dictionaries map target IDs to Permission entries, while the three lists below
        ''' hold every known user, group and network, including those without an entry.
        ''' </summary>
        Protected m_userPms As Dictionary(Of Int64, Permission)
        Protected m_grpPms As Dictionary(Of Int64, Permission)
        Protected m_netwPms As Dictionary(Of Int64, Permission)
        Protected m_user As List(Of User)
        Protected m_grps As List(Of UserGroup)
        Protected m_netw As List(Of Network)

        Sub New(objectid As Int64)
            m_objectid = objectid
            m_userPms = New Dictionary(Of Int64, Permission)
            m_grpPms = New Dictionary(Of Int64, Permission)
            m_netwPms = New Dictionary(Of Int64, Permission)
            m_user = New List(Of User)
            m_grps = New List(Of UserGroup)
            m_netw = New List(Of Network)
        End Sub

        Public Sub SetPms(usrPms As Dictionary(Of Int64, Permission), grpPms As Dictionary(Of Int64, Permission), treepms As Dictionary(Of Int64, Permission))
            ' Stores the caller's dictionaries themselves rather than copies of them.
            m_userPms = usrPms
            m_grpPms = grpPms
            m_netwPms = treepms
        End Sub

        Public Sub AddUser(u As User)
            m_user.Add(u)
        End Sub
        Public Sub AddGrp(g As UserGroup)
            m_grps.Add(g)
        End Sub
        Public Sub AddNetwork(n As Network)
            m_netw.Add(n)
        End Sub

        ''' <summary>
        ''' Creates a connection between a PmsObject and a IPermittedObject.
        ''' </summary>
        ''' <param name="c">e.g. User, Group, Network...</param>
        ''' <param name="pms">Permission. Note: Every bit set in the Long decides one specific permission. </param>
        Public Function CreatePermission(c As IPermittedObject, pms As Int64) As Permission
            ' Only builds the Permission. It is not added to any of this object's dictionaries.
            Return New Permission() With {.ID = m_objectid, .C = c, .PMS = pms}
        End Function

        ''' <summary>
        ''' Returns the stored user entries. With createEmpty it also adds a PMS 0 entry for each
        ''' listed user that lacks one, matched by C.ID. Two stored entries with the same C.ID make
        ''' d.Add throw.
        ''' </summary>
        Public Function GetPermissionsUser(Optional createEmpty As Boolean = False) As Permission()
            Dim l As New List(Of Permission)
            Dim d As Dictionary(Of Int64, Permission) = Nothing
            If createEmpty Then
                d = New Dictionary(Of Int64, Permission)
            End If
            For Each val As KeyValuePair(Of Int64, Permission) In m_userPms
                l.Add(val.Value)
                If createEmpty Then
                    d.Add(val.Value.C.ID, val.Value)
                End If
            Next
            If createEmpty Then
                For Each val As User In m_user
                    If Not d.ContainsKey(val.ID) Then
                        Dim p As New Permission
                        p.C = val
                        p.PMS = 0
                        p.ID = m_objectid
                        l.Add(p)
                        d.Add(val.ID, p)
                    End If
                Next
            End If
            Return l.ToArray
        End Function

        ''' <summary>
        ''' Same scheme as GetPermissionsUser, applied to group entries and the group list.
        ''' </summary>
        Public Function GetPermissionsUserGrp(Optional createEmpty As Boolean = False) As Permission()
            Dim l As New List(Of Permission)
            Dim d As Dictionary(Of Int64, Permission) = Nothing
            If createEmpty Then
                d = New Dictionary(Of Int64, Permission)
            End If
            For Each val As KeyValuePair(Of Int64, Permission) In m_grpPms
                l.Add(val.Value)
                If createEmpty Then
                    d.Add(val.Value.C.ID, val.Value)
                End If
            Next
            If createEmpty Then
                For Each val As UserGroup In m_grps
                    If Not d.ContainsKey(val.ID) Then
                        Dim p As New Permission
                        p.C = val
                        p.PMS = 0
                        p.ID = m_objectid
                        l.Add(p)
                        d.Add(val.ID, p)
                    End If
                Next
            End If
            Return l.ToArray
        End Function

        ''' <summary>
        ''' Same scheme as GetPermissionsUser, applied to network entries and the network list.
        ''' </summary>
        Public Function GetPermissionsNetwork(Optional createEmpty As Boolean = False) As Permission()
            Dim l As New List(Of Permission)
            Dim d As Dictionary(Of Int64, Permission) = Nothing
            If createEmpty Then
                d = New Dictionary(Of Int64, Permission)
            End If
            For Each val As KeyValuePair(Of Int64, Permission) In m_netwPms
                l.Add(val.Value)
                If createEmpty Then
                    d.Add(val.Value.C.ID, val.Value)
                End If
            Next
            If createEmpty Then
                For Each val As Network In m_netw
                    If Not d.ContainsKey(val.ID) Then
                        Dim p As New Permission
                        p.C = val
                        p.PMS = 0
                        p.ID = m_objectid
                        l.Add(p)
                        d.Add(val.ID, p)
                    End If
                Next
            End If
            Return l.ToArray
        End Function

        ''' <summary>
        ''' Returns all effective permissions (User-, Userrgroup-, Networkrights applied)
        ''' </summary>
        ''' <param name="createEmpty">if =True then for Users without any permission an empty permission is returned. </param>
        Public Function GetEffectivePermissionsUser(Optional createEmpty As Boolean = False) As Permission()
            ' Every listed user starts at 0, then the network, group and user masks are OR-ed in.
            ' Because OR only adds bits, the order does not change the result, and a user entry
            ' cannot remove bits granted through a group or network. For example, network 1, group
            ' 4 and user 2 give 7.
            Dim d As New Dictionary(Of Int64, Int64)
            Dim dc As New Dictionary(Of Int64, User)

            For Each val As User In m_user
                ' Add throws if m_user holds the same ID twice.
                d.Add(val.ID, 0)
                dc.Add(val.ID, val)
            Next

            For Each val As KeyValuePair(Of Int64, Permission) In m_netwPms
                ApplPms(val.Value, d)
            Next
            For Each val As KeyValuePair(Of Int64, Permission) In m_grpPms
                ApplPms(val.Value, d)
            Next
            For Each val As KeyValuePair(Of Int64, Permission) In m_userPms
                ApplPms(val.Value, d)
            Next

            Dim l As New List(Of Permission)
            For Each val As KeyValuePair(Of Int64, Int64) In d
                ' Users whose combined mask is 0 are left out unless createEmpty is set. Only
                ' positive values count, so a mask with bit 63 set (a negative Int64) is also left
                ' out.
                If createEmpty OrElse val.Value > 0 Then
                    Dim p As New Permission
                    p.ID = m_objectid
                    p.PMS = val.Value
                    p.C = dc(val.Key)
                    l.Add(p)
                End If
            Next

            Return l.ToArray
        End Function

        Protected Sub ApplPms(p As Permission, pmsDict As Dictionary(Of Int64, Int64))
            For Each val As User In p.C.GetUser()
                ' pmsDict(val.ID) throws KeyNotFoundException for a user that is not in m_user,
                ' such as a member of a group added without also adding that user.
                pmsDict(val.ID) = pmsDict(val.ID) Or p.PMS
            Next
        End Sub

        Public Function GetUser() As User()
            Return m_user.ToArray
        End Function
        Public Function GetGrps() As UserGroup()
            Return m_grps.ToArray()
        End Function
        Public Function GetNetwrks() As Network()
            Return m_netw.ToArray()
        End Function

        ''' <summary>
        ''' Applys the given permissions to the actual object.
        ''' </summary>
        ''' <param name="usrpms">Dictionary that maps (User)IDs to Permissions.</param>
        ''' <param name="grppms">Dictionary that maps (UserGroup)IDs to Permissions.</param>
        ''' <param name="treepms">Dictionary that maps (Network)IDs to Permissions.</param>
        Public Sub ApplyPms(usrpms As Dictionary(Of Int64, Permission), grppms As Dictionary(Of Int64, Permission), treepms As Dictionary(Of Int64, Permission))
            ' Updates only this in-memory object and sends nothing to the server. Entries are
            ' matched by dictionary key, not by C.ID, and an existing key is replaced.
            For Each val As KeyValuePair(Of Int64, Permission) In usrpms
                If m_userPms.ContainsKey(val.Key) Then
                    m_userPms(val.Key) = val.Value
                Else
                    m_userPms.Add(val.Key, val.Value)
                End If
            Next
            For Each val As KeyValuePair(Of Int64, Permission) In grppms
                If m_grpPms.ContainsKey(val.Key) Then
                    m_grpPms(val.Key) = val.Value
                Else
                    m_grpPms.Add(val.Key, val.Value)
                End If
            Next
            For Each val As KeyValuePair(Of Int64, Permission) In treepms
                If m_netwPms.ContainsKey(val.Key) Then
                    m_netwPms(val.Key) = val.Value
                Else
                    m_netwPms.Add(val.Key, val.Value)
                End If
            Next
        End Sub

        Public Function GetNetworkPermission(agid As Int64) As Int64
            ' agid is looked up as a network ID in the network permission entries.
            If m_netwPms.ContainsKey(agid) Then
                ' Returns the PMS of the given network, or 0 when it has no permission.
                Return m_netwPms(agid).PMS
            Else
                Return 0
            End If
        End Function

    End Class

    Public Interface IPermittedObject
        ''' <summary>
        ''' Implemented by User, UserGroup and Network. GetUser expands a target into the users its
        ''' mask applies to.
        ''' </summary>
        Property ID As Int64
        Property Name As String

        Function GetUser() As User()
    End Interface

End Class
