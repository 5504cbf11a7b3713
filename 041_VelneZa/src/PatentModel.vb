Public Class PatentModel
    ''' <summary>
    ''' DocId, MemId and FamId stay 0 unless set directly or passed to a constructor that takes
    ''' them.
    ''' </summary>
    Public DocId As Long = 0
    Public MemId As Long = 0
    Public FamId As Long = 0
    Public CC As String = ""
    Public DocNo As String = ""
    Public KD As String = ""
    Public Clipping As String = ""
    Public Filed As New DateTime(0)
    ''' <summary>
    ''' Defaults to NotSet, the 0 value, so a status check with And finds no bit set until one is
    ''' assigned.
    ''' </summary>
    Public LegalStatus As LSType = LSType.NotSet
    ''' <summary>
    ''' Each instance builds its own AppList and InvList, so two models never share these
    ''' dictionaries; keys are Long and a duplicate key given to Add throws.
    ''' </summary>
    Public AppList As New Dictionary(Of Long, String)
    Public InvList As New Dictionary(Of Long, String)
    Public Rank As Long = 0
    Public IsIncorrect As Boolean = False

    ' Read-Only Property
    Public ReadOnly Property FullName As String
        Get
            ' Upper-cased and trimmed, e.g. "ep", "1234567", "b1" gives "EP 1234567 B1". An empty
            ' KD gives "EP 1234567", while an empty DocNo leaves a double space inside.
            Return (CC & " " & DocNo & " " & KD).ToUpper.Trim
        End Get
    End Property

    Public ReadOnly Property FiledS As String
        Get
            ' An unset Filed, DateTime(0), formats as "0001-01-01".
            Return Filed.ToString("yyyy-MM-dd")
        End Get
    End Property

    ''' <summary>
    ''' Title, Abstract, Claims and Description keep their text in Private fields, so a subclass
    ''' overriding one of these properties can reach the stored value only through MyBase.
    ''' </summary>
    Private mTitle As String = ""
    Public Overridable Property Title As String
        Get
            Return mTitle
        End Get
        Set(value As String)
            mTitle = value
        End Set
    End Property

    Private mAbstract As String = ""
    Public Overridable Property Abstract As String
        Get
            Return mAbstract
        End Get
        Set(value As String)
            mAbstract = value
        End Set
    End Property

    Private mClaims As String = ""
    Public Overridable Property Claims As String
        Get
            Return mClaims
        End Get
        Set(value As String)
            mClaims = value
        End Set
    End Property

    Private mDescription As String = ""
    Public Overridable Property Description As String
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Each value is a distinct bit, so statuses can be combined with Or, and 0 means none set.
    ''' </summary>
    Public Enum LSType
        NotSet = 0
        NotSpecified = 1
        Published = 2
        Granted = 4
        Dead = 8
        Utility = 16
    End Enum

    ' Constructors
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Every constructor sets only the fields it takes and leaves the rest at their declared
    ''' defaults, e.g. the DocId-only form gives CC "", LegalStatus NotSet and Filed DateTime(0).
    ''' </summary>
    Public Sub New(inDocId As Long)
        DocId = inDocId
    End Sub
    Public Sub New(inDocId As Long, inMemId As Long, inFamId As Long)
        DocId = inDocId
        MemId = inMemId
        FamId = inFamId
    End Sub
    ''' <summary>
    ''' This form sets no ids, so DocId, MemId and FamId stay 0.
    ''' </summary>
    Public Sub New(inCC As String, inDocNo As String, inKD As String)
        CC = inCC
        DocNo = inDocNo
        KD = inKD
    End Sub
    Public Sub New(inDocId As Long, inMemId As Long, inFamId As Long, inCC As String, inDocNo As String, inKD As String)
        DocId = inDocId
        MemId = inMemId
        FamId = inFamId
        CC = inCC
        DocNo = inDocNo
        KD = inKD
    End Sub

    ''' <summary>
    ''' Returns FullName, so string conversion and display show the upper-cased number, e.g. "EP
    ''' 1234567 B1".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return FullName
    End Function

End Class
