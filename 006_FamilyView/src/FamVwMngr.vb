' Downloads family data for the document ids in Glob.DocIdsLst, groups the returned patents into
' families, members and documents, and shows them in a modal FormView. GetDocIds must call
' Download before SetRepraes, because SetRepraes reads the families that Download places on the
' view control. The families are then sorted with FamilyComparerDocId. The form passes the chosen
' ids through its senddocids event, and the dialog result decides whether those ids are returned.
Imports IxsaLix.SipTypeConverter
Imports LngSelect

Public Class FamVwMngr

#Region " Functionality "

    Dim WithEvents frmVw As New FormView

#Region "getChemfields"

    ''' <summary>
    ''' Set only by the senddocids handler, so it stays Nothing if the form never raises that event,
    ''' even when the dialog ends with OK.
    ''' </summary>
    Dim m_docIds() As Integer

    Private Sub GetDocIds(ByVal lst() As Integer) Handles frmVw.senddocids
        m_docIds = lst
    End Sub

    Public Function GetDocIds() As Integer()
        Download()
        SetRepraes()

        frmVw.FamilyViewCtrl1.Families.Sort(New Comparison.FamilyComparerDocId)

        frmVw.ShowDialog()

        If frmVw.DialogResult = Windows.Forms.DialogResult.OK Then
            GetDocIds = m_docIds
        Else
            Return Nothing
        End If

        Return m_docIds
    End Function

#End Region

    Private Sub Download()

        frmVw.FamilyViewCtrl1.Families = DownloadFamilies()

    End Sub

    Private Function DownloadFamilies() As List(Of Family)

        Dim retFam As New List(Of Family)
        Dim lstFamIDs As New List(Of Long)

        Dim CRpatData As Dictionary(Of Long, VelneZa.Patent)

        'Define infopars
        Dim infds As New List(Of VelneZa.Patent.InfoPar)
        infds.Add(VelneZa.Patent.InfoPar.Bib)
        infds.Add(VelneZa.Patent.InfoPar.Title)
        infds.Add(VelneZa.Patent.InfoPar.DocRel)

        ' Fill docidlist
        Dim lstDocId As New List(Of Long)
        ' Each Integer id is widened to Long for the GetFamily call.
        For Each docid As Integer In Glob.DocIdsLst
            lstDocId.Add(docid)
        Next

        ' Download the patent list
        CRpatData = VelneZa.PatentList.Default.GetFamily(lstDocId, infds)

        Dim Fam As Family
        Dim Mem As Member
        Dim rp As VelneZa.Patent
        Dim retFamily As Family
        Dim retMember As Member
        Dim newDoc As Document

        ' Cycle thru list of patents
        For Each rp In CRpatData.Values
            Fam = Nothing

            ' Draw Family into the list
            If lstFamIDs.Contains(rp.FamId) Then ' family already existing
                ' Check all existing families for id
                For Each retFamily In retFam
                    If retFamily.FamId = rp.FamId Then ' family found
                        Fam = retFamily
                        Exit For
                    End If
                Next
            Else ' Create a new family
                Fam = New Family(rp.FamId)
                retFam.Add(Fam)
                lstFamIDs.Add(rp.FamId)
            End If

            ' Draw Member into the list
            Mem = Nothing
            ' MemIds plays the same role per family, tracking which members are already in
            ' Members.
            If Fam.MemIds.Contains(rp.MemId) Then
                ' Check all existing members for id
                For Each retMember In Fam.Members
                    If retMember.MemId = rp.MemId Then ' member found
                        Mem = retMember
                        Exit For
                    End If
                Next
            Else ' Create a new member
                Mem = New Member(rp.MemId)
                Fam.MemIds.Add(rp.MemId)
                Fam.Members.Add(Mem)
            End If

            ' Draw documents
            If Not Mem.DocIds.Contains(rp.DocId) Then
                newDoc = New Document(rp.DocId, rp.DocRelData.Cc, rp.DocRelData.DocNo, rp.DocRelData.Kd)
                newDoc.Filed = rp.BibliographicData.Filed
                newDoc.Published = rp.BibliographicData.PubDat
                For Each tt As VelneZa.Patent.Title.TitleValue In rp.TitleData.Titles
                    newDoc.Title.Add(tt.Title)
                    ' ShortTitle keeps the first 50 characters: a 72-character title is cut to
                    ' characters 0 to 49, while a 50-character title is kept whole.
                    If tt.Title.Length > 50 Then
                        newDoc.ShortTitle.Add(tt.Title.Substring(0, 50))
                    Else
                        newDoc.ShortTitle.Add(tt.Title)
                    End If
                Next
                Mem.Documents.Add(newDoc)
            End If
        Next

        Return retFam

    End Function

#End Region

    ''' <summary>
    ''' Gives each family whose RepraesentDocId is still 0 the id of one of its documents that is
    ''' also in Glob.DocIdsLst. The outer loop follows the order of that list and skips families
    ''' already set, so the earliest matching id wins. A family with no listed document keeps 0.
    ''' </summary>
    Public Sub SetRepraes()
        For Each dId As Integer In Glob.DocIdsLst
            For Each fam As Family In frmVw.FamilyViewCtrl1.Families
                If fam.RepraesentDocId = 0 Then
                    For Each mem As Member In fam.Members
                        For Each doc As Document In mem.Documents
                            If dId = doc.DocId Then
                                fam.RepraesentDocId = doc.DocId
                            End If
                        Next
                    Next
                End If
            Next
        Next

    End Sub
End Class
