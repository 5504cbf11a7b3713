Imports System.Collections.Generic

''' <summary>
''' Führt die Such Operationen aus und liefert das AbfrageSet.
''' </summary>
Public Class SearchProcessor

    ''' <summary>
    '''     represtenatiert eine zu Ausführende suche 
    ''' </summary>
    Protected Class SearchExecuteNode
        ''' <summary>
        ''' die zu Ausführende Such bedingung
        ''' </summary>
        Public Search As SearchBase

        ''' <summary>
        ''' Liste der untergeordneten knoten 
        ''' </summary>
        Public SubNodes As List(Of SearchExecuteNode)

        ''' <summary>
        ''' Set once the node has run; parents refer to it through serverTabName in
        ''' GetResultInavXML.
        ''' </summary>
        Public ResultSet As SearchResult

        Public IsExecuted As Boolean

        ''' <summary>
        ''' True only for an IsolatedSearch node; AddInavXML then runs its single child on its
        ''' own and refers to the child's result table.
        ''' </summary>
        Public ExecuteIsolated As Boolean
        ''' <summary>
        ''' erzeugt aus einem Search base object die Ausführungsbäume
        ''' </summary>
        Public Sub BuildTree(ByVal s As SearchBase)

            ' Operators get two children (Search1, Search2), isolated searches and citation
            ' functions get one, and leaves keep SubNodes as Nothing, which AddInavXML uses to
            ' tell a leaf apart.
            Search = s
            ExecuteIsolated = False

            If s.IsOperator Then
                Dim tmpOprt As SearchOperator = TryCast(s, SearchOperator)

                If Not tmpOprt Is Nothing Then
                    'Regular operator
                    SubNodes = New List(Of SearchExecuteNode)(2)
                    Dim subS1 As New SearchExecuteNode()
                    subS1.IsExecuted = False
                    subS1.BuildTree(tmpOprt.Search1)
                    SubNodes.Add(subS1)

                    Dim subS2 As New SearchExecuteNode()
                    subS2.IsExecuted = False
                    subS2.BuildTree(tmpOprt.Search2)
                    SubNodes.Add(subS2)
                Else
                    'Isolate Search
                    SubNodes = New List(Of SearchExecuteNode)(1)
                    Dim subS1 As New SearchExecuteNode()
                    subS1.IsExecuted = False
                    ' An operator that is not a SearchOperator must be an IsolatedSearch,
                    ' otherwise CType throws InvalidCastException.
                    subS1.BuildTree((CType(Search, IsolatedSearch).Search))
                    SubNodes.Add(subS1)
                    ExecuteIsolated = True
                End If

            ElseIf s.IsFunction Then
                Dim tmpFct As CitationOperator = TryCast(s, CitationOperator)

                If tmpFct IsNot Nothing Then
                    SubNodes = New List(Of SearchExecuteNode)(1)
                    Dim subs1 As New SearchExecuteNode()
                    subs1.IsExecuted = False
                    subs1.BuildTree(tmpFct.Search)
                    SubNodes.Add(subs1)
                Else
                    ' CitationOperator is the only function this tree can build.
                    Throw New Exception("unknown function")
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Führt die Such abfrage aus. Speichert die Resultset ID in Sub und Results.
    ''' </summary>
    ''' <param name="s">die Such bedingung.</param>
    ''' <summary>
    ''' The action a saved search carries (its actionId); sent with the request of the root.
    ''' </summary>
    Private m_actionId As Integer

    ''' <summary>
    ''' Runs the search as ExecuteSearch does, the server carrying out the search's action on the
    ''' result (info actionid of the root request).
    ''' </summary>
    Public Function ExecuteAction(ByVal s As SearchBase, ByVal actionId As Integer) As SearchResult
        m_actionId = actionId
        Try
            Return ExecuteSearch(s)
        Finally
            m_actionId = 0
        End Try
    End Function

    Public Function ExecuteSearch(ByVal s As SearchBase) As SearchResult

        ' A top-level IsolatedSearch is unwrapped so that its inner search becomes the root.
        ' Its FullFamily is ORed into the caller's inner search object, which changes that
        ' object.
        Dim searchTree As SearchExecuteNode = New SearchExecuteNode()
        Dim isolated As IsolatedSearch = TryCast(s, IsolatedSearch)
        If isolated Is Nothing Then
            'Baue Suchbaum
            searchTree.BuildTree(s)
        Else
            searchTree.BuildTree(isolated.Search)
            searchTree.Search.FullFamily = searchTree.Search.FullFamily Or isolated.FullFamily
        End If
        ' Only the root runs with isroot True; every other node is reached through it.
        Call ExecuteNode(searchTree, True)

        ExecuteSearch = searchTree.ResultSet
    End Function


    ''' <summary>
    '''     Ausführenen eines knotes des Such baumes.
    ''' </summary>
    ''' <param name="node">Sub</param>
    ''' <param name="isroot">Gibt an, ob es si sich um ein knoten oder um den wurzelknoten handelt</param>
    Private Sub ExecuteNode(ByVal node As SearchExecuteNode, Optional ByVal isroot As Boolean = False)
        'Lade füblätter
        If node.Search.IsFunction Then
            node.ResultSet = ExecuteFunction(node, isroot)
        Else
            Dim xmlCreator As New InavXMLCreator
            Dim resultSet As SearchResult = Nothing

            'Lade wichtig und erzeuge ikav XML
            Call AddInavXML(node, xmlCreator)
            ' The root result is saved as static with a fetch size of 100; inner nodes use
            ' fetch size 0 and are only referenced by their server table.
            If isroot Then
                xmlCreator.SaveasStaticResult = True
                xmlCreator.SetFetchSize(100)
                If m_actionId > 0 Then xmlCreator.AddInfo("actionid", m_actionId.ToString)
            Else
                xmlCreator.SaveasStaticResult = False
                xmlCreator.SetFetchSize(0)
            End If

            'Führt suche aus und bekomme statisches Result
            resultSet = ExecuteSearch(xmlCreator.ToString)

            'Setze eien Resultset Id als result
            If Not resultSet Is Nothing Then
                ' A result with Success False, or no result at all, ends the whole search with
                ' an exception.
                If Not (resultSet.Success) Then
                    Throw New Exception(node.Search.SearchName & " execution error")
                Else
                    node.ResultSet = resultSet
                End If
            Else
                Throw New NotImplementedException(node.Search.SearchName & " cannot be executed")
            End If
        End If
        ' For a full-family operator or function at the root, a second query over its own
        ' result table runs with wholefam True and replaces node.ResultSet; the first table is
        ' marked unlinkafter.
        If (node.Search.IsOperator Or node.Search.IsFunction) AndAlso node.Search.FullFamily = True And isroot Then
            'NOde ist ein Operator oder Suchfachverband und wird als wurzel ausgeführt. Es kann dynamsch expandiert werden.
            Dim xmlCreator As New InavXMLCreator
            Call GetResultInavXML(node, xmlCreator, True, True)
            node.ResultSet = ExecuteSearch(xmlCreator.ToString)
        End If
        node.IsExecuted = True
    End Sub


    Private Function ExecuteFunction(ByVal node As SearchExecuteNode, ByVal isroot As Boolean) As SearchResult

        Dim funct As CitationOperator = TryCast(node.Search, CitationOperator)

        Dim xmlCreator As InavXMLCreator
        If funct IsNot Nothing Then
            xmlCreator = New InavXMLCreator(funct.Options)

            ' The child runs first so that its result table exists before the citation query
            ' refers to it.
            ExecuteNode(node.SubNodes(0))
            Call GetResultInavXML(node.SubNodes(0), xmlCreator, True, funct.FullFamily)
        Else
            Throw New InvalidOperationException
        End If


        'Führt suche aus und bekomme statisches Result
        If isroot Then
            xmlCreator.SaveasStaticResult = True
            xmlCreator.SetFetchSize(100)
        Else
            xmlCreator.SaveasStaticResult = False
            xmlCreator.SetFetchSize(0)
        End If

        Dim resultSet As SearchResult = Nothing

        resultSet = ExecuteSearch(xmlCreator.ToString)

        'Setze eien Resultset Id als result
        If Not resultSet Is Nothing Then
            If Not resultSet.Success Then
                Throw New Exception(node.Search.SearchName & " execution error")
            Else
                node.ResultSet = resultSet
                node.IsExecuted = True
                Return resultSet
            End If
        Else
            Throw New NotImplementedException(node.Search.SearchName & " cannot be executed")
        End If
    End Function

    ''' <summary>
    ''' Schreibt das INAV xml
    ''' </summary>
    Private Sub AddInavXML(ByVal node As SearchExecuteNode, ByVal xmlCreator As InavXMLCreator)
        ' Functions and isolated searches are not written inline: the child runs as its own
        ' query and only its result table is referenced.
        If (node.Search.IsFunction = True) Or (node.ExecuteIsolated = True) Then
            Call ExecuteNode(node.SubNodes(0))
            Call GetResultInavXML(node.SubNodes(0), xmlCreator, True, node.Search.FullFamily)
        ElseIf Not (node.SubNodes Is Nothing) Then
            If node.Search.IsOperator Then
                'Subnode Operator
                Dim isFirst As Boolean = False
                Dim eNode As SearchExecuteNode
                Dim operatorType As SearchOperator = CType(node.Search, SearchOperator)

                ' isFirst is False only for the first child, so the operator keyword goes
                ' between the children and never before the first one.
                For Each eNode In node.SubNodes
                    'Sub1
                    If isFirst = True Then
                        'Fügt operator ein
                        xmlCreator.AddOperator(operatorType.SearchName.ToLower)
                    End If
                    Dim opNode As SearchOperator = TryCast(eNode.Search, SearchOperator)
                    ' A full-family operator child runs on its own so that wholefam applies to
                    ' its whole result.
                    If eNode.Search.IsOperator AndAlso eNode.Search.FullFamily = True Then
                        ExecuteNode(eNode)

                        Call GetResultInavXML(eNode, xmlCreator, True, eNode.Search.FullFamily)
                    Else
                        'Logische Koplplung prüfen
                        If operatorType.Type = SearchOperator.SearchOperatorType.andoperator OrElse operatorType.Type = SearchOperator.SearchOperatorType.notoperator Then
                            If (Not opNode Is Nothing) AndAlso (opNode.Type = SearchOperator.SearchOperatorType.oroperator) Then
                                ExecuteNode(eNode)
                                Call GetResultInavXML(eNode, xmlCreator, True, eNode.Search.FullFamily)
                                isFirst = True
                                Continue For
                            End If
                        End If
                        Call AddInavXML(eNode, xmlCreator)
                    End If
                    isFirst = True
                Next
            Else
                Throw New Exception("operator expected")
            End If
        Else
            'subnode is empty reached leave
            Call node.Search.GetInavXML(xmlCreator)
        End If
    End Sub

    ''' <summary>
    ''' Macht aus Subsuchnoten abfrage xml
    ''' </summary>
    Private Sub GetResultInavXML(ByVal subNode As SearchExecuteNode, ByVal xmlCreator As InavXMLCreator, ByVal unlinkAfter As Boolean, ByVal fullfamily As Boolean)

        ' subNode must already have run; otherwise ResultSet is Nothing and reading
        ' serverTabName throws NullReferenceException.
        xmlCreator.AddBrk("brk")
        xmlCreator.AddCol("tmpresultcomp", 0, 8)
        xmlCreator.AddColAttribute("svrtab", subNode.ResultSet.serverTabName)
        If unlinkAfter Then
            xmlCreator.AddColAttribute("unlinkafter", "true")
        Else
            xmlCreator.AddColAttribute("unlinkafter", "false")
        End If
        xmlCreator.AddColAttribute("wholefam", fullfamily)
    End Sub

    ''' <summary>
    ''' Erzeugt eine Suchanfrage mit allen sätzen.
    ''' </summary>
    Private Sub CreateAllSearch(ByVal xmlCreator As InavXMLCreator)
        xmlCreator.AddBrk("all")
        xmlCreator.AddCol("all", 0, 8)
        xmlCreator.AddColAttribute("wholefam", False)
    End Sub

    ''' <summary>
    '''     Führt eine reine Such abfrage aus und verwertet das ergebnis
    ''' </summary>
    Private Function ExecuteSearch(ByVal searchStr As String) As SearchResult


        Dim iRetVal As Integer
        Dim sRetXML As String = Nothing
        'Client sends the request to the server

        If Not VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.session_ExecuteInav, searchStr, sRetXML, iRetVal) Then
            Throw New Exception("Search failed")
        End If
        If iRetVal <> 0 Then
            Throw New Exception("Search failed: " & sRetXML)
        End If

        ' The sent query is stored with the result; parse errors are wrapped and keep the
        ' original exception as the inner exception.
        Try
            Dim newResult = SearchResult.Parse(sRetXML)
            newResult.queryXml = searchStr
            Return newResult
        Catch ex As Exception
            Throw New Exception("Parsing result failed", ex)
        End Try

    End Function
End Class
