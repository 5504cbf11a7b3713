''' <summary>
''' Holds everything loaded for one document, identified by document, member and family ids, and
''' records which kinds of information have been filled in. Each kind is a BasePatentInfo subclass
''' tagged with an InfoPar value. SetValues reads that tag to choose a slot: it stores Bib and
''' DocRel objects directly, and for Prio, Prs, RsDsgCc and Title it either replaces the list
''' container with a copy or appends a single value when no equal one is present. Every SetValues
''' branch records its kind in LoadedInfos. ContainsInfo answers from that list, and AddMissingInfos
''' uses it to pull, through GetPatentInfo, only the kinds another Patent has that this one lacks.
''' The nested value classes override Equals so that duplicate checks compare field contents, mostly
''' ignoring letter case.
''' </summary>
Public Class Patent

    Private _docId As Int64
    Private _memId As Int64
    Private _famId As Int64

    ''' <summary>
    ''' Each kind is added at most once, by AddInfo. A kind counts as loaded as soon as one
    ''' SetValues call for it has run, even if that call added a single value to an empty container.
    ''' </summary>
    Private _loadedInfos As New List(Of InfoPar)

    ''' <summary>
    ''' Stays Nothing until SetValues receives a DocRel, so GetPatentInfo(InfoPar.DocRel) returns
    ''' Nothing before then. The Bib field below behaves the same way.
    ''' </summary>
    Private _docRelData As DocRel
    Private _bibliographicData As Bib
    ''' <summary>
    ''' The list-based kinds start as empty containers rather than Nothing, so single values can be
    ''' appended without creating the container first.
    ''' </summary>
    Private _prioData As New Prio
    Private _prsData As New Prs
    Private _rsDsgCcData As New RsDsgCc
    Private _titleData As New Title

    Public ReadOnly Property DocId As Int64
        Get
            Return _docId
        End Get
    End Property

    Public ReadOnly Property MemId As Int64
        Get
            Return _memId
        End Get
    End Property

    Public ReadOnly Property FamId As Int64
        Get
            Return _famId
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy; AddMissingInfos on another Patent iterates it directly.
    ''' </summary>
    Public ReadOnly Property LoadedInfos As List(Of InfoPar)
        Get
            Return _loadedInfos
        End Get
    End Property

    Public ReadOnly Property DocRelData As DocRel
        Get
            Return _docRelData
        End Get
    End Property

    Public ReadOnly Property BibliographicData As Bib
        Get
            Return _bibliographicData
        End Get
    End Property

    Public ReadOnly Property PrioData As Prio
        Get
            Return _prioData
        End Get
    End Property

    Public ReadOnly Property PrsData As Prs
        Get
            Return _prsData
        End Get
    End Property

    Public ReadOnly Property RsDsgCcData As RsDsgCc
        Get
            Return _rsDsgCcData
        End Get
    End Property

    Public ReadOnly Property TitleData As Title
        Get
            Return _titleData
        End Get
    End Property


    ''' <summary>
    ''' The values are distinct bits, but the shown code never combines them: each is stored on its
    ''' own in LoadedInfos and compared by equality. A combined value such as 3 matches no branch of
    ''' GetPatentInfo and returns Nothing.
    ''' </summary>
    Public Enum InfoPar As Integer
        DocRel = 1
        Bib = 2
        Prio = 4
        Prs = 8
        RsDsgCc = 16
        Title = 32
    End Enum

    ''' <summary>
    ''' The tag lets SetValues pick a slot without type tests. A container and its value class carry
    ''' the same tag (Prio and PrioValue both use InfoPar.Prio), so SetValues still needs a TryCast
    ''' to tell them apart.
    ''' </summary>
    Public MustInherit Class BasePatentInfo

        Private _infoParamater As InfoPar

        Public ReadOnly Property InfoParamater As InfoPar
            Get
                Return _infoParamater
            End Get
        End Property

        Public Sub New(ByVal inPar As InfoPar)
            _infoParamater = inPar
        End Sub

    End Class

    ''' <summary>
    ''' One document reference made of three strings, tagged InfoPar.DocRel. Cc, DocNo and Kd must
    ''' not be Nothing when Equals is used, because ToLower is called on each.
    ''' </summary>
    Public Class DocRel
        Inherits BasePatentInfo

        Private _cc As String
        Private _docNo As String
        Private _kd As String

        Public ReadOnly Property Cc As String
            Get
                Return _cc
            End Get
        End Property

        Public ReadOnly Property DocNo As String
            Get
                Return _docNo
            End Get
        End Property

        Public ReadOnly Property Kd As String
            Get
                Return _kd
            End Get
        End Property


        Public Sub New(ByVal inCc As String, ByVal inDocNo As String, ByVal inKd As String)
            MyBase.New(InfoPar.DocRel)

            _cc = inCc
            _docNo = inDocNo
            _kd = inKd
        End Sub

        ''' <summary>
        ''' All three fields are compared case-insensitively, so ("BE", "123", "A1") equals ("be",
        ''' "123", "a1"); any object that is not a DocRel gives False.
        ''' </summary>
        Public Overrides Function Equals(ByVal o As Object) As Boolean
            Dim def As DocRel = TryCast(o, DocRel)
            If def Is Nothing Then Return False

            Return (Me.Cc.ToLower = def.Cc.ToLower And Me.DocNo.ToLower = def.DocNo.ToLower And Me.Kd.ToLower = def.Kd.ToLower)
        End Function

    End Class

    ''' <summary>
    ''' Application reference, dates and a numeric legal status, tagged InfoPar.Bib. SetValues
    ''' stores it whole, replacing any earlier Bib.
    ''' </summary>
    Public Class Bib
        Inherits BasePatentInfo

        Private _appCc As String
        Private _appNo As String
        Private _appKd As String
        Private _filed As Date
        Private _pubDat As Date
        Private _legalStatus As Int64

        Public ReadOnly Property AppCc As String
            Get
                Return _appCc
            End Get
        End Property
        Public ReadOnly Property AppNo As String
            Get
                Return _appNo
            End Get
        End Property
        Public ReadOnly Property AppKd As String
            Get
                Return _appKd
            End Get
        End Property
        Public ReadOnly Property Filed As Date
            Get
                Return _filed
            End Get
        End Property
        Public ReadOnly Property PubDat As Date
            Get
                Return _pubDat
            End Get
        End Property
        Public ReadOnly Property LegalStatus As Int64
            Get
                Return _legalStatus
            End Get
        End Property

        Public Sub New(ByVal inAppCc As String, ByVal inAppNo As String, ByVal inAppKd As String, ByVal inFiled As Date, ByVal inPubDat As Date, ByVal inLegalStatus As Int64)
            MyBase.New(InfoPar.Bib)

            _appCc = inAppCc
            _appNo = inAppNo
            _appKd = inAppKd
            _filed = inFiled
            _pubDat = inPubDat
            _legalStatus = inLegalStatus
        End Sub

        Public Overrides Function Equals(ByVal o As Object) As Boolean
            Dim def As Bib = TryCast(o, Bib)
            If def Is Nothing Then Return False

            ' The three strings are compared case-insensitively, while the two dates and
            ' LegalStatus must match exactly.
            Return (Me.AppCc.ToLower = def.AppCc.ToLower And Me.AppNo.ToLower = def.AppNo.ToLower And Me.AppKd.ToLower = def.AppKd.ToLower And Me.Filed = def.Filed And Me.PubDat = def.PubDat And Me.LegalStatus = def.LegalStatus)
        End Function

    End Class

    ''' <summary>
    ''' Container for priority entries. SetValues either copies a whole Prio into a fresh one or
    ''' appends single PrioValue objects to the existing list.
    ''' </summary>
    Public Class Prio
        Inherits BasePatentInfo

        Private _prios As New List(Of PrioValue)

        Public ReadOnly Property Prios As List(Of PrioValue)
            Get
                Return _prios
            End Get
        End Property

        ''' <summary>
        ''' Inherits BasePatentInfo, not Prio, so TryCast(..., Prio) on a PrioValue yields Nothing;
        ''' that is how SetValues routes it to the append branch.
        ''' </summary>
        Public Class PrioValue
            Inherits BasePatentInfo

            Private _prioCc As String
            Private _prioNo As String
            Private _prioKd As String
            Private _prioFiled As Date

            Public ReadOnly Property PrioCc As String
                Get
                    Return _prioCc
                End Get
            End Property
            Public ReadOnly Property PrioNo As String
                Get
                    Return _prioNo
                End Get
            End Property
            Public ReadOnly Property PrioKd As String
                Get
                    Return _prioKd
                End Get
            End Property
            Public ReadOnly Property PrioFiled As Date
                Get
                    Return _prioFiled
                End Get
            End Property

            Public Sub New(ByVal inPrioCc As String, ByVal inPrioNo As String, ByVal inPrioKd As String, ByVal inPrioFiled As Date)
                MyBase.New(InfoPar.Prio)

                _prioCc = inPrioCc
                _prioNo = inPrioNo
                _prioKd = inPrioKd
                _prioFiled = inPrioFiled
            End Sub

            ''' <summary>
            ''' List.Contains uses this override, so two entries differing only in letter case, such
            ''' as "de" and "DE", with the same filing date count as the same priority.
            ''' </summary>
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Dim def As PrioValue = TryCast(o, PrioValue)
                If def Is Nothing Then Return False

                Return (Me.PrioCc.ToLower = def.PrioCc.ToLower And Me.PrioNo.ToLower = def.PrioNo.ToLower And Me.PrioKd.ToLower = def.PrioKd.ToLower And Me.PrioFiled = def.PrioFiled)
            End Function

        End Class

        Public Sub New()
            MyBase.New(InfoPar.Prio)
        End Sub

    End Class

    ''' <summary>
    ''' Container for PrsValue entries. It follows the same replace-or-append rules in SetValues as
    ''' Prio.
    ''' </summary>
    Public Class Prs
        Inherits BasePatentInfo

        Private _prss As New List(Of PrsValue)

        Public ReadOnly Property Prss As List(Of PrsValue)
            Get
                Return _prss
            End Get
        End Property

        ''' <summary>
        ''' Every string field is compared through ToLower in Equals, so all of them need a value
        ''' other than Nothing before duplicate checks run.
        ''' </summary>
        Public Class PrsValue
            Inherits BasePatentInfo

            Private _prsId As Int64
            Private _cc As String
            Private _ccCode As String
            Private _prsCode As String
            Private _kdCode As String
            Private _gazDat As Date
            Private _prioCc As String
            Private _prioDat As Date
            Private _prioYear As Int64
            Private _prioDocNo As String
            Private _pTxt As String
            Private _desCc As String
            Private _desCcPos As Int64
            Private _fTxt As String

            Public ReadOnly Property PrsId As Int64
                Get
                    Return _prsId
                End Get
            End Property
            Public ReadOnly Property Cc As String
                Get
                    Return _cc
                End Get
            End Property
            Public ReadOnly Property CcCode As String
                Get
                    Return _ccCode
                End Get
            End Property
            Public ReadOnly Property PrsCode As String
                Get
                    Return _prsCode
                End Get
            End Property
            Public ReadOnly Property KdCode As String
                Get
                    Return _kdCode
                End Get
            End Property
            Public ReadOnly Property GazDat As Date
                Get
                    Return _gazDat
                End Get
            End Property
            Public ReadOnly Property PrioCc As String
                Get
                    Return _prioCc
                End Get
            End Property
            Public ReadOnly Property PrioDat As Date
                Get
                    Return _prioDat
                End Get
            End Property
            Public ReadOnly Property PrioYear As Int64
                Get
                    Return _prioYear
                End Get
            End Property
            Public ReadOnly Property PrioDocNo As String
                Get
                    Return _prioDocNo
                End Get
            End Property
            Public ReadOnly Property PTxt As String
                Get
                    Return _pTxt
                End Get
            End Property
            Public ReadOnly Property DesCc As String
                Get
                    Return _desCc
                End Get
            End Property
            Public ReadOnly Property DesCcPos As Int64
                Get
                    Return _desCcPos
                End Get
            End Property
            Public ReadOnly Property FTxt As String
                Get
                    Return _fTxt
                End Get
            End Property

            Public Sub New(ByVal inPrsId As Int64, ByVal inCc As String, ByVal inCcCode As String, ByVal inPrsCode As String, ByVal inKdCode As String, ByVal inGazDat As Date, ByVal inPrioCc As String, ByVal inPrioDat As Date, ByVal inPrioYear As Int64, ByVal inPrioDocNo As String, ByVal inPTxt As String, ByVal inDesCc As String, ByVal inDesCcPos As Int64, ByVal inFTxt As String)
                MyBase.New(InfoPar.Prs)

                _prsId = inPrsId
                _cc = inCc
                _ccCode = inCcCode
                _prsCode = inPrsCode
                _kdCode = inKdCode
                _gazDat = inGazDat
                _prioCc = inPrioCc
                _prioDat = inPrioDat
                _prioYear = inPrioYear
                _prioDocNo = inPrioDocNo
                _pTxt = inPTxt
                _desCc = inDesCc
                _desCcPos = inDesCcPos
                _fTxt = inFTxt
            End Sub

            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Dim def As PrsValue = TryCast(o, PrsValue)
                If def Is Nothing Then Return False

                ' All fourteen fields must agree. PrsId, the dates, PrioYear and DesCcPos are
                ' compared exactly, and every string, the free texts included, is compared
                ' case-insensitively.
                Return (Me.PrsId = def.PrsId And Me.Cc.ToLower = def.Cc.ToLower And Me.CcCode.ToLower = def.CcCode.ToLower And Me.PrsCode.ToLower = def.PrsCode.ToLower And Me.KdCode.ToLower = def.KdCode.ToLower And Me.GazDat = def.GazDat And Me.PrioCc.ToLower = def.PrioCc.ToLower And Me.PrioDat = def.PrioDat And Me.PrioYear = def.PrioYear And Me.PrioDocNo.ToLower = def.PrioDocNo.ToLower And Me.PTxt.ToLower = def.PTxt.ToLower And Me.DesCc.ToLower = def.DesCc.ToLower And Me.DesCcPos = def.DesCcPos And Me.FTxt.ToLower = def.FTxt.ToLower)
            End Function

        End Class

        Public Sub New()
            MyBase.New(InfoPar.Prs)
        End Sub

    End Class

    ''' <summary>
    ''' Container for RsDsgCcValue entries, each pairing a code string with a number and a validity
    ''' date.
    ''' </summary>
    Public Class RsDsgCc
        Inherits BasePatentInfo

        Private _rsDsgCcs As New List(Of RsDsgCcValue)

        Public ReadOnly Property RsDsgCcs As List(Of RsDsgCcValue)
            Get
                Return _rsDsgCcs
            End Get
        End Property

        Public Class RsDsgCcValue
            Inherits BasePatentInfo

            Private _cc As String
            Private _rs As Int64
            Private _valid As Date

            Public ReadOnly Property Cc As String
                Get
                    Return _cc
                End Get
            End Property
            Public ReadOnly Property Rs As Int64
                Get
                    Return _rs
                End Get
            End Property
            Public ReadOnly Property Valid As Date
                Get
                    Return _valid
                End Get
            End Property

            Public Sub New(ByVal inCc As String, ByVal inRs As Int64, ByVal inValid As Date)
                MyBase.New(InfoPar.RsDsgCc)

                _cc = inCc
                _rs = inRs
                _valid = inValid
            End Sub

            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Dim def As RsDsgCcValue = TryCast(o, RsDsgCcValue)
                If def Is Nothing Then Return False

                ' Cc is compared case-insensitively; Rs and Valid must be identical, so the same
                ' Cc with a different Valid date is kept as a separate entry.
                Return (Me.Cc.ToLower = def.Cc.ToLower And Me.Rs = def.Rs And Me.Valid = def.Valid)
            End Function

        End Class

        Public Sub New()
            MyBase.New(InfoPar.RsDsgCc)
        End Sub

    End Class

    ''' <summary>
    ''' Container for titles, one TitleValue per language entry, with the same replace-or-append
    ''' handling as the other list kinds.
    ''' </summary>
    Public Class Title
        Inherits BasePatentInfo

        Private _titles As New List(Of TitleValue)

        Public ReadOnly Property Titles As List(Of TitleValue)
            Get
                Return _titles
            End Get
        End Property

        Public Class TitleValue
            Inherits BasePatentInfo

            Private _lg As String
            Private _title As String

            Public ReadOnly Property Lg As String
                Get
                    Return _lg
                End Get
            End Property
            Public ReadOnly Property Title As String
                Get
                    Return _title
                End Get
            End Property

            Public Sub New(ByVal inLg As String, ByVal inTitle As String)
                MyBase.New(InfoPar.Title)

                _lg = inLg
                _title = inTitle
            End Sub

            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Dim def As TitleValue = TryCast(o, TitleValue)
                If def Is Nothing Then Return False

                ' Only Lg ignores case. Title is compared exactly, so ("EN", "Pump") equals ("en",
                ' "Pump") but not ("en", "pump"), and both titles would be kept.
                Return (Me.Lg.ToLower = def.Lg.ToLower And Me.Title = def.Title)
            End Function

        End Class

        Public Sub New()
            MyBase.New(InfoPar.Title)
        End Sub

    End Class


    ''' <summary>
    ''' A new Patent has no loaded kinds. Bib and DocRel are Nothing, and the list containers are
    ''' empty until SetValues fills them.
    ''' </summary>
    Public Sub New(ByVal inDocId As Int64, ByVal inMemId As Int64, ByVal inFamId As Int64)
        _docId = inDocId
        _memId = inMemId
        _famId = inFamId
    End Sub

    ''' <summary>
    ''' Dispatch on the tag rather than the runtime type. For Bib and DocRel a mismatched type would
    ''' fail in DirectCast, and each call marks its kind as loaded whatever branch ran.
    ''' </summary>
    Public Sub SetValues(ByVal inval As BasePatentInfo)
        If inval.InfoParamater = InfoPar.Bib Then
            _bibliographicData = DirectCast(inval, Bib)
            AddInfo(InfoPar.Bib)
        ElseIf inval.InfoParamater = InfoPar.DocRel Then
            _docRelData = DirectCast(inval, DocRel)
            AddInfo(InfoPar.DocRel)
        ElseIf inval.InfoParamater = InfoPar.Prio Then
            ' A whole Prio container replaces the current one, which discards values added
            ' earlier. A lone PrioValue makes this TryCast return Nothing and is appended instead.
            Dim newInval As Prio = TryCast(inval, Prio)
            If newInval IsNot Nothing Then
                ' The entries of the incoming container are copied into a new one, so a container
                ' that comes from another Patent through AddMissingInfos is not shared by both.
                _prioData = New Prio
                _prioData.Prios.AddRange(newInval.Prios)
            Else
                ' The duplicate test relies on PrioValue.Equals, so adding the same priority twice
                ' with different letter case leaves one entry.
                If Not _prioData.Prios.Contains(DirectCast(inval, Prio.PrioValue)) Then _prioData.Prios.Add(DirectCast(inval, Prio.PrioValue))
            End If
            AddInfo(InfoPar.Prio)
        ElseIf inval.InfoParamater = InfoPar.Prs Then
            Dim newInval As Prs = TryCast(inval, Prs)
            If newInval IsNot Nothing Then
                ' Same whole-container copy as in the Prio branch: earlier PrsValue entries are
                ' dropped and replaced by those of the incoming Prs.
                _prsData = New Prs
                _prsData.Prss.AddRange(newInval.Prss)
            Else
                ' Appends one PrsValue only if no entry with equal content is already present.
                If Not _prsData.Prss.Contains(DirectCast(inval, Prs.PrsValue)) Then _prsData.Prss.Add(DirectCast(inval, Prs.PrsValue))
            End If
            AddInfo(InfoPar.Prs)
        ElseIf inval.InfoParamater = InfoPar.RsDsgCc Then
            Dim newInval As RsDsgCc = TryCast(inval, RsDsgCc)
            If newInval IsNot Nothing Then
                _rsDsgCcData = New RsDsgCc
                _rsDsgCcData.RsDsgCcs.AddRange(newInval.RsDsgCcs)
            Else
                ' Appends one RsDsgCcValue unless an equal entry already exists; the same pattern
                ' applies to TitleValue below.
                If Not _rsDsgCcData.RsDsgCcs.Contains(DirectCast(inval, RsDsgCc.RsDsgCcValue)) Then _rsDsgCcData.RsDsgCcs.Add(DirectCast(inval, RsDsgCc.RsDsgCcValue))
            End If
            AddInfo(InfoPar.RsDsgCc)
        ElseIf inval.InfoParamater = InfoPar.Title Then
            Dim newInval As Title = TryCast(inval, Title)
            If newInval IsNot Nothing Then
                _titleData = New Title
                _titleData.Titles.AddRange(newInval.Titles)
            Else
                If Not _titleData.Titles.Contains(DirectCast(inval, Title.TitleValue)) Then _titleData.Titles.Add(DirectCast(inval, Title.TitleValue))
            End If
            AddInfo(InfoPar.Title)
        End If
    End Sub

    ''' <summary>
    ''' Keeps LoadedInfos free of duplicates, since a kind can be set many times, for instance once
    ''' per appended value.
    ''' </summary>
    Private Sub AddInfo(ByVal infoToAdd As InfoPar)
        If Not _loadedInfos.Contains(infoToAdd) Then
            _loadedInfos.Add(infoToAdd)
        End If
    End Sub

    ''' <summary>
    ''' Reports whether SetValues has run for that kind at least once, not whether its container
    ''' holds any entries.
    ''' </summary>
    Public Function ContainsInfo(ByVal infoToCheck As InfoPar) As Boolean
        Return _loadedInfos.Contains(infoToCheck)
    End Function

    ''' <summary>
    ''' Only kinds absent from this Patent are taken. A kind already loaded here is left as it is,
    ''' even if p holds more or newer entries for it.
    ''' </summary>
    Public Sub AddMissingInfos(ByVal p As Patent)
        For Each i As InfoPar In p.LoadedInfos
            If Not Me.LoadedInfos.Contains(i) Then
                ' For list kinds GetPatentInfo returns p's container, so SetValues takes the copy
                ' branch. For Bib and DocRel the same object is stored here as well.
                SetValues(p.GetPatentInfo(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the stored object itself, so for list kinds the caller gets the live container, and
    ''' changes to it show up in this Patent.
    ''' </summary>
    Public Function GetPatentInfo(ByVal i As InfoPar) As BasePatentInfo

        If i = InfoPar.Bib Then
            Return _bibliographicData
        ElseIf i = InfoPar.DocRel Then
            Return _docRelData
        ElseIf i = InfoPar.Prio Then
            Return _prioData
        ElseIf i = InfoPar.Prs Then
            Return _prsData
        ElseIf i = InfoPar.RsDsgCc Then
            Return _rsDsgCcData
        ElseIf i = InfoPar.Title Then
            Return _titleData
        Else
            ' Reached for any value not among the six defined kinds, including combined bit
            ' values.
            Return Nothing
        End If

    End Function

End Class
