' Builds kind-code filter data from the documents that a FamilyViewCtrl holds in its families.
' LoadKdDes must run first: it fills the shared m_kdDes list, and every other method loops over
' that list, so a call before it throws a NullReferenceException. InitComponents creates a
' FormFilter and fills its list of all documents through AddRows and CCFilter. CCFilter gathers
' the DocIds for each kind-code descriptor into a dictionary that is stored on the form. AllGetKoD
' and GetKoD return the DocIds whose country and kind code match a descriptor of a given type.
Imports INavOptions.SIPConst

Public Class LoadKindOfDocuments

    ''' <summary>
    ''' The control whose Families every lookup in this class walks through.
    ''' </summary>
    Private m_fmlycntrl As FamilyViewCtrl
    ''' <summary>
    ''' Shared, so LoadKdDes fills it once for all instances.
    ''' </summary>
    Public Shared m_kdDes As Generic.List(Of typeKdDes)
    Structure typeKdDes
        Dim cc As String
        Dim kd As String
        Dim txt As String
        Dim type As Integer
    End Structure

    Sub New(ByVal cntrl As FamilyViewCtrl)
        m_fmlycntrl = cntrl
    End Sub

    ''' <summary>
    ''' Initializes the components. 
    ''' </summary>
    ''' <param name="frmSearch">Selected formsearch</param>
    Public Sub InitComponents(ByRef frmSearch As FormFilter)

        Dim alldocIds As New Generic.List(Of Long)

        ' A new FormFilter replaces whatever the caller passed in and reaches the caller through
        ' ByRef.
        frmSearch = New FormFilter()
        frmSearch.lstAllDcmnts.Columns.Add("clmCC", "CC")
        frmSearch.lstAllDcmnts.Columns.Add("clmCode", "Kd")
        frmSearch.lstAllDcmnts.Columns.Add("clmKDBeschreibung", LngSelect.LocalisationDb.GetLng(7061))
        frmSearch.lstSlctDcmnts.Columns.Add("clmCC", "CC")
        frmSearch.lstSlctDcmnts.Columns.Add("clmCode", "Kd")
        frmSearch.lstSlctDcmnts.Columns.Add("clmKDBeschreibung", LngSelect.LocalisationDb.GetLng(7061))

        Call AddRows(frmSearch)

    End Sub

    ''' <summary>
    ''' Fills the components with rows
    ''' </summary>
    Private Sub AddRows(ByVal frmSearch As FormFilter)

        Dim dbid As New Generic.List(Of typeKdDes)
        Dim dic As New Generic.Dictionary(Of Long, Generic.List(Of Long))

        ' Descriptors are visited in the order LoadKdDes sorted them, so dictionary keys and row
        ' numbers follow that order.
        For Each des In m_kdDes
            CCFilter(frmSearch, des, dic)
        Next

        frmSearch.m_docid_dic = dic


    End Sub

    ''' <summary>
    ''' filter all document, which are displayed right now
    ''' </summary>
    ''' <param name="frmSearch">Current selected FormFilter</param>
    ''' <param name="dic">Dictionary with documents</param>
    Private Sub CCFilter(ByVal frmSearch As FormFilter, ByVal des As typeKdDes, ByVal dic As Generic.Dictionary(Of Long, Generic.List(Of Long)))
        Dim lastcc As String = ""
        ' The key is the dictionary size at entry. Example: descriptor A matches 2 documents and
        ' gets key 0; B matches none and adds nothing; C matches 1 and gets key 1.
        Dim cntr As String = dic.Count
        Dim cntr_cc As String = ""
        Dim t_cc As String = ""
        For Each fmly As Family In m_fmlycntrl.Families
            For Each mem In fmly.Members
                For Each doc In mem.Documents
                    If doc.Kd = des.kd And doc.CC = des.cc Then
                        t_cc = doc.CC
                        cntr_cc = doc.Kd
                        If dic.ContainsKey(cntr) Then
                            dic.Item(cntr).Add(doc.DocId)
                        Else
                            dic.Add(cntr, New Generic.List(Of Long))
                            dic.Item(cntr).Add(doc.DocId)
                        End If

                    End If
                Next
            Next

        Next
        ' A row is added only when at least one document matched, and its first cell is the same
        ' key used in the dictionary.
        If Not t_cc.Equals("") And Not cntr_cc.Equals("") Then frmSearch.lstAllDcmnts.Rows.Add(cntr, t_cc, cntr_cc, des.txt)


    End Sub

    ''' <summary>
    ''' Returns one DocId per document in every family, including hidden ones and any repeats.
    ''' </summary>
    Private Function AddDocid()

        Dim dbids As New Generic.List(Of Long)
        For Each fmly As Family In m_fmlycntrl.Families
            For Each mem In fmly.Members
                For Each doc In mem.Documents
                    dbids.Add(doc.DocId)
                Next
            Next
        Next

        Return dbids

    End Function
    Public Sub AllGetKoD(ByVal kdNr As Integer, ByRef docIds As Generic.List(Of Long))

        Dim arrDate As New Generic.List(Of Date)
        Dim mnDate As Date = Date.MaxValue
        Dim mnDateDcmnt As String = ""
        Dim contains As Boolean = False

        ' Results are appended to the caller's list without clearing it.
        For Each des In m_kdDes
            For Each fmly As Family In m_fmlycntrl.Families
                For Each mem In fmly.Members
                    For Each doc In mem.Documents
                        If kdNr = des.type And doc.Kd = des.kd And doc.CC = des.cc Then
                            docIds.Add(doc.DocId)
                            contains = True
                        End If
                    Next
                Next
            Next
        Next

        ' The localized message appears only when no document matched any descriptor of that type.
        If ((contains = False)) Then
            Common.Dialogs.SipDialog.Show(LngSelect.LocalisationDb.GetLng(7078), "", MessageBoxButtons.OK)
        End If


    End Sub
    Public Shared Sub LoadKdDes()

        Dim ccs As New Generic.List(Of String)
        Dim kdDe As New typeKdDes

        Dim kdDes As New Generic.List(Of typeKdDes)

        Dim kdMat As Generic.List(Of FkdMat) = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
        ' The sort reorders the list returned by FkdMatList in place.
        kdMat.Sort(New FkdMatCcComparer())

        For Each row In kdMat
            kdDe.cc = row.Cc
            kdDe.kd = row.Kd
            kdDe.txt = row.txt
            kdDe.type = row.Type
            ' typeKdDes is a structure, so Add stores a copy, and reusing kdDe in the next pass
            ' leaves earlier entries unchanged.
            kdDes.Add(kdDe)
        Next

        m_kdDes = kdDes

    End Sub

    Public Sub GetKoD(ByVal kdNr As Integer, ByRef docIds As Generic.List(Of Long), ByVal ccs As Generic.List(Of String))

        Dim arrDate As New Generic.List(Of Date)
        Dim mnDate As Date = Date.MaxValue
        Dim mnDateDcmnt As String = ""
        Dim contains As Boolean = False

        ' Unlike AllGetKoD, this method clears the list first and shows no message when nothing
        ' matches.
        docIds.Clear()

        For Each des In m_kdDes
            ' A document is added once for each time its country code appears in ccs.
            For Each cc In ccs
                For Each fmly As Family In m_fmlycntrl.Families
                    For Each mem In fmly.Members
                        For Each doc In mem.Documents
                            If kdNr = des.type And doc.Kd = des.kd And doc.CC = des.cc And cc = doc.CC Then
                                docIds.Add(doc.DocId)
                            End If
                        Next
                    Next
                Next
            Next
        Next
    End Sub


End Class
