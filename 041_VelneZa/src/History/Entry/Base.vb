' Defines the shared state of a search history entry and the factory that picks its concrete type.
' Base.Create maps an EntryType to one subclass, whose constructor passes that same EntryType back
' here and sets the display name. Rename, Refresh and Update talk to the server through
' SimpleInterface.ExecuteProcess with XML built by XML.Creator, and Refresh hands the entry to
' Manager.RefreshEntries unless its Cond was already assigned.
Namespace History.Entry
  Public MustInherit Class Base
    Implements IComparable(Of Base)
    ''' <summary>
    ''' Returns Nothing for any EntryType other than the seven handled, so callers must check the
    ''' result.
    ''' </summary>
    Public Shared Function Create(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inEtyType As EntryType, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean) As Base
      If inEtyType = EntryType.PatNumSearch Then
        Return New PatNoSearch(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      ElseIf inEtyType = EntryType.CitationSearch Then
        Return New CitationSearch(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      ElseIf inEtyType = EntryType.CleverSearch Then
        Return New CleverSearch(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      ElseIf inEtyType = EntryType.Search Then
        Return New Search(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      ElseIf inEtyType = EntryType.MultipleResultCompare Then
        Return New MultipleResultCompare(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      ElseIf inEtyType = EntryType.ResultCompare Then
        Return New ResultCompare(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      ElseIf inEtyType = EntryType.ResultSet Then
        Return New ResultSet(inId, inPrjId, inTaskId, inProcId, inIdx, inText, inRstId, inDocCnt, inMemCnt, inFamCnt, inCrTme, inFtTerms, inTextChanged)
      End If
      Return Nothing
    End Function

    ''' <summary>
    ''' Stores the values as given without validation; Cond stays unset until assigned.
    ''' </summary>
    Sub New(inId As Long, inPrjId As Long, inTaskId As Long, inProcId As Long, inEtyType As EntryType, inIdx As Long, inText As String, inRstId As Long, inDocCnt As Long, inMemCnt As Long, inFamCnt As Long, inCrTme As DateTime, inFtTerms As String, inTextChanged As Boolean)
      _id = inId
      _prjId = inPrjId
      _taskId = inTaskId
      _procId = inProcId
      _etyType = inEtyType
      _idx = inIdx
      _text = inText
      _rstId = inRstId
      _docCnt = inDocCnt
      _memCnt = inMemCnt
      _famCnt = inFamCnt
      _crTme = inCrTme
      _ftTerms = inFtTerms
      _textChanged = inTextChanged
      ' Cond starts unloaded; only the Cond setter marks it loaded, which makes Refresh a no-op
      ' from then on.
      _condLoaded = False
      strDisplayName_Portable = "" 'set by derived class
      strTooltip_Portable = ""
    End Sub

    Public ReadOnly Property Id As Long
      Get
        Return _id
      End Get
    End Property

    Public ReadOnly Property PrjId As Long
      Get
        Return _prjId
      End Get
    End Property

    Public ReadOnly Property TaskId As Long
      Get
        Return _taskId
      End Get
    End Property

    Public ReadOnly Property ProcId As Long
      Get
        Return _procId
      End Get
    End Property

    Public ReadOnly Property EtyType As EntryType
      Get
        Return _etyType
      End Get
    End Property

    Public ReadOnly Property Idx As Long
      Get
        Return _idx
      End Get
    End Property

    ''' <summary>
    ''' The only way to change Idx after construction.
    ''' </summary>
    Public Sub InitIdx(lIdx As Long)
      _idx = lIdx
    End Sub

    Public ReadOnly Property Text As String
      Get
        Return _text
      End Get
    End Property

    ''' <summary>
    ''' Exposed as Integer over a Long field, so values are converted between Integer and Long on
    ''' both get and set.
    ''' </summary>
    Public Property RstId As Integer
      Get
        Return _rstId
      End Get
      Set(value As Integer)
        _rstId = value
      End Set
    End Property

    Public Property DocCnt As Long
      Get
        Return _docCnt
      End Get
      Set(value As Long)
        _docCnt = value
      End Set
    End Property

    Public Property MemCnt As Long
      Get
        Return _memCnt
      End Get
      Set(value As Long)
        _memCnt = value
      End Set
    End Property

    Public Property FamCnt As Long
      Get
        Return _famCnt
      End Get
      Set(value As Long)
        _famCnt = value
      End Set
    End Property

    Public ReadOnly Property CrTme As DateTime
      Get
        Return _crTme
      End Get
    End Property

    ''' <summary>
    ''' Assigning any value, even Nothing, sets CondLoaded.
    ''' </summary>
    Public Property Cond As String
      Get
        Return _cond
      End Get
      Set(value As String)
        _cond = value
        _condLoaded = True
      End Set
    End Property

    Public Property FtTerms As String
      Get
        Return _ftTerms
      End Get
      Set(value As String)
        _ftTerms = value
      End Set
    End Property

    Public ReadOnly Property TextChanged As Boolean
      Get
        Return _textChanged
      End Get
    End Property

    Public ReadOnly Property CondLoaded As Boolean
      Get
        Return _condLoaded
      End Get
    End Property

    ''' <summary>
    ''' Orders entries by creation time only; equal times compare as 0, and other must not be
    ''' Nothing.
    ''' </summary>
    Public Function CompareTo(other As Base) As Integer Implements IComparable(Of Base).CompareTo
      Return CrTme.CompareTo(other.CrTme)
    End Function

    Public Sub Rename(newName As String)
      Dim result As String = ""
      ' The current server state is fetched before the text changes; the update below is built
      ' from that reply with the new name, and with the search, which is loaded first where an
      ' entry read from the server does not hold it yet.
      Refresh()
      ' If fetching the entry fails, nothing has changed locally yet.
      If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBOSearchHistory, XML.Creator.OpenEntry(Me), result, 0, False, False) Then Exit Sub
      Dim oldText As String = _text
      _text = newName
      ' The update carries the reply just fetched together with the new text; on failure the old
      ' text is put back, so the entry shows the name it had before.
      If Not SimpleInterface.ExecuteProcess(ServerObject.Type.SBOSearchHistory, XML.Creator.CreateUpdate(Me, result), "", 0, False, False) Then
        _text = oldText
        Exit Sub
      End If
      ' Set only after both server calls succeed.
      _textChanged = True
    End Sub

    Public Sub Refresh()
      If _condLoaded Then Exit Sub
      ' The entry is wrapped in a one-item dictionary keyed by its Id, the form RefreshEntries
      ' takes.
      Manager.RefreshEntries(New Dictionary(Of Long, Base) From {{Id, Me}})
    End Sub

    Public Sub Update()
      ' Sends the current state with an empty prior reply; the outcome is not checked and no field
      ' depends on it.
      SimpleInterface.ExecuteProcess(ServerObject.Type.SBOSearchHistory, XML.Creator.CreateUpdate(Me, ""), "", 0, False, False)
    End Sub

    ''' <summary>
    ''' Copies the counts of a search result, with the Integer arguments widening to the Long
    ''' properties; the display name set at construction is not touched.
    ''' </summary>
    Public Sub FromSearchResult(rstId As Integer, docCnt As Integer, memCnt As Integer, famCnt As Integer)
      Me.RstId = rstId
      Me.DocCnt = docCnt
      Me.MemCnt = memCnt
      Me.FamCnt = famCnt
    End Sub

    Dim _id As Long
    Dim _prjId As Long
    Dim _taskId As Long
    Dim _procId As Long
    Dim _etyType As EntryType
    Dim _idx As Long
    Dim _text As String
    Dim _rstId As Long
    Dim _docCnt As Long
    Dim _memCnt As Long
    Dim _famCnt As Long
    Dim _crTme As DateTime
    Dim _cond As String
    Dim _ftTerms As String

    ''' <summary>
    ''' True when built with that flag or after a successful Rename.
    ''' </summary>
    Dim _textChanged As Boolean
    Dim _condLoaded As Boolean

    ''' <summary>
    ''' Public display name and tooltip, filled by derived constructors after Base has set both to
    ''' empty text.
    ''' </summary>
    Public strDisplayName_Portable As String
    Public strTooltip_Portable As String

  End Class
End Namespace
