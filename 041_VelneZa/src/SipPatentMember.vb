' Holds one patent document together with its family, application, priority, legal-status, comment
' and additional-field data. The default constructor puts every field into a known state, with -1
' ids, empty strings, default dates and empty lists, and the second constructor layers the
' identifying fields on top of that. Read state is stored as bit flags. Static helpers derive an
' opposition deadline, a localised legal-status name and a display colour. Ordering compares
' publication dates only, newest first.
Imports System.Drawing
Imports Common
Imports Common.Diagnostics
Imports InavBasics
Imports LngSelect

Public Class SipPatentMember
  Implements IComparable(Of SipPatentMember)

  Public FamId As Integer
  Public MemId As Integer
  Public DocId As Integer
  Public Rank As Int64
  Public CC As String
  Public DocNo As String
  Public KD As String
  Public AppCC As String
  Public AppNo As String
  Public AppKD As String
  Public PrioCC As String
  Public PrioAppNo As String
  Public PrioKD As String
  Public PrioFiled As Date
  Public Title As String
  Public StatusText As String
  Public Applicant As String
  Public Inventor As String
  Public Clipping As String
  Public [Abstract] As String
  Public Filed As Date
  Public Published As Date
  Public ServerVersion As Date
  Public LocalVersion As Date
  Public LegalStatusVersion As Date
  Public IsIncorrect As Boolean
  Public LegalStatus As LSType
  Public HasDocLinks As Boolean
  Public TaskStatId As Long
  Public AddFldList As AdditionalFieldList
  Public AddFldData As AdditionalFieldDataList
  Public DocCmtStatList As DocCmtStatusList
  Public DocCmtCmtList As DocCommentList

#Region "public enums"
  ''' <summary>
  ''' The values act as bit flags: notrelevant (24) includes the read bit (8), so a not-relevant
  ''' member also counts as read.
  ''' </summary>
  Public Enum ReadStatus
    unread = 0
    read = 8
    notrelevant = 24
  End Enum
#End Region

#Region "private member"
  Private meReadStat As ReadStatus
#End Region

#Region "construction"
  Public Sub New()
    FamId = -1
    MemId = -1
    DocId = -1
    Rank = -1
    CC = ""
    DocNo = ""
    KD = ""
    AppCC = ""
    AppNo = ""
    AppKD = ""
    PrioCC = ""
    PrioAppNo = ""
    PrioKD = ""
    PrioFiled = New Date
    Title = ""
    StatusText = ""
    Applicant = ""
    Inventor = ""
    Clipping = ""
    Abstract = ""
    Filed = New Date
    Published = New Date
    ServerVersion = New Date
    LocalVersion = New Date
    LegalStatusVersion = New Date
    IsIncorrect = False
    LegalStatus = LSType.NotSet
    HasDocLinks = False
    TaskStatId = 0
    AddFldList = New AdditionalFieldList
    AddFldData = New AdditionalFieldDataList
    DocCmtStatList = New DocCmtStatusList
    DocCmtCmtList = New DocCommentList

    meReadStat = ReadStatus.unread
  End Sub

  ''' <summary>
  ''' Calls the default constructor first, so every field not passed in keeps its initial value.
  ''' </summary>
  Public Sub New(inMemId As Long, inDocId As Long, inCc As String, inDocNo As String, inKD As String)
    Me.New()
    MemId = inMemId
    DocId = inDocId
    CC = inCc
    DocNo = inDocNo
    KD = inKD
  End Sub
#End Region

#Region "public properties"
  Public ReadOnly Property IsRead() As Boolean
    Get
      ' Example: ReadStat 24 gives 24 And 8 = 8, so IsRead is True; ReadStat 0 gives False.
      Return (ReadStat And ReadStatus.read) = ReadStatus.read
    End Get
  End Property

  Public ReadOnly Property IsNotRel() As Boolean
    Get
      ' Both bits must be set: ReadStat 8 gives 8 And 24 = 8, which is not 24, so IsNotRel is
      ' False.
      Return (ReadStat And ReadStatus.notrelevant) = ReadStatus.notrelevant
    End Get
  End Property

  Public Property ReadStat() As ReadStatus
    Get
      Return meReadStat
    End Get

    Set(ByVal Value As ReadStatus)
      meReadStat = Value
    End Set
  End Property

  Public WriteOnly Property StrServerVersion() As String
    Set(value As String)
      Try
        ' Needs exactly eight digits in year-month-day order; any other text is reported, and
        ' ServerVersion keeps its previous value.
        ServerVersion = Date.ParseExact(value, "yyyyMMdd", Nothing)
      Catch exc As Exception
        ErrorReporting.ReportError(exc)
      End Try
    End Set
  End Property

  Public WriteOnly Property StrFiled() As String
    Set(ByVal value As String)
      Try
        ' Same exact format as StrServerVersion; on a parse failure Filed keeps its previous
        ' value.
        Filed = Date.ParseExact(value, "yyyyMMdd", Nothing)
      Catch exc As Exception
        ErrorReporting.ReportError(exc)
      End Try
    End Set
  End Property

  Public ReadOnly Property FullName() As String
    Get
      ' Parts are joined with single spaces and upper-cased, so an empty kind code leaves a
      ' trailing space.
      Return (CC & " " & DocNo & " " & KD).ToUpper
    End Get
  End Property

  Public ReadOnly Property FullAppNo() As String
    Get
      Return (AppCC & " " & AppNo).ToUpper
    End Get
  End Property

  Public ReadOnly Property Opposition() As Date
    Get
      Return GetOpposition(Published, CC, KD)
    End Get
  End Property

  ''' <summary>
  ''' Returns Date(0) when no rule matches. Example: EP with kind B1 published in March gives
  ''' December of the same year, while EP A1 gives Date(0).
  ''' </summary>
  Public Shared Function GetOpposition(inPubDate As Date, inCC As String, inKD As String) As Date
    Dim opDate As New Date(0)
    Select Case inCC
      Case "AT" : If inKD = "B" Or inKD = "B1" Or inKD = "B2" Then : opDate = inPubDate.AddMonths(4) : End If
      Case "DE"
        Dim dteMax As New Date
        ' Only DE B3 and B4 get a deadline: publications after the cut-off parsed below get nine
        ' months, and those on or before it get three.
        If inKD = "B3" Or inKD = "B4" Then
          Date.TryParse("2013-12-31", dteMax)
          If inPubDate > dteMax Then
            opDate = inPubDate.AddMonths(9)
          Else
            opDate = inPubDate.AddMonths(3)
          End If
        End If
      Case "EP" : If inKD = "B1" Then : opDate = inPubDate.AddMonths(9) : End If
      Case "JP" : If inKD = "B1" Or inKD = "B2" Then : opDate = inPubDate.AddMonths(6) : End If
    End Select

    Return opDate
  End Function

#End Region

#Region "public methods"
  ''' <summary>
  ''' Compares trimmed, case-insensitive text, and all three parts must match; a Nothing argument
  ''' throws on Trim.
  ''' </summary>
  Public Function Equals(inCC As String, inDocNo As String, inKD As String) As Boolean
    Return inCC.Trim.ToLower.Equals(CC.Trim.ToLower) And inDocNo.Trim.ToLower.Equals(DocNo.Trim.ToLower) And inKD.Trim.ToLower.Equals(KD.Trim.ToLower)
  End Function

  Public ReadOnly Property LegalStatusName() As String
    Get
      Return GetLsName(LegalStatus)
    End Get
  End Property

  Public ReadOnly Property LegalStatusColor() As Color
    Get
      Return GetLsColor(LegalStatus)
    End Get
  End Property

  Public Shared Function GetLsName(ByVal ls As LSType) As String
    ' NotSet and any value not listed fall through to the NotSpecified text.
    If ls = LSType.NotSpecified Then Return LngSelect.ExtendedInterface.NotSpecified.ToLower
    If ls = LSType.Published Then Return LngSelect.ExtendedInterface.Published.ToLower
    If ls = LSType.Granted Then Return LngSelect.ExtendedInterface.Granted.ToLower
    If ls = LSType.Dead Then Return LngSelect.ExtendedInterface.Dead.ToLower
    If ls = LSType.Utility Then
      ' Only the utility text keeps its original case, and only when German is selected; every
      ' other name is lower-cased.
      If LocalisationDb.SelectedLng.ToUpper = "DE" Then Return LngSelect.ExtendedInterface.Utility
      Return LngSelect.ExtendedInterface.Utility.ToLower
    End If
    Return LngSelect.ExtendedInterface.NotSpecified.ToLower
  End Function

  Public Shared Function GetLsColor(ByVal ls As LSType) As Color
    If ls = LSType.Published Then Return Color.Orange
    If ls = LSType.Granted Then Return Color.Green
    If ls = LSType.Dead Then Return Color.DarkRed
    If ls = LSType.Utility Then Return Color.Blue
    ' NotSpecified, NotSet and unlisted values all show as gray.
    Return Color.Gray
  End Function

  Public Function CompareTo(other As SipPatentMember) As Integer Implements IComparable(Of SipPatentMember).CompareTo
    ' Returns 1 when the other member is newer, so sorting puts the latest publication first;
    ' members with the same date compare as equal whatever their other fields.
    If other.Published > Published Then
      Return 1
    ElseIf other.Published = Published Then
      Return 0
    Else
      Return -1
    End If
  End Function
#End Region

End Class
