Imports System.Xml

''' <summary>
''' Speichert die Result liste.
''' </summary>
Public Class SearchResult

    Public Success As Boolean

    Public Info As String = ""

    ''' <summary>
    ''' Die Id des Resultsets.
    ''' </summary>
    Public ResultSetId As Long

    ''' <summary>
    ''' Der Tabellen name der resultliste.
    ''' </summary>
    Public serverTabName As String

    ''' <summary>
    ''' Die anzahl der Documents
    ''' </summary>
    Public DocCount As Long

    ''' <summary>
    ''' Die Anzahl der Members
    ''' </summary>
    Public MemCount As Long

    ''' <summary>
    ''' Die Anzahl der Families 
    ''' </summary>
    Public FamCount As Long

    ''' <summary>
    ''' Das XML der Server Antwort.
    ''' </summary>
    Public xml As String

    ''' <summary>
    ''' Das XML der Abfrage.
    ''' </summary>
    Public queryXml As String

    ''' <summary>
    ''' The loaded rows (one a member) by family id and by member id.
    ''' </summary>
    Public PatentList As New Dictionary(Of Integer, PatentFamily)
    Public MemberList As New Dictionary(Of Integer, PatentMember)

    ''' <summary>
    ''' Rows of the server table: all of them, the first loaded and the one after the last loaded.
    ''' </summary>
    Public MaxCount As Long
    Public StartIndex As Long
    Public EndIndex As Long

    ''' <summary>
    '''     Liefert ein SearchResult abgeleitet von einem XML String.
    ''' </summary>
    ''' <param name="ReturnStr">XML String</param>
    ''' <returns>SearchResult</returns>
    Public Shared Function Parse(ByVal ReturnStr As String) As SearchResult
        ' Expects /Search/info/V with svrtabid, svrtab, maxdoc, maxmem and maxfam. A missing
        ' node or attribute throws NullReferenceException, and a non-numeric count throws
        ' FormatException.
        Dim retVal As New SearchResult
        Dim xDoc As XmlDocument = New XmlDocument()
        Call xDoc.LoadXml(ReturnStr)

        Dim infoNode As XmlNode = xDoc.SelectSingleNode("/Search/info/V")

        retVal.ResultSetId = Long.Parse(infoNode.Attributes("svrtabid").Value)
        retVal.serverTabName = infoNode.Attributes("svrtab").Value
        retVal.DocCount = Long.Parse(infoNode.Attributes("maxdoc").Value)
        retVal.MemCount = Long.Parse(infoNode.Attributes("maxmem").Value)
        retVal.FamCount = Long.Parse(infoNode.Attributes("maxfam").Value)
        retVal.MaxCount = retVal.MemCount
        If infoNode.Attributes("min") IsNot Nothing Then retVal.StartIndex = Long.Parse(infoNode.Attributes("min").Value)
        retVal.EndIndex = retVal.StartIndex + retVal.AddRows(xDoc)
        ' Every reply that parses is marked successful, so a failure shows up as an exception
        ' and never as Success False.
        retVal.Success = True
        retVal.xml = ReturnStr

        Return retVal
    End Function

    ''' <summary>
    ''' Loads the next count rows of the server table (process SearchMore); at the end of the
    ''' table the server answers "all data's read" and nothing is added.
    ''' </summary>
    Public Sub LoadMore(ByVal count As Long)
        Dim xMgr As New Common.Data.XML.Manager
        Dim reply As String = ""
        Dim retId As Integer = 0
        xMgr.AddTable("par")
        xMgr.AddNew()
        xMgr.ValNum("min") = EndIndex
        xMgr.ValNum("cnt") = count
        xMgr.ValNum("svrtabid") = ResultSetId
        If Not VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.SearchMore, xMgr.Source, reply, retId) Then Return
        If retId <> 0 Then
            If reply = "all data's read" Then Return
            Throw New Exception(reply)
        End If
        Dim xDoc As New XmlDocument()
        xDoc.LoadXml(reply)
        EndIndex += AddRows(xDoc)
    End Sub

    ''' <summary>
    ''' Adds the rows /Search/result/V of a reply to the member and family lists; returns their
    ''' number.
    ''' </summary>
    Private Function AddRows(ByVal xDoc As XmlDocument) As Integer
        Dim n As Integer = 0
        For Each row As XmlNode In xDoc.SelectNodes("/Search/result/V")
            Dim m As New PatentMember
            m.FamId = CInt(Val(Attr(row, "famid")))
            m.MemId = CInt(Val(Attr(row, "memid")))
            m.DocId = CInt(Val(Attr(row, "docid")))
            m.CC = Attr(row, "cc")
            m.DocNo = Attr(row, "docno")
            m.KD = Attr(row, "kd")
            m.AppCC = Attr(row, "appcc")
            m.AppNo = Attr(row, "appno")
            m.AppKD = Attr(row, "appkd")
            m.Filed = ToDate(Attr(row, "filed"))
            m.Published = ToDate(Attr(row, "pubdat"))
            m.Granted = ToDate(Attr(row, "granted"))
            m.PrioCC = Attr(row, "priocc")
            m.PrioAppNo = Attr(row, "priono")
            m.PrioFiled = ToDate(Attr(row, "priofiled"))
            m.Prio = m.PrioFiled
            m.LegalStatus = CType(CInt(Val(Attr(row, "rs"))), VelneZa.LSType)
            m.Title = Attr(row, "title")
            m.Applicant = Attr(row, "applicant")
            m.ReadStat = CType(CInt(Val(Attr(row, "readstat"))), VelneZa.SipPatentMember.ReadStatus)
            m.CitFrwCnt = CInt(Val(Attr(row, "citfrw")))
            m.Rank = StartIndex + MemberList.Count
            MemberList(m.MemId) = m
            If Not PatentList.ContainsKey(m.FamId) Then PatentList.Add(m.FamId, New PatentFamily With {.FamId = m.FamId})
            PatentList(m.FamId)(m.MemId) = m
            n += 1
        Next
        Return n
    End Function

    Private Shared Function Attr(ByVal node As XmlNode, ByVal name As String) As String
        If node.Attributes(name) Is Nothing Then Return ""
        Return node.Attributes(name).Value
    End Function

    ''' <summary>yyyyMMdd; an empty or other value gives no date.</summary>
    Private Shared Function ToDate(ByVal s As String) As Date
        Dim d As Date
        If Date.TryParseExact(s, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Return New Date
    End Function

    ''' <summary>
    '''     Liefert ein XML string welches als Bearbeitungsset geladen werden kann.
    ''' </summary>
    ''' <returns>XML String</returns>
    Public Overrides Function ToString() As String

        ' Writes only the id and the three counts onto one Result element, for example <Result
        ' id="5" doccnt="12" memcnt="30" famcnt="9"/>. serverTabName, Info and both XML texts
        ' are left out.
        Dim xDoc As XmlDocument = New XmlDocument()
        Dim node As XmlNode = xDoc.CreateNode(XmlNodeType.Element, "Result", Nothing)
        xDoc.AppendChild(node)
        Dim attr As XmlAttribute

        attr = xDoc.CreateAttribute("id")
        attr.Value = Me.ResultSetId.ToString
        node.Attributes.Append(attr)

        attr = xDoc.CreateAttribute("doccnt")
        attr.Value = Me.DocCount.ToString
        node.Attributes.Append(attr)

        attr = xDoc.CreateAttribute("memcnt")
        attr.Value = Me.MemCount.ToString
        node.Attributes.Append(attr)

        attr = xDoc.CreateAttribute("famcnt")
        attr.Value = Me.FamCount.ToString
        node.Attributes.Append(attr)

        Return xDoc.OuterXml
    End Function

End Class
