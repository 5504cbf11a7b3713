''' <summary>
'''     Daten der bekommentierten Dokumente.
''' </summary>
Public Class ServerDocComment

    ''' <summary>
    ''' Liste mit Bewertungsstat.
    ''' </summary>
    Private meStatLst As VelneZa.DocCmtStatusList = New VelneZa.DocCmtStatusList

    ''' <summary>
    ''' Liste aller kommentierungsberechtigten User.
    ''' </summary>
    Private meUsrLst As IxsaLix.Types.User() = New IxsaLix.Types.User() {}

    ''' <summary>
    ''' Flag das Bewertungsstat. geladen wurden.
    ''' </summary>
    Private meStatLstLoaded As Boolean = False

    ''' <summary>
    ''' Falg das User geladen wurden.
    ''' </summary>
    Private meUsrLstLoaded As Boolean = False

    ''' <summary>
    ''' lifert die Bewertungs status.
    ''' </summary>
    ''' <value>cDocCmtStatusList</value>
    ''' <returns>Bewertungs status.</returns>
    Public ReadOnly Property StatusList() As VelneZa.DocCmtStatusList
        Get
            ' The list is loaded on first access only; after that the cached list is returned,
            ' even when it is empty.
            If meStatLstLoaded = False Then
                Call UpdateStatus(False)
            End If
            Return meStatLst
        End Get
    End Property


    ''' <summary>
    ''' liefert eine Liste von USerm die eine kommentar haben.
    ''' </summary>
    ''' <value>User[]</value>
    Public ReadOnly Property UserList() As IxsaLix.Types.User()
        Get
            ' Same rule as StatusList: the users are read once, then the cached array is
            ' returned.
            If meUsrLstLoaded = False Then
                Call UpdateUser(False)
            End If
            Return meUsrLst
        End Get
    End Property

    ''' <summary>
    ''' Liest alle Kommentare von Server. 
    ''' </summary>
    ''' <param name="onlyIfEmpty">Cache löschen, wenn True wird nur gelesen wenn die liste leer ist</param>
    Public Sub UpdateAll(ByVal onlyIfEmpty As Boolean)
        ' Users are read before statuses; the two reads do not depend on each other.
        Call UpdateUser(onlyIfEmpty)
        Call UpdateStatus(onlyIfEmpty)
    End Sub

    ''' <summary>
    ''' Liest die User Liste.
    ''' </summary>
    Public Sub UpdateUser(ByVal onlyIfEmpty As Boolean)
        Dim readList As Boolean = False
        ' With onlyIfEmpty True a read is wanted only while the cached array has no entries;
        ' with False a read is wanted in any case.
        If onlyIfEmpty = True Then
            readList = (meUsrLst.Length = 0)
        Else
            readList = True
        End If
        ' The loaded flag only records that a read has happened; with onlyIfEmpty False
        ' every call reads the list again and refreshes the cache.
        If readList = True Then
            meUsrLst = Array.ConvertAll(VelneZa.ServerDocComment.GetAllUsrInGroup(MeGlob.Glob.User.Id), Function(m) New IxsaLix.Types.User(m.Id, m.Name) With {.PreName = m.PreName, .SurName = m.SurName, .Email = m.Email})
            meUsrLstLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Lest die Status Liste.
    ''' </summary>
    Public Sub UpdateStatus(ByVal onlyIfEmpty As Boolean)
        Dim readList As Boolean = False
        ' Same rule as UpdateUser: an empty list counts as not read, and onlyIfEmpty False
        ' always reads the status list again.
        If onlyIfEmpty = True Then
            readList = (meStatLst.Count = 0)
        Else
            readList = True
        End If
        If readList = True Then
            meStatLst = VelneZa.ServerDocComment.GetCmtStatusList()
            meStatLstLoaded = True
        End If
    End Sub
End Class
