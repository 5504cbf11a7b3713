Namespace Types.Search
''' <summary>
''' Where a search is kept. Database, global and globNEW are one place (saved on the server);
''' file, LOC_FILE and ISF_File are one place (a search file on disk). The search window names
''' them by number: 3 is Global, 5 is File (its open and save menus, the saved-search block).
''' </summary>
Public Enum Location
    NONE = 0
    LoadDb = 1
    SystemDrive = 2
    Database = 3
    [global] = Database
    globNEW = Database
    Simple = 4
    file = 5
    LOC_FILE = file
    ISF_File = file
    Saved = 6
    Srch = 7
    Result = 8
    cGeneric = 9
    localOLD = 10
    localNEW = 11
    pc = 12
    server = 13
    quickSearches = 14
    All = 15
    Up = 16
    Down = 17
End Enum

''' <summary>
''' Format of a search's conditions: 1.0 and 2.0 are the old forms, 3.0 the current one.
''' </summary>
Public Enum Format
    Version10 = 1
    Version20 = 2
    Version30 = 3
    Advanced = 4
    Version1 = Version10
    Version2 = Version20
    cCondOld = Version20
    cCondNew = Version30
    current = Version30
End Enum

''' <summary>
''' How a sub-search field holds its search: as the object itself (SearchObj, searchObjectX) or as
''' the id of a stored search (1).
''' </summary>
Public Enum SubSearchValueType
    SearchObj = 0
    searchObjectX = SearchObj
End Enum

''' <summary>
''' The global search server's open actions (process InGlobalSearch6, info/action).
''' </summary>
Public Enum SearchQueryType
    listOwnVisible = 2
    listAll = 8
    [single] = 9
End Enum

''' <summary>
''' One condition of a search, or a sub-search (isSubSearch) joined to its parent search parId
''' with the operator op at position pos.
''' </summary>
Public Class Field
    Public op As String = ""
    Public pos As Integer
    Public xmlCond As String = ""
    Public isSubSearch As Boolean
    Public subSrchValType As SubSearchValueType
    Public subSearchObj As [Object]
    Public subSearchId As Long
    Public parId As Long

    ''' <summary>A copy of the field; a sub-search object is shared.</summary>
    Public Function Clone() As Field
        Return DirectCast(MemberwiseClone(), Field)
    End Function
End Class

''' <summary>
''' The fields of a search keyed by their position.
''' </summary>
Public Class FieldList
    Inherits Hashtable
End Class

''' <summary>
''' A saved search: its conditions (fields, with sub-searches), where it is kept and its server
''' record (owner, times, result lists to append to or save as, permission).
''' </summary>
Public Class [Object]
    ''' <summary>Permission marks that are not a server level.</summary>
    Public Enum PmsType
        History = 0
    End Enum

    Public id As Long
    Public name As String = ""
    Public fields As New FieldList
    Public type As Location
    Public version As Format = Format.current
    Public filePath As String = ""
    Public srchXml As String = ""
    Public actionId As Integer
    Public appendResultId As Long
    Public saveResultId As Long
    Public saveResultName As String = ""
    Public includeWholeFam As Boolean
    Public searchInPublicSegments As Boolean
    Public dateBehind As Boolean
    Public citOptions As String = ""
    Public isNew As Boolean
    Public isVisible As Boolean = True
    Public ownerId As Long
    Public ownerName As String = ""
    Public lModUsrId As Long
    Public lModUsrName As String = ""
    Public lModTme As DateTime
    Public crTme As DateTime

    Private mPms As Integer

    ''' <summary>
    ''' The permission level the server gave for the user (0 none, 1 read, 2 write, 4 owner).
    ''' </summary>
    Public Property Pms(Optional ByVal usrId As Long = 0) As Integer
        Get
            Return mPms
        End Get
        Set(ByVal value As Integer)
            mPms = value
        End Set
    End Property

    Public Function StrPms(ByVal usrId As Long) As String
        Select Case Pms(usrId)
            Case Is >= 4
                Return "owner"
            Case 2, 3
                Return "write"
            Case 1
                Return "read"
            Case Else
                Return "<none>"
        End Select
    End Function

    ''' <summary>
    ''' A copy with its own field list; the fields themselves are shared.
    ''' </summary>
    Public Function Clone() As [Object]
        Dim c As [Object] = DirectCast(MemberwiseClone(), [Object])
        c.fields = New FieldList
        For Each e As DictionaryEntry In fields
            c.fields.Add(e.Key, e.Value)
        Next
        Return c
    End Function
End Class
End Namespace
