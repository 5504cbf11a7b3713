Imports Common.Data.Database
Imports Common.Data.XML
Imports IxsaLix.Types.Search
Imports Common.Diagnostics

''' <summary>
''' Clase que se encarga de las actividades de almacenamiento y recuperación de 
''' datos de los objetos Search para la versión 6 de SIP, se establece propiedades
''' y relaciones, además de permitir eliminar búsquedas de una manera consistente
''' </summary>
''' <remarks>Esta clase es provisional y darà paso a la nueva versión que dará soporte
''' a la aplicación InGlobSearch Web</remarks>
Public Class SearchManager6

    'Conexion a la base de datos (local como path a la base de datos)
    Private db As New Connector
    Private oraPfx As String
    Private srchCol As List(Of IxsaLix.Types.Search.Object)
    Private newSrchIds As List(Of Long)
    Private relCol As ArrayList
    ''' <summary>
    ''' Constructor prametrizado
    ''' </summary>
    ''' <param name="cSrchPath">String que indica la cadena de conexión de la
    ''' base de datos de almacenamiento de localidades remotas</param>
    ''' <remarks>Esta clase es provisional y darà paso a la nueva versión que dará soporte
    ''' a la aplicación InGlobSearch Web</remarks>
    Public Sub New(ByVal cSrchPath As String)
        ' Itf's XML conversions pass an empty path: they need no database.
        If cSrchPath = "" Then Return
        db.Connect(cSrchPath)
        If db.DatabaseType = SipConnection.ConnectionType.Oracle Then
            oraPfx = "srch_"
        Else
            oraPfx = ""
        End If
    End Sub
    ''' <summary>
    ''' Elimina la búsqueda especificada siempre y cuando no sea un componente de 
    ''' una búsqueda con descendencia
    ''' </summary>
    ''' <param name="usrId">Identificador del usuario que solicita la operación</param>
    ''' <param name="sObj">Objeto SearchObject de tpo objeto</param>
    ''' <param name="resStr">String con el XML de resultado devuelto por el SIP Server</param>
    ''' <returns>Indica si el proceso se concluyo con éxito o no</returns>
    ''' <remarks></remarks>
    Public Function DeleteSearch(ByVal usrId As Long, ByVal sObj As IxsaLix.Types.Search.Object, _
                                     ByRef resStr As String) As Boolean
        Dim bRes As Boolean = True
        Dim xmlMngr As New Manager
        Try
            xmlMngr.AddTable("info")
            xmlMngr.AddField("usrid")
            xmlMngr.AddField("action")
            xmlMngr.AddField("srchId")
            xmlMngr.AddNew()
            xmlMngr.ValNum("usrid") = usrId
            xmlMngr.ValNum("action") = InGlobSearchGlob.GlobSearchAction.delete
            xmlMngr.ValNum("srchId") = sObj.id

            If SvrComm.ExecuteSearchAction6(xmlMngr.Source, resStr) Then
                ' The server sets searchHasParent when the search is used inside another search;
                ' that counts as failure, and resStr keeps the reply either way.
                If CheckIfHasParent(resStr) Then
                    bRes = False
                End If
            Else
                bRes = False
            End If
        Catch ex As Exception
            ReportError(ex)
            bRes = False
        End Try
        Return bRes
    End Function
    Private Function CheckIfHasParent(ByVal xmlStr As String) As Boolean
        ' Stays false when the reply is not valid XML or has no info table.
        Dim bRes As Boolean = False
        Dim xmlMngr As New Manager()
        xmlMngr.Source = xmlStr
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("info") Then bRes = xmlMngr.ValBool("searchHasParent")
        Else
            bRes = False
        End If
        Return bRes
    End Function
    Public Function SObjFromXml(ByVal inXmlStr As String) As IxsaLix.Types.Search.Object
        Dim resSObj As IxsaLix.Types.Search.Object = Nothing
        Try
            MakeCollectionsFromXml(inXmlStr, True)
            If srchCol.Count > 0 Then
                ' Nothing is returned when no search carries the top id or on any error; if
                ' several carry it, the last one is used.
                Dim topId As Integer = GetTopId(inXmlStr)
                For Each sobj As IxsaLix.Types.Search.Object In srchCol
                    If sobj.id = topId Then
                        resSObj = MakeSearchTree(sobj)
                    End If
                Next
            End If
        Catch ex As Exception
            ReportError(ex)
            resSObj = Nothing
        End Try
        Return resSObj
    End Function
    ''' <summary>
    ''' Establece los privilegios de usuario
    ''' </summary>
    ''' <param name="pmsXmlStr">String con un XML que contiene los privilegios de
    ''' usuario</param>
    ''' <param name="usrId">Identificador de usuario</param>
    ''' <remarks></remarks>
    Public Sub SetUsrPms(ByVal pmsXmlStr As String, ByVal usrId As Long)
        Dim resStr As String
        Dim xmlMngr As New Manager()
        resStr = ""
        xmlMngr.Source = pmsXmlStr
        ' The caller's XML is sent as it is, with only action and user set; an info table is
        ' created when it has none.
        If Not xmlMngr.SetTable("info") Then
            xmlMngr.AddTable("info")
            xmlMngr.AddField("action")
            xmlMngr.AddField("usrid")
            xmlMngr.SetTable("info")
            xmlMngr.AddNew()
        End If
        xmlMngr.ValNum("action") = InGlobSearchGlob.GlobSearchAction.setpms
        xmlMngr.ValNum("usrid") = usrId
        SvrComm.ExecuteSearchAction6(xmlMngr.Source, resStr)
    End Sub
    ''' <summary>
    ''' Recupera los privilegios de usuarios
    ''' </summary>
    ''' <param name="srchId">Identificador de la búsqueda</param>
    ''' <param name="usrId">Identificador de usuario</param>
    ''' <returns>Un string con un XML que contiene la informacón de privilegios por
    ''' usuario</returns>
    ''' <remarks>Para versiones de SIP menores a 6 no es posible recuperar los 
    ''' privilegios de usuario, por lo que regresa un valor nulo</remarks>
    Public Function GetUserPms(ByVal srchId As Long, ByVal usrId As Long) As String
        Dim pmsStr As String = True
        Dim xmlMngr As New Manager()
        Try
            xmlMngr.AddTable("info")
            xmlMngr.AddField("usrid")
            xmlMngr.AddField("action")
            xmlMngr.AddField("srchId")
            xmlMngr.AddNew()
            xmlMngr.ValNum("usrid") = usrId
            xmlMngr.ValNum("action") = InGlobSearchGlob.GlobSearchAction.getusrpms
            xmlMngr.ValNum("srchId") = srchId

            ' The server reply is returned as it is, or an empty string when the call fails.
            If Not SvrComm.ExecuteSearchAction6(xmlMngr.Source, pmsStr) Then pmsStr = ""
        Catch ex As Exception
            ReportError(ex)
            pmsStr = ""
        End Try
        Return pmsStr
    End Function
    ''' <summary>
    ''' Renombra la búsqueda especificada
    ''' </summary>
    ''' <param name="usrId">Identificador de usuario</param>
    ''' <param name="srchId">Identificador de búsqueda</param>
    ''' <param name="newName">Nuevo nombre de búsqueda</param>
    ''' <returns>Indica si la operación se realizó con éxito o no</returns>
    ''' <remarks></remarks>
    Public Function RenameSearch(ByVal usrId As Long, ByVal srchId As Long, ByVal newName As String) As Boolean
        Dim resStr As String
        Dim res As Boolean = False
        Dim xmlMngr As New Manager()
        resStr = ""
        Try
            xmlMngr.AddTable("info")
            xmlMngr.AddField("usrid")
            xmlMngr.AddField("action")
            xmlMngr.AddField("srchId")
            xmlMngr.AddField("srchNme")
            xmlMngr.AddNew()
            xmlMngr.ValNum("usrid") = usrId
            xmlMngr.ValNum("action") = InGlobSearchGlob.GlobSearchAction.rename
            xmlMngr.ValNum("srchId") = srchId
            xmlMngr.ValStr("srchNme") = newName

            ' Only whether the server call succeeded is returned; the reply is discarded.
            res = SvrComm.ExecuteSearchAction6(xmlMngr.Source, resStr)
        Catch ex As Exception
            ReportError(ex)
            res = False
        End Try
        Return res
    End Function
    Public Function SaveSearch(ByVal inSObj As IxsaLix.Types.Search.Object, ByVal usrId As Long, _
                               ByRef resStr As String) As Boolean
        Dim bRes As Boolean = False
        Dim xmlMngr As New Manager()
        Try
            ' The info table is added to the search XML, so the request carries the whole tree
            ' together with user and action.
            xmlMngr.Source = CreateSearchXml(inSObj)
            xmlMngr.AddTable("info")
            xmlMngr.AddField("usrid")
            xmlMngr.AddField("action")
            xmlMngr.AddNew()
            xmlMngr.ValNum("usrid") = usrId
            xmlMngr.ValNum("action") = InGlobSearchGlob.GlobSearchAction.save
            bRes = SvrComm.ExecuteSearchAction6(xmlMngr.Source, resStr)
        Catch ex As Exception
            ReportError(ex)
            bRes = False
        End Try
        Return bRes
    End Function
    Public Function OpenSearch(ByVal usrId As Long, ByRef resStr As String, ByVal inAction As Integer, ByVal srchId As Long) As Hashtable
        Dim res As New Hashtable
        Dim xmlMngr As New Manager()
        Try
            xmlMngr.AddTable("info")
            xmlMngr.AddField("usrid")
            xmlMngr.AddField("action")
            xmlMngr.AddField("srchId")
            xmlMngr.AddNew()
            xmlMngr.ValNum("usrid") = usrId
            xmlMngr.ValNum("action") = inAction
            xmlMngr.ValNum("srchId") = srchId
            srchCol = New List(Of IxsaLix.Types.Search.Object)
            relCol = New ArrayList
            If Not SvrComm.ExecuteSearchAction6(xmlMngr.Source, resStr) Then Return res
            ' Only a single open reads SearchRel; every other action yields flat searches without
            ' sub-searches.
            If inAction = InGlobSearchGlob.GlobSearchAction.openSingle Then
                MakeCollectionsFromXml(resStr, True)
            Else
                MakeCollectionsFromXml(resStr, False)
            End If

            ' Hidden searches are left out of the result, which is keyed by id; a repeated id
            ' makes Add throw, and the searches added up to then are returned.
            For Each sObj As IxsaLix.Types.Search.Object In srchCol
                Dim tSObj As IxsaLix.Types.Search.Object = MakeSearchTree(sObj.Clone)
                If tSObj.isVisible Then
                    res.Add(tSObj.id, tSObj)
                End If
            Next
        Catch ex As Exception
            ReportError(ex)
            Return res
        End Try
        Return res
    End Function

    Private Function GetTopId(ByVal inXmlStr As String) As Integer
        Dim xmlMngr As New Manager()
        Dim srchHash As New Hashtable
        Dim parHash As New Hashtable
        Dim resInt As Integer = -1
        xmlMngr.Source = inXmlStr
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("SearchIndex") Then
                While Not xmlMngr.EOF
                    If Not srchHash.Contains(xmlMngr.ValNum("id")) Then
                        srchHash.Add(xmlMngr.ValNum("id"), xmlMngr.ValNum("id"))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("SearchRel") Then
                While Not xmlMngr.EOF
                    If Not parHash.Contains(xmlMngr.ValNum("id")) Then
                        parHash.Add(xmlMngr.ValNum("id"), xmlMngr.ValNum("id"))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
        End If
        ' The top search is an id in SearchIndex that never appears as a child id in SearchRel;
        ' with 1, 2 and 3 indexed and 2 and 3 as children, the result is 1. With several
        ' candidates the last one the Hashtable yields wins, and -1 means none was found.
        For Each dtableEntry As DictionaryEntry In srchHash
            If Not parHash.Contains(dtableEntry.Key) Then
                resInt = dtableEntry.Key
            End If
        Next
        Return resInt
    End Function
    ''' <summary>
    ''' Attaches each SearchRel entry whose parent is this search as a sub-search field at its pos,
    ''' building that child's own tree first. The relations must form a tree, since a cycle would
    ''' recurse without end.
    ''' </summary>
    Private Function MakeSearchTree(ByVal sObj As IxsaLix.Types.Search.Object) As IxsaLix.Types.Search.Object
        Dim fldEnum As IEnumerator
        Dim fldRel As Field
        Dim sObjRet As IxsaLix.Types.Search.Object = sObj
        Try
            fldEnum = relCol.GetEnumerator()
            While fldEnum.MoveNext
                fldRel = fldEnum.Current
                If fldRel.parId = sObj.id Then
                    fldRel.subSrchValType = SubSearchValueType.SearchObj
                    fldRel.subSearchObj = MakeSearchTree(fldRel.subSearchObj.Clone)
                    sObjRet.fields.Add(fldRel.pos, fldRel)
                End If
            End While
        Catch ex As Exception
            ReportError(ex)
        End Try
        Return sObjRet
    End Function
    ''' <summary>
    ''' Transforma las propiedades contenidas en el XMLstring en objetos
    ''' </summary>
    ''' <param name="inXml">Cadena de texto XML que contiene los datos</param>
    ''' <param name="withFields">Define si se deben considerar los campos de la búsqueda</param>
    ''' <remarks></remarks>
    Private Sub MakeCollectionsFromXml(ByVal inXml As String, ByVal withFields As Boolean)
        Dim xmlMngr As New Manager()
        xmlMngr.Source = inXml
        Dim sObj As IxsaLix.Types.Search.Object
        ' Both collections are only rebuilt for valid XML; otherwise they keep what the previous
        ' call left.
        If xmlMngr.IsValid Then
            srchCol = New List(Of IxsaLix.Types.Search.Object)
            relCol = New ArrayList
            'Base de objetos
            If xmlMngr.SetTable("SearchIndex") Then
                While Not xmlMngr.EOF
                    sObj = New IxsaLix.Types.Search.Object()
                    sObj.id = xmlMngr.ValNum("id")
                    sObj.name = xmlMngr.ValStr("name")
                    sObj.appendResultId = xmlMngr.ValNum("appResId")
                    sObj.saveResultId = xmlMngr.ValNum("sveResId")
                    sObj.ownerId = xmlMngr.ValNum("owner")
                    sObj.lModUsrId = xmlMngr.ValNum("lmoduser")
                    sObj.lModTme = xmlMngr.ValDate("lmodtme")
                    sObj.crTme = xmlMngr.ValDate("crTme")
                    sObj.isVisible = xmlMngr.ValBool("isVisible")
                    sObj.includeWholeFam = xmlMngr.ValBool("wholeFam")
                    sObj.dateBehind = xmlMngr.ValBool("dateBehind")
                    sObj.saveResultName = xmlMngr.ValStr("sveResName")
                    sObj.Pms = xmlMngr.ValNum("pms")
                    sObj.ownerName = xmlMngr.ValStr("ownerName")
                    sObj.lModUsrName = xmlMngr.ValStr("lModUserName")
                    sObj.citOptions = xmlMngr.ValStr("citoptions")
                    sObj.type = Location.Database
                    sObj.version = Format.current
                    sObj.searchInPublicSegments = xmlMngr.ValBool("searchInNetwork")
                    ' The condition may arrive as plain text or as nested XML, so the text value
                    ' is tried first and the XML content only when it is empty.
                    Dim xmlCond As String = xmlMngr.Value("cond")
                    If xmlCond.Length = 0 Then
                        xmlCond = xmlMngr.ValXml("cond")
                    End If
                    sObj.fields = CreateFields(xmlCond)
                    srchCol.Add(sObj)
                    xmlMngr.MoveNext()
                End While
            End If
            ' Without fields relCol stays empty, so MakeSearchTree later attaches no sub-searches.
            If withFields Then
                If xmlMngr.SetTable("SearchRel") Then
                    While Not xmlMngr.EOF
                        ' Relations whose child id is not among the SearchIndex rows are skipped,
                        ' and the child is the list entry found by that id.
                        If SearchInList(srchCol, xmlMngr.ValNum("id")) Then
                            Dim newFld As New Field
                            newFld.parId = xmlMngr.ValNum("parid")
                            newFld.op = xmlMngr.ValStr("op")
                            newFld.pos = xmlMngr.ValNum("pos")
                            newFld.isSubSearch = True
                            newFld.subSearchObj = GetSearchFromList(srchCol, xmlMngr.ValNum("id"))
                            relCol.Add(newFld)
                        End If
                        xmlMngr.MoveNext()
                    End While
                End If
            End If
        End If
    End Sub
    Private Function GetSearchFromList(ByVal inList As List(Of IxsaLix.Types.Search.Object), ByVal id As Long) As IxsaLix.Types.Search.Object
        For Each sObj As IxsaLix.Types.Search.Object In inList
            If sObj.id = id Then Return sObj
        Next
        Return New IxsaLix.Types.Search.Object
    End Function
    Private Function SearchInList(ByVal inList As List(Of IxsaLix.Types.Search.Object), ByVal id As Long)
        For Each sObj As IxsaLix.Types.Search.Object In inList
            If sObj.id = id Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Parses the fields list written by GetXMLCondFromSObj: each child gives op, a numeric pos
    ''' used as the key, and its inner XML as the condition. An empty string gives an empty list,
    ''' and on a parse error the fields read so far are returned.
    ''' </summary>
    Private Function CreateFields(ByVal inXml As String) As FieldList
        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim fld As Field
        Dim ret As New IxsaLix.Types.Search.FieldList
        Try
            If inXml = "" Then Return ret
            xmlDoc.LoadXml(inXml)
            ' FirstChild is taken as the fields root, so the string must not start with a
            ' declaration or a comment.
            For Each node As System.Xml.XmlNode In xmlDoc.FirstChild
                fld = New Field
                fld.op = node.Attributes("op").Value
                fld.pos = Convert.ToInt64(node.Attributes("pos").Value)
                fld.xmlCond = node.InnerXml
                ret.Add(fld.pos, fld)
            Next
        Catch ex As Exception
            ReportError(ex)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Rebuilds srchCol, newSrchIds and relCol, so collections from any earlier call on this
    ''' instance are discarded; ids may be reassigned on the way by SetFreeId.
    ''' </summary>
    Public Function CreateSearchXml(ByVal inSObj As IxsaLix.Types.Search.Object) As String
        srchCol = New List(Of IxsaLix.Types.Search.Object)
        newSrchIds = New List(Of Long)
        relCol = New ArrayList
        AddSearchToCollection(inSObj)
        Return MakeXmlFromCollection()
    End Function
    Private Function MakeXmlFromCollection() As String
        Dim xmlMngr As New Manager()
        xmlMngr.AddTable("SearchIndex")
        xmlMngr.AddField("id")
        xmlMngr.AddField("Name")
        xmlMngr.AddField("appResId")
        xmlMngr.AddField("sveResId")
        xmlMngr.AddField("cond")
        xmlMngr.AddField("isNew")
        xmlMngr.AddField("isVisible")
        xmlMngr.AddField("wholeFam")
        xmlMngr.AddField("sveResName")
        xmlMngr.AddField("dateBehind")
        xmlMngr.AddField("citoptions")
        xmlMngr.AddField("searchInNetwork")
        For Each sObj As IxsaLix.Types.Search.Object In srchCol
            xmlMngr.AddNew()
            xmlMngr.ValNum("id") = sObj.id
            xmlMngr.ValStr("Name") = sObj.name
            xmlMngr.ValStr("appResId") = sObj.appendResultId
            xmlMngr.ValStr("sveResId") = sObj.saveResultId
            xmlMngr.ValStr("cond") = GetXMLCondFromSObj(sObj)
            xmlMngr.ValBool("isNew") = sObj.isNew
            xmlMngr.ValBool("isVisible") = sObj.isVisible
            xmlMngr.ValBool("wholeFam") = sObj.includeWholeFam
            xmlMngr.ValStr("sveResName") = sObj.saveResultName
            xmlMngr.ValBool("dateBehind") = sObj.dateBehind
            xmlMngr.ValStr("citoptions") = sObj.citOptions
            xmlMngr.ValStr("searchInNetwork") = sObj.searchInPublicSegments
        Next
        ' Each relation row carries parent id, child id, pos and op, which is what
        ' MakeCollectionsFromXml reads back to put the sub-search at the same pos.
        xmlMngr.AddTable("SearchRel")
        xmlMngr.AddField("parId")
        xmlMngr.AddField("id")
        xmlMngr.AddField("pos")
        xmlMngr.AddField("op")
        Dim fld As Field
        For Each fld In relCol
            xmlMngr.AddNew()
            xmlMngr.ValNum("parId") = fld.parId
            xmlMngr.ValNum("id") = fld.subSearchObj.id
            xmlMngr.ValNum("pos") = fld.pos
            xmlMngr.ValStr("op") = fld.op
        Next
        Return xmlMngr.Source
    End Function
    Private Sub AddSearchToCollection(ByVal inSObj As IxsaLix.Types.Search.Object)
        Dim fld As Field
        SetFreeId(inSObj)
        srchCol.Add(inSObj)
        For Each fld In inSObj.fields.Values
            If fld.isSubSearch Then
                ' The parent's id is final here because SetFreeId ran on it when this call began.
                fld.parId = inSObj.id
                relCol.Add(fld)
                AddSearchToCollection(fld.subSearchObj)
            End If
        Next
    End Sub
    'Coloca un nuevo identificador a todas las búsquedas que así lo necesitan
    'ya que mientras más elementos se agreguen a la colección mayor será la
    'probabilidad de que el id se encuentre ya en uso
    Private Sub SetFreeId(ByRef inSObj As IxsaLix.Types.Search.Object)
        ' An id below 1, or one already handed out in this pass, is replaced by the lowest
        ' positive id not yet handed out; for example with 1, 2 and 4 taken, an id of 0 becomes 3.
        ' Every id handed out or kept is recorded in newSrchIds.
        Dim nId As Long = 1
        If newSrchIds.Contains(inSObj.id) Or inSObj.id < 1 Then
            While newSrchIds.Contains(nId)
                nId += 1
            End While
            inSObj.id = nId
            newSrchIds.Add(nId)
        Else
            newSrchIds.Add(inSObj.id)
        End If
    End Sub
    'La información de la búsqueda contemplada en la colección se almacenan en el
    'atributo cond de SearchIndex
    Private Function GetXMLCondFromSObj(ByVal inSObj As IxsaLix.Types.Search.Object) As String
        Dim xmlCond As String = ""
        Dim fld As Field
        For Each fld In inSObj.fields.Values
            ' Sub-search fields are left out of cond; they are written as SearchRel rows instead
            ' and rebuilt into fields by MakeSearchTree.
            If Not fld.isSubSearch Then xmlCond &= CreateXMLNode(fld)
        Next
        xmlCond = "<fields>" & xmlCond & "</fields>"
        Return xmlCond
    End Function
    'Los datos del campo se van a almacenar en la propiedad cond del
    'objeto SearchObject
    Private Function CreateXMLNode(ByVal inFld As Field) As String
        Dim res As String
        res = "<field op='" & inFld.op & "' pos='" & _
        inFld.pos.ToString & "'>" & _
        inFld.xmlCond & "</field>"
        Return res
    End Function
End Class
