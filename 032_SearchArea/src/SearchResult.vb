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
        ' Every reply that parses is marked successful, so a failure shows up as an exception
        ' and never as Success False.
        retVal.Success = True
        retVal.xml = ReturnStr

        Return retVal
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
