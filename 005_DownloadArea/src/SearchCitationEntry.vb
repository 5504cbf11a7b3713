''' <summary>
''' Citation search settings. XmlQuery converts them to and from XML.
''' </summary>
Public Class SearchCitationEntry
    Public PatentList As String = ""
    Public cited As Boolean
    Public citedBy As Boolean
    Public onlySel As Boolean
    Public withFam As Boolean
    Public selMask As Integer
    Public ordrCited As Long
    ''' <summary>
    ''' ordrCited is a Long but ordrCitedBy is an Integer, and the constructor takes both as
    ''' Integer.
    ''' </summary>
    Public ordrCitedBy As Integer
    Public citCount As Long
    Public svrTabId As Long
    Public memIdList As Integer()

    ''' <summary>
    ''' Creates a new SearchCitationEntry
    ''' </summary>
    ''' <param name="inCitCount">Citation count to set</param>
    ''' <param name="inSvrTabId">ServerTabId to set</param>
    ''' <param name="inCited">Cited to set</param>
    ''' <param name="inCitedBy">Cited By to set</param>
    ''' <param name="inOnlySel"> Only Selected to set</param>
    ''' <param name="inWithFam">With Family to set</param>
    ''' <param name="inSelMask">SelectionMask to set</param>
    ''' <param name="inOrdrCited">Order Cited to set</param>
    ''' <param name="inOrdrCitedBy">Order Cited By to set</param>
    Public Sub New(inCitCount As Long, inSvrTabId As Long, inCited As Boolean, inCitedBy As Boolean, _
                   inOnlySel As Boolean, inWithFam As Boolean, inSelMask As Integer, inOrdrCited As Integer, _
                   inOrdrCitedBy As Integer, inSelMemId As Integer())
        memIdList = inSelMemId
        cited = inCited
        citedBy = inCitedBy
        onlySel = inOnlySel
        withFam = inWithFam
        selMask = inSelMask
        ordrCited = inOrdrCited
        ordrCitedBy = inOrdrCitedBy
        citCount = inCitCount
        svrTabId = inSvrTabId
    End Sub


    ''' <summary>
    ''' Get serialises the current fields. Set overwrites them from XML, and invalid XML leaves
    ''' every field unchanged.
    ''' </summary>
    Public Property XmlQuery As String
        Get
            Return CreateXML()
        End Get
        Set(value As String)
            ParseXML(value)
        End Set
    End Property
    ''' <summary>
    ''' Reads the fields from an Xml string
    ''' </summary>
    ''' <param name="inXmlStr">Sets the parameter of the Xml String to each varibales</param>
    Private Sub ParseXML(inXmlStr As String)
        Dim inParsCtrXml As New Common.Data.XML.Manager(inXmlStr)
        If Not inParsCtrXml.isValid Then Return
        ' The XML names do not match the fields: ordrCited is stored as "ordrCitation",
        ' ordrCitedBy as "ordrCited", cited as "cition" and citedBy as "cited". CreateXml must use
        ' the same mapping.
        If inParsCtrXml.SetTable("par") And inParsCtrXml.Next Then
            svrTabId = inParsCtrXml.ValNum("svrtabid")
            citCount = inParsCtrXml.ValNum("citcnt")
            ordrCited = inParsCtrXml.ValNum("ordrCitation")
            ordrCitedBy = inParsCtrXml.ValInt("ordrCited")
            selMask = inParsCtrXml.ValInt("selmask")
            cited = inParsCtrXml.ValBool("cition")
            citedBy = inParsCtrXml.ValBool("cited")
            withFam = inParsCtrXml.ValBool("fam")
            onlySel = inParsCtrXml.ValBool("sel")
            PatentList = inParsCtrXml.ValStr("patList")
        End If
        ' Without a selMemId table, memIdList keeps its previous value.
        If inParsCtrXml.SetTable("selMemId") Then
            Dim selMemList As New List(Of Integer)
            While inParsCtrXml.Next
                selMemList.Add(inParsCtrXml.ValInt("m"))
            End While
            memIdList = selMemList.ToArray
        End If
    End Sub

    ''' <summary>
    ''' Create an Object as Xml
    ''' </summary>
    ''' <returns>Returns the created Xml as String</returns>

    Private Function CreateXml() As String
        Dim inParsCtrXml As New Common.Data.XML.Manager
        inParsCtrXml.AddTable("par")
        inParsCtrXml.AddNew()
        inParsCtrXml.ValNum("svrtabid") = svrTabId
        inParsCtrXml.ValNum("citcnt") = citCount
        inParsCtrXml.ValNum("ordrCitation") = ordrCited
        inParsCtrXml.ValNum("ordrCited") = ordrCitedBy
        inParsCtrXml.ValInt("selmask") = selMask
        inParsCtrXml.ValBool("cition") = cited
        inParsCtrXml.ValBool("cited") = citedBy
        inParsCtrXml.ValBool("fam") = withFam
        inParsCtrXml.ValBool("sel") = onlySel
        inParsCtrXml.ValStr("patList") = PatentList
        inParsCtrXml.AddTable("selMemId")
        ' Member ids are written only when onlySel is set, and memIdList must then be non-null.
        ' Otherwise the selMemId table stays empty.
        If onlySel Then
            For Each i In memIdList
                inParsCtrXml.AddNew()
                inParsCtrXml.ValNum("m") = Convert.ToInt32(i)
            Next
        End If
        Return inParsCtrXml.Source
    End Function
End Class
