''' <summary>
''' One cache shared through Default. _patents holds documents by DocId, and _famRel with _memRel
''' forms the two-level lookup that yields every member id of a family.
''' </summary>
Public Class PatentList

    'basisklasse om patente in dictionary te steken
    'Default()
    'ClearPatentList() --> bool
    ' GetPatent(long docId, list<params>, wholeFamily) --> Patent
    ' GetFamily(long docId, params) --> directory met documenten (docId != key des dictionaries) --> dus modifiable lists
    ' GetFamily(list<docId>, params) --> directory met documenten (docId != key des dictionaries) --> dus modifiable lists

    Private Shared _myInstance As PatentList

    Private _patents As Dictionary(Of Int64, Patent)

    ''' <summary>
    ''' Keyed by FamId. Each entry lists keys of _memRel, whose lists hold the member document ids.
    ''' </summary>
    Private _famRel As Dictionary(Of Int64, List(Of Int64))
    Private _memRel As Dictionary(Of Int64, List(Of Int64))

    ''' <summary>
    ''' Created on the first call and reused afterwards.
    ''' </summary>
    Public Shared Function [Default]() As PatentList
        If _myInstance Is Nothing Then _myInstance = New PatentList
        Return _myInstance
    End Function

    Private Sub New()
        _patents = New Dictionary(Of Int64, Patent)
        _famRel = New Dictionary(Of Int64, List(Of Int64))
        _memRel = New Dictionary(Of Int64, List(Of Int64))
    End Sub

    ''' <summary>
    ''' Only the documents are dropped, while _famRel and _memRel keep their entries. Always returns
    ''' True.
    ''' </summary>
    Public Function ClearPatentList() As Boolean

        _patents.Clear()
        Return True

    End Function

    ''' <summary>
    ''' Haalt een document op. Gegevens worden aangevuld indien ze reeds in de dictionary 
    ''' aanwezig is. 
    ''' </summary>
    ''' <param name="docId">Het document dat opgezocht wordt. Documentnummer</param>
    ''' <param name="params">Soorten gegevens die nodig zijn.</param>
    ''' <param name="wholeFamily">True als het id meegegeven is via WholeFamily, False voor alle andere 
    ''' gebruikte artikelen en bij verdere data uitbreiding</param>
    ''' <returns>Het gevraagde item</returns>
    ''' <remarks>Wholefamily kan generischer gemaakt worden: eigenlijk is dit het aangeklikte 
    ''' id. Bij wholefamily ga je dus "alle" info mogen downloaden. Nu is dit het geval indien
    ''' het eigen id met deze boolean true wordt uitgeklikt.</remarks>
    Public Function GetPatent(ByVal docId As Int64, ByVal params As List(Of Patent.InfoPar), ByVal wholeFamily As Boolean) As Patent

        Dim patdwn As New SBOGetPatentInfo()
        Dim downloadLst As List(Of SBOGetPatentInfo.DownloadValue)
        Dim downloadedFam As Dictionary(Of Int64, Patent)

        ' There are three paths. A held document with wholeFamily walks its family and requests
        ' only what each member lacks. A held document without it requests only its own missing
        ' kinds. An unknown document is requested with all params and the caller's flag.
        If _patents.ContainsKey(docId) Then
            'id zit reeds in de dictionary

            If wholeFamily Then
                'over de ganse familie

                'enkel info downloaden waarvan nog niet gekend --> daarna toevoegen
                Dim p As Patent = _patents.Item(docId)
                downloadLst = New List(Of SBOGetPatentInfo.DownloadValue)

                ' Both lookups use Item, so p.FamId must be a key of _famRel and every listed
                ' entry a key of _memRel, or KeyNotFoundException is thrown.
                For Each fam As Int64 In _famRel.Item(p.FamId)
                    For Each m As Int64 In _memRel.Item(fam)
                        If _patents.ContainsKey(m) Then

                            'patent bevindt zich al in dictionary --> nog enkel opvullen
                            Dim params2 As New List(Of Patent.InfoPar)
                            ' Only kinds the held member lacks are requested. Example: params Bib,
                            ' Prio and Title with Bib already loaded gives a request for Prio and
                            ' Title.
                            For Each i As Patent.InfoPar In params
                                If Not _patents.Item(m).ContainsInfo(i) Then
                                    params2.Add(i)
                                End If
                            Next

                            ' A member with nothing missing gets no request. Each request carries
                            ' False because the family is already walked here.
                            If params2.Count > 0 Then
                                'nog gegevens te downloaden
                                downloadLst.Add(New SBOGetPatentInfo.DownloadValue(m, params2, False))
                            End If

                        Else
                            'patent bevindt zich nog niet in dictionary --> volledig downloaden
                            downloadLst.Add(New SBOGetPatentInfo.DownloadValue(m, params, False))

                        End If
                    Next
                Next

                ' Called even when every member is complete and the list is empty.
                downloadedFam = patdwn.Download(downloadLst, _famRel, _memRel)

                AddToPatentList(downloadedFam)
            Else
                'patent --> enkel download van vereiste gegevens, indien nog niet aanwezig

                Dim p As Patent = _patents.Item(docId)
                Dim params2 As New List(Of Patent.InfoPar)
                For Each i As Patent.InfoPar In params
                    If Not p.ContainsInfo(i) Then
                        params2.Add(i)
                    End If
                Next

                ' The service is not called when everything asked for is already held. wholeFamily
                ' is always False on this branch, so the request carries False.
                If params2.Count > 0 Then
                    'er zijn nog gegevens te downloaden

                    Dim dwn As New SBOGetPatentInfo.DownloadValue(docId, params2, wholeFamily)
                    Dim dwnLst As Dictionary(Of Int64, Patent) = patdwn.Download(dwn, _famRel, _memRel)
                    AddToPatentList(dwnLst)

                End If
            End If

        Else
            'patent staat nog niet in de dictionary
            Dim dwn As New SBOGetPatentInfo.DownloadValue(docId, params, wholeFamily)
            Dim dwnLst As Dictionary(Of Int64, Patent) = patdwn.Download(dwn, _famRel, _memRel)
            AddToPatentList(dwnLst)

        End If

        ' Throws KeyNotFoundException if docId was neither held nor returned by the download.
        Return _patents(docId)

    End Function

    ''' <summary>
    ''' New ids are added as returned. For an id already held, the existing Patent object stays in
    ''' place, so references handed out earlier remain current, and it only gains the kinds it
    ''' lacks.
    ''' </summary>
    Private Sub AddToPatentList(ByVal lst As Dictionary(Of Int64, Patent))
        For Each i As Int64 In lst.Keys
            If Not _patents.ContainsKey(i) Then
                _patents.Add(i, lst.Item(i))
            Else
                _patents.Item(i).AddMissingInfos(lst.Item(i))
            End If
        Next
    End Sub

    Public Function GetFamily(ByVal docId As Int64, ByVal params As List(Of Patent.InfoPar)) As Dictionary(Of Int64, Patent)
        Dim listId As New List(Of Int64)
        listId.Add(docId)

        Return GetFamily(listId, params)
    End Function

    ''' <summary>
    ''' Collects all requests and calls the service once. The result is keyed by member DocId and
    ''' holds the cached Patent objects themselves for every held member of the families of docIds.
    ''' An empty docIds gives an empty result.
    ''' </summary>
    Public Function GetFamily(ByVal docIds As List(Of Int64), ByVal params As List(Of Patent.InfoPar)) As Dictionary(Of Int64, Patent)

        'onderzoek of een deel van de info zich al in dictionary bevindt
        ' --> geheugenfamilie met kortste weg laden maar verder voorzien
        Dim patdwn As New SBOGetPatentInfo()
        Dim downloadLst As New List(Of SBOGetPatentInfo.DownloadValue)
        For Each docId As Int64 In docIds
            ' A held id walks its family and requests per member only what is missing, with False.
            ' An unknown id is requested with all params and True.
            If _patents.ContainsKey(docId) Then
                'patent bevindt zich reeds in de dictionary

                'reeds aanwezige geheugenfamilies verbeteren met kortste weg
                Dim p As Patent = _patents.Item(docId)
                ' Same KeyNotFoundException rule as in GetPatent.
                For Each fam As Int64 In _famRel.Item(p.FamId)
                    For Each m As Int64 In _memRel.Item(fam)
                        If _patents.ContainsKey(m) Then

                            'patent bevindt zich al in dictionary --> nog enkel opvullen
                            Dim params2 As New List(Of Patent.InfoPar)
                            For Each i As Patent.InfoPar In params
                                If Not _patents.Item(m).ContainsInfo(i) Then
                                    params2.Add(i)
                                End If
                            Next

                            If params2.Count > 0 Then
                                'nog gegevens te downloaden
                                downloadLst.Add(New SBOGetPatentInfo.DownloadValue(m, params2, False))
                            End If

                        Else
                            'patent bevindt zich nog niet in dictionary --> volledig downloaden
                            downloadLst.Add(New SBOGetPatentInfo.DownloadValue(m, params, False))

                        End If
                    Next
                Next

            Else
                'patent bevindt zich nog niet in de dictionary --> volledig downloaden
                downloadLst.Add(New SBOGetPatentInfo.DownloadValue(docId, params, True))

            End If
        Next

        Dim dwnLst As Dictionary(Of Int64, Patent) = patdwn.Download(downloadLst, _famRel, _memRel)
        AddToPatentList(dwnLst)

        Dim result As New Dictionary(Of Int64, Patent)

        For Each d As Int64 In docIds
            ' This step checks every key first, so an id still missing after the download is
            ' skipped instead of throwing.
            If _patents.ContainsKey(d) AndAlso _famRel.ContainsKey(_patents(d).FamId) Then
                For Each f As Int64 In _famRel.Item(_patents.Item(d).FamId)
                    If _memRel.ContainsKey(f) Then
                        For Each m As Int64 In _memRel.Item(f)
                            ' A member reached from several docIds, or from a repeated id, is
                            ' added only once.
                            If _patents.ContainsKey(m) AndAlso Not result.ContainsKey(m) Then
                                result.Add(m, _patents(m))
                            End If
                        Next
                    End If
                Next
            End If
        Next
        Return result

    End Function

End Class
