''' <summary>
''' Downloads patent data for a list of document ids and turns the server reply into one Patent per
''' document. Each request row carries a docId, the OR of the requested info flags and a
''' whole-family flag, and it is sent to the Patents server process. The reply's SIPFam and SIPMem
''' tables are loaded first into the caller's family-to-member and member-to-document dictionaries.
''' XmlParser then walks the docrel, bib, prio, prs, rsDsgCc and title tables against those maps.
''' Rows keyed by document find their member and family by reverse lookup, while rows keyed by
''' member are copied to every document of that member.
''' </summary>
Friend Class SBOGetPatentInfo
    Public Class DownloadValue
        Private _docId As Long
        Private _params As List(Of Patent.InfoPar)
        Private _wholeFam As Boolean

        Public ReadOnly Property DocId As Long
            Get
                Return _docId
            End Get
        End Property

        ''' <summary>
        ''' Combines the requested flags with bitwise Or, so two entries worth 1 and 4 give 5, and
        ''' an empty list gives 0.
        ''' </summary>
        Public ReadOnly Property ParamValue As Long
            Get
                Dim val As Long = 0
                For Each par As Long In _params
                    val = val Or par
                Next
                Return val
            End Get
        End Property

        Public ReadOnly Property WholeFam As Boolean
            Get
                Return _wholeFam
            End Get
        End Property

        Public Sub New(inDocId As Long, inParams As List(Of Patent.InfoPar), inWholeFam As Boolean)
            _docId = inDocId
            _params = inParams
            _wholeFam = inWholeFam
        End Sub
    End Class

    ''' <summary>
    ''' Wraps one parsed reply together with the two relation maps. _retLst is shared by all Parse
    ''' methods, so a document that appears in several tables gets a single Patent, and every record
    ''' for it is passed to that Patent's SetValues.
    ''' </summary>
    Private Class XmlParser
        Private _x As Common.Data.XML.Manager
        Private _famRel As Dictionary(Of Long, List(Of Long))
        Private _memrel As Dictionary(Of Long, List(Of Long))
        Private _retLst As Dictionary(Of Long, Patent)

        Public ReadOnly Property ReturnList As Dictionary(Of Long, Patent)
            Get
                Return _retLst
            End Get
        End Property

        Public Sub New(inX As Common.Data.XML.Manager, inFamRel As Dictionary(Of Long, List(Of Long)), inMemRel As Dictionary(Of Long, List(Of Long)))
            _x = inX
            _famRel = inFamRel
            _memrel = inMemRel
            _retLst = New Dictionary(Of Long, Patent)
        End Sub

        ''' <summary>
        ''' Rows here are keyed by docId. For a document not yet seen, the member is the first
        ''' _memrel key whose list contains docId, and the family is the first _famRel key whose
        ''' list contains that member. If none is found, -1 is used. For example, with memRel
        ''' {7:[100,101]} and famRel {3:[7]}, document 101 gets member 7 and family 3. Both scans
        ''' are linear over every key.
        ''' </summary>
        Public Sub ParseDocRel()
            Dim bibsysRec As Patent.DocRel
            Dim retVal As Patent
            Dim memId As Long
            Dim famId As Long

            _x.SetTable("docrel")

            While (_x.Next())
                Dim docId = _x.ValNum("docId")
                If (Not _retLst.ContainsKey(docId)) Then
                    memId = -1
                    For Each id As Long In _memrel.Keys
                        If (_memrel(id).Contains(docId)) Then
                            memId = id
                            Exit For
                        End If
                    Next
                    famId = -1
                    For Each id As Long In _famRel.Keys
                        If (_famRel(id).Contains(memId)) Then
                            famId = id
                            Exit For
                        End If
                    Next
                    retVal = New Patent(docId, memId, famId)
                    _retLst.Add(retVal.DocId, retVal)
                End If
                bibsysRec = New Patent.DocRel(_x.ValStr("cc"), _x.ValStr("docNo"), _x.ValStr("kd"))
                ' SetValues runs for every row, including rows for documents that already exist,
                ' so a document with several docrel rows receives each of them.
                _retLst.Item(docId).SetValues(bibsysRec)
            End While
        End Sub

        ''' <summary>
        ''' Uses the same document-keyed lookup as ParseDocRel. The application number, the filing
        ''' and publication dates and the numeric legal status form one Bib record per row.
        ''' </summary>
        Public Sub ParseBib()
            Dim bibRec As Patent.Bib
            Dim retVal As Patent
            Dim memId As Long
            Dim famId As Long

            _x.SetTable("bib")

            While _x.Next()
                Dim docId = _x.ValNum("docId")
                If (Not _retLst.ContainsKey(docId)) Then
                    memId = -1
                    For Each id As Long In _memrel.Keys
                        If (_memrel(id).Contains(docId)) Then
                            memId = id
                            Exit For
                        End If
                    Next
                    famId = -1
                    For Each id As Long In _famRel.Keys
                        If (_famRel(id).Contains(memId)) Then
                            famId = id
                            Exit For
                        End If
                    Next
                    retVal = New Patent(docId, memId, famId)
                    _retLst.Add(retVal.DocId, retVal)
                End If
                bibRec = New Patent.Bib(_x.ValStr("appCc"), _x.ValStr("appNo"), _x.ValStr("appKd"), _x.ValDate("filed"), _x.ValDate("pubDat"), _x.ValNum("legalStatus"))
                _retLst.Item(docId).SetValues(bibRec)
            End While
        End Sub

        ''' <summary>
        ''' Rows here are keyed by memId instead of docId. One priority row fans out to every
        ''' document listed for that member in _memrel, so member 7 with documents [100,101] gives
        ''' both documents the same PrioValue. A memId that is missing from SIPMem raises
        ''' KeyNotFoundException at _memrel(memId).
        ''' </summary>
        Public Sub ParsePrio()
            Dim retVal As Patent
            Dim memId As Long
            Dim famId As Long
            Dim prioVal As Patent.Prio.PrioValue

            _x.SetTable("prio")

            While _x.Next()
                memId = _x.ValNum("memId")
                prioVal = New Patent.Prio.PrioValue(_x.ValStr("prioCc"), _x.ValStr("prioNo"), _x.ValStr("prioKd"), _x.ValDate("prioFiled"))
                famId = -1
                For Each id As Long In _famRel.Keys
                    If (_famRel(id).Contains(memId)) Then
                        famId = id
                        Exit For
                    End If
                Next
                For Each docID As Long In _memrel(memId)
                    If (Not _retLst.ContainsKey(docID)) Then
                        retVal = New Patent(docID, memId, famId)
                        _retLst.Add(retVal.DocId, retVal)
                    End If
                    _retLst.Item(docID).SetValues(prioVal)
                Next
            End While
        End Sub

        ''' <summary>
        ''' Uses the same member-keyed fan-out as ParsePrio. Every document of the member receives
        ''' the same PrsValue built from the row's fourteen fields.
        ''' </summary>
        Public Sub ParsePrs()
            Dim retVal As Patent
            Dim memId As Long
            Dim famId As Long
            Dim prsVal As Patent.Prs.PrsValue

            _x.SetTable("prs")

            While _x.Next()
                memId = _x.ValNum("memId")
                prsVal = New Patent.Prs.PrsValue(_x.ValNum("prsid"), _x.ValStr("cc"), _x.ValStr("ccCode"), _x.ValStr("prsCode"), _x.ValStr("kdCode"), _x.ValDate("gazDat"),
                                                 _x.ValStr("prioCc"), _x.ValDate("prioDat"), _x.ValNum("prioYear"), _x.ValStr("prioDocNo"), _x.ValStr("pTxt"),
                                                 _x.ValStr("desCc"), _x.ValNum("desCcPos"), _x.ValStr("fTxt"))
                famId = -1
                For Each id As Long In _famRel.Keys
                    If (_famRel(id).Contains(memId)) Then
                        famId = id
                        Exit For
                    End If
                Next
                For Each docID As Long In _memrel(memId)
                    If (Not _retLst.ContainsKey(docID)) Then
                        retVal = New Patent(docID, memId, famId)
                        _retLst.Add(retVal.DocId, retVal)
                    End If
                    _retLst.Item(docID).SetValues(prsVal)
                Next
            End While
        End Sub

        ''' <summary>
        ''' Uses the same member-keyed fan-out as ParsePrio. Each row supplies a country, a numeric
        ''' rs value and a validity date.
        ''' </summary>
        Public Sub ParseRsDsgCc()
            Dim retVal As Patent
            Dim memId As Long
            Dim famId As Long
            Dim rsDsgVal As Patent.RsDsgCc.RsDsgCcValue

            _x.SetTable("rsDsgCc")

            While _x.Next()
                memId = _x.ValNum("memId")
                rsDsgVal = New Patent.RsDsgCc.RsDsgCcValue(_x.ValStr("cc"), _x.ValNum("rs"), _x.ValDate("valid"))
                famId = -1
                For Each id As Long In _famRel.Keys
                    If (_famRel(id).Contains(memId)) Then
                        famId = id
                        Exit For
                    End If
                Next
                For Each docID As Long In _memrel(memId)
                    If (Not _retLst.ContainsKey(docID)) Then
                        retVal = New Patent(docID, memId, famId)
                        _retLst.Add(retVal.DocId, retVal)
                    End If
                    _retLst.Item(docID).SetValues(rsDsgVal)
                Next
            End While
        End Sub

        ''' <summary>
        ''' Uses the same document-keyed lookup as ParseDocRel. Unlike the other string fields, the
        ''' title text goes through EntityConverter.Convert before it is stored with its language
        ''' code.
        ''' </summary>
        Public Sub ParseTitle()
            Dim titleRec As Patent.Title.TitleValue
            Dim retVal As Patent
            Dim memId As Long
            Dim famId As Long

            _x.SetTable("title")

            While _x.Next()
                Dim docId = _x.ValNum("docId")
                If (Not _retLst.ContainsKey(docId)) Then
                    memId = -1
                    For Each id As Long In _memrel.Keys
                        If (_memrel(id).Contains(docId)) Then
                            memId = id
                            Exit For
                        End If
                    Next
                    famId = -1
                    For Each id As Long In _famRel.Keys
                        If (_famRel(id).Contains(memId)) Then
                            famId = id
                            Exit For
                        End If
                    Next
                    retVal = New Patent(docId, memId, famId)
                    _retLst.Add(retVal.DocId, retVal)
                End If
                titleRec = New Patent.Title.TitleValue(_x.ValStr("lg"), Common.Data.XML.EntityConverter.Convert(_x.ValStr("title")))
                _retLst.Item(docId).SetValues(titleRec)
            End While
        End Sub
    End Class

    ''' <summary>
    ''' Builds one docIdLst row per entry. An empty list still sends a docIdLst table, just with no
    ''' rows.
    ''' </summary>
    Public Function Download(downloads As List(Of DownloadValue),
                             ByRef famRel As Dictionary(Of Long, List(Of Long)),
                             ByRef memRel As Dictionary(Of Long, List(Of Long))) As Dictionary(Of Long, Patent)
        Dim x As New Common.Data.XML.Manager
        x.AddTable("docIdLst")
        For Each down As DownloadValue In downloads
            x.AddNew()
            x.ValNum("docId") = down.DocId
            x.ValNum("par") = down.ParamValue
            x.ValBool("wholeFam") = down.WholeFam
        Next

        Return Download(x, famRel, memRel)
    End Function

    ''' <summary>
    ''' Single-document form that builds a one-row docIdLst and shares the private Download path.
    ''' </summary>
    Public Function Download(downld As DownloadValue,
                             ByRef famRel As Dictionary(Of Long, List(Of Long)),
                             ByRef memRel As Dictionary(Of Long, List(Of Long))) As Dictionary(Of Long, Patent)
        Dim x As New Common.Data.XML.Manager
        x.AddTable("docIdLst")
        x.AddNew()
        x.ValNum("docId") = downld.DocId
        x.ValNum("par") = downld.ParamValue
        x.ValBool("wholeFam") = downld.WholeFam

        Return Download(x, famRel, memRel)
    End Function

    ''' <summary>
    ''' Returns Nothing when ExecuteProcess fails. famRel and memRel must be existing dictionaries,
    ''' because the parse steps call ContainsKey and Add on them. Entries already present are kept,
    ''' so reusing the same dictionaries across calls accumulates relations. The relation maps are
    ''' filled before ParsePatents because the member-keyed tables index memRel directly.
    ''' </summary>
    Private Function Download(x As Common.Data.XML.Manager,
                              ByRef famRel As Dictionary(Of Long, List(Of Long)),
                              ByRef memRel As Dictionary(Of Long, List(Of Long))) As Dictionary(Of Long, Patent)
        Dim ret As String = ""
        Dim downloadStartTime As New DateTime
        Dim downloadTime As TimeSpan
        Dim x2 As Common.Data.XML.Manager

        downloadStartTime = Now
        If (Not SimpleInterface.ExecuteProcess(ServerObject.Type.Patents, x.Source, ret, 0, False, False)) Then
            Return Nothing
        End If
        downloadTime = Now - downloadStartTime

        x2 = New Common.Data.XML.Manager(ret)
        ParseFamRel(x2, famRel)
        ParseMemRel(x2, memRel)

        Return ParsePatents(x2, famRel, memRel)
    End Function

    ''' <summary>
    ''' Maps each family id to its member ids. Only the first row for a given famId is used, and any
    ''' later duplicate row is ignored.
    ''' </summary>
    Private Sub ParseFamRel(x As Common.Data.XML.Manager,
                            ByRef famRel As Dictionary(Of Long, List(Of Long)))
        Dim famIds As List(Of Long)
        Dim famId As Long

        x.SetTable("SIPFam")

        While (x.Next())
            famId = x.ValNum("famId")
            If (Not famRel.ContainsKey(famId)) Then
                ' memIds must be a comma list of integers, such as "12,15". Empty entries are
                ' skipped. Each other entry goes to Long.Parse, so a non-numeric entry throws FormatException.
                Dim memIds As String() = x.ValStr("memIds").Split(CChar(","))
                famIds = New List(Of Long)
                For Each memId As String In memIds
                    If (memId.Length > 0) Then
                        famIds.Add(Long.Parse(memId))
                    End If
                Next
                famRel.Add(famId, famIds)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Maps each member id to its document ids in the same way as ParseFamRel. For example, docIds
    ''' "100,101," gives [100,101] because the empty entry after the trailing comma is skipped. A
    ''' non-numeric entry throws FormatException from Long.Parse.
    ''' </summary>
    Private Sub ParseMemRel(x As Common.Data.XML.Manager,
                            ByRef memRel As Dictionary(Of Long, List(Of Long)))
        Dim docIds As List(Of Long)
        Dim memId As Long

        x.SetTable("SIPMem")

        While (x.Next())
            memId = x.ValNum("memId")
            If (Not memRel.ContainsKey(memId)) Then
                Dim x2 As String() = x.ValStr("docIds").Split(CChar(","))
                docIds = New List(Of Long)
                For Each docId As String In x2
                    If (docId.Length > 0) Then
                        docIds.Add(Long.Parse(docId))
                    End If
                Next
                memRel.Add(memId, docIds)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Any of the six tables may create a document's Patent. The call order only decides the order
    ''' in which records reach SetValues for each document.
    ''' </summary>
    Private Function ParsePatents(x As Common.Data.XML.Manager, famRel As Dictionary(Of Long, List(Of Long)), memRel As Dictionary(Of Long, List(Of Long))) As Dictionary(Of Long, Patent)
        Dim xp As New XmlParser(x, famRel, memRel)

        xp.ParseDocRel()
        xp.ParseBib()
        xp.ParsePrio()
        xp.ParsePrs()
        xp.ParseRsDsgCc()
        xp.ParseTitle()

        Return xp.ReturnList
    End Function

End Class
