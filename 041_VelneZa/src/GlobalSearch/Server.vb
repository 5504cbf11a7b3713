Imports Common
Imports Common.Diagnostics
Imports IxsaLix.Types.Search
Imports System.Xml

Namespace GlobalSearch
Public Class Server
    ''' <summary>
    ''' Retrieves a list of Objects of all Global Searches for this client
    ''' </summary>
    Public Shared Function GetSearchList() As Dictionary(Of Int64, Types.Search.Object)
        ' The server writes its reply XML into output, and the reply is parsed only when
        ' ExecuteProcess returns True.
        Dim output As String = ""
        Dim man As New Data.XML.Manager
        ' The request is one row in an "info" table that carries only the action number.
        man.AddTable("info")
        man.AddNew()
        man.set_ValNum("action", 8)

        If SimpleInterface.ExecuteProcess(ServerObject.Type.Search, man.Source, output, 0, False, False) Then
            'return the Search list
            Return ParseGetSearchList(output)
        Else
            ' A failed server call gives Nothing rather than an empty dictionary, so callers must
            ' check for Nothing.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Parses the Xml from the SipServer
    ''' </summary>
    Private Overloads Shared Function ParseGetSearchList(ByVal xml As String) As Dictionary(Of Int64, Types.Search.Object)
        'Search object to fill
        Dim sObj As Types.Search.Object
        'Simple collection
        Dim simpleCol As List(Of Types.Search.Object)
        'return Collection of Objects
        Dim retCol As Dictionary(Of Int64, Types.Search.Object)

        Dim man As New Data.XML.Manager(xml)
        Dim tmpStr As String
        If man.IsValid Then
            ' An invalid reply or one without a SearchIndex table also returns Nothing, while a
            ' table with no rows gives an empty dictionary.
            If man.SetTable("SearchIndex") Then
                simpleCol = New List(Of Types.Search.Object)
                While man.Next
                    'parse the Xml
                    sObj = New Types.Search.Object
                    sObj.id = man.get_ValInt("id")
                    sObj.name = man.get_ValStr("name")
                    sObj.actionId = man.get_ValInt("actionId")
                    sObj.ownerId = man.get_ValNum("owner")
                    sObj.lModUsrId = man.get_ValNum("lmoduser")
                    sObj.lModTme = man.get_ValDate("lmodtme")
                    sObj.crTme = man.get_ValDate("crTme")
                    sObj.isVisible = man.get_ValBool("isVisible")
                    sObj.includeWholeFam = man.get_ValBool("wholeFam")
                    sObj.Pms = man.get_ValInt("pms")
                    sObj.ownerName = man.get_ValStr("ownerName")
                    sObj.lModUsrName = man.get_ValStr("lModUserName")
                    sObj.citOptions = man.get_ValStr("citoptions")
                    ' Location and format are set to fixed values for every entry rather than read
                    ' from the reply.
                    sObj.type = Types.Search.Location.database
                    sObj.version = Types.Search.Format.current
                    sObj.searchInPublicSegments = man.get_ValBool("searchInNetwork")

                    tmpStr = man.get_Value("cond")
                    ' Same fallback as in SearchManager6: the XML form is read only when the plain
                    ' value is empty.
                    If tmpStr.Length = 0 Then tmpStr = man.get_ValXml("cond")

                    sObj.fields = CreateFields(tmpStr)
                    simpleCol.Add(sObj)
                End While

                ' Only rows whose isVisible is True are kept, keyed by id; two visible rows with
                ' the same id make Dictionary.Add throw, and nothing here catches it.
                retCol = New Dictionary(Of Int64, Types.Search.Object)
                For Each obj As Types.Search.Object In simpleCol
                    If obj.isVisible = True Then
                        retCol.Add(obj.id, obj)
                    End If
                Next
                Return retCol
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same parsing as SearchManager6.CreateFields; a change to the field format has to be made in
    ''' both.
    ''' </summary>
    Private Shared Function CreateFields(ByVal inXml As String) As FieldList
        Dim xdoc As New XmlDocument
        Dim retVal As New FieldList
        Dim tmp As Types.Search.Field

        Try
            ' An empty condition string gives an empty FieldList without loading any XML.
            If inXml = "" Then Return retVal
            xdoc.LoadXml(inXml)

            ' Each child of the document's first node becomes one field; for example, a child with
            ' pos="2" and op="and" is stored under key 2, with its inner XML kept as the
            ' condition.
            For Each xnode As XmlNode In xdoc.FirstChild
                tmp = New Types.Search.Field
                tmp.op = xnode.Attributes("op").Value
                tmp.pos = Convert.ToInt32(xnode.Attributes("pos").Value)
                tmp.xmlCond = xnode.InnerXml
                retVal.Add(tmp.pos, tmp)
            Next
        Catch ex As Exception
            ' Bad XML, a missing op or pos attribute, or a non-numeric pos is reported, and the
            ' fields parsed before the failure are still returned.
            ErrorReporting.ReportError(ex)
        End Try

        Return retVal
    End Function

End Class
End Namespace
