' Shows patent families in FamilyViewCtrl1, lets the user mark documents in them, and on OK raises
' senddocids with the chosen ids and closes. Most handlers wrap the control in a new
' SelectedDocuments object and act through it. SetEndVisibility then redraws according to
' m_manuel, the show-all toggle. The filter dialog feeds m_docid_lst and m_representative through
' its sendDocIds event, and FilterAnalysis and btnSelAll read them. The set-to-top, patent-number,
' space-key and context-menu paths set IsSelected on Document objects directly.
#Region "Imports"

Imports System.Collections.Generic
Imports LngSelect
Imports System.Windows.Forms
Imports INavOptions

#End Region

Public Class FormView


#Region "Variables and Eventhandler Definitions and Declarations"

    ''' <summary>
    ''' Raised only from btnOk_click, and only after GetSelectedDocIds returned something other than
    ''' Nothing.
    ''' </summary>
    Public Event senddocids(ByVal lst() As Integer)

    ''' <summary>
    ''' Replaced wholesale by GetDocidsFromSearch. It stays empty until the filter dialog sends ids,
    ''' so FilterAnalysis and btnSelAll see an empty list before that.
    ''' </summary>
    Dim m_docid_lst As New List(Of Long)
    ''' <summary>
    ''' Filled alongside m_docid_lst from the same event and passed with it to SortByDocIds.
    ''' </summary>
    Dim m_representative As New List(Of Long)
    ''' <summary>
    ''' True is manual mode, with the button captioned with text 7057. btnShowAll flips it and
    ''' SetEndVisibility branches on it.
    ''' </summary>
    Dim m_manuel As Boolean = True
    ''' <summary>
    ''' Created lazily on the first family-member click and kept. Being WithEvents, its sendDocIds
    ''' event reaches GetDocidsFromSearch once the field holds an instance.
    ''' </summary>
    Dim WithEvents m_frmfilter As FormFilter
    ''' <summary>
    ''' Kept between clicks and rebuilt only when Nothing or disposed.
    ''' </summary>
    Dim WithEvents m_SetTopTop As SetToTopForm
    Dim WithEvents m_PatNoSel As PatNoSelectForm


#End Region

    Public Sub New()
        InitializeComponent()
        LoadKindOfDocuments.LoadKdDes()
    End Sub

#Region "widget events"

    Private Sub GetDocidsFromSearch(ByVal lst As List(Of Long), ByVal lng As List(Of Long)) Handles m_frmfilter.sendDocIds
        ' Stores the sender's list references themselves, so later changes the sender makes to
        ' these lists show up here.
        m_docid_lst = lst
        m_representative = lng
    End Sub

    Private Sub FormView_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Initial representatives come from the global Glob.DocIdsLst rather than from any filter
        ' result.
        Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)

        Text = LocalisationDb.GetLng(2844)
        btnShowAll.Text = LocalisationDb.GetLng(7057)
        AllPatentsOfPatentFamily.Text = LocalisationDb.GetLng(7052)
        ttFamMembers.SetToolTip(btnFamMem, LocalisationDb.GetLng(7055))
        seldoc.SetRepresentative(Glob.DocIdsLst)
        BringToFront()

    End Sub

    Private Sub btnClearAll_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        ' Nothing is cleared unless the user answers Yes.
        If Common.Dialogs.SipDialog.Show(LocalisationDb.GetLng(7074), "", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)

            seldoc.ClearAll()
            Release(seldoc)
            SetEndVisibility(seldoc)
        End If
    End Sub

    Private Sub Release(ByVal sd As SelectedDocuments)
    End Sub


    Private Sub btnFamMem_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFamMem.Click


        Dim cFilter As New LoadKindOfDocuments(FamilyViewCtrl1)

        ' InitComponents must leave m_frmfilter set. Otherwise the ShowDialog call below throws a
        ' NullReferenceException.
        If m_frmfilter Is Nothing Then
            cFilter.InitComponents(m_frmfilter)
        End If
        m_frmfilter.ShowDialog()
        ' Only an OK result re-sorts the view. Cancelling keeps the current arrangement, although
        ' the id lists may already have been replaced by the event.
        If m_frmfilter.DialogResult = DialogResult.OK Then

            FilterAnalysis()
            If m_docid_lst.Count = 0 Then
            End If


        End If
        BringToFront()

    End Sub


    'OK Button is clicked
    Private Sub btnOk_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)
        Dim aryint() As Integer = Nothing

        aryint = seldoc.GetSelectedDocIds

        ' With nothing selected the user gets message 623, the form stays open and no event is
        ' raised.
        If aryint Is Nothing Then
            MsgBox(LocalisationDb.GetLng(623))
            Exit Sub
        End If

        DialogResult = DialogResult.OK

        ' Subscribers receive the ids before Close runs.
        RaiseEvent senddocids(aryint)

        Close()


    End Sub
#End Region

#Region "functions"

    Private Sub FilterAnalysis()

        Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)

        ' Both lists go to the wrapper together; the documents are ordered by the filter's ids and
        ' representatives.
        seldoc.SortByDocIds(m_docid_lst, m_representative)

        SetEndVisibility(seldoc)

    End Sub


    ''' <summary>
    ''' In show-all mode visibility is set to True and then False before OpenFamily; manual mode
    ''' only opens families. Either way the control is invalidated so the change is painted.
    ''' </summary>
    Private Sub SetEndVisibility(ByVal sd As SelectedDocuments)
        If m_manuel = False Then
            sd.SetVisible(True)
            sd.SetVisible(False)
            sd.OpenFamily()
        Else
            sd.OpenFamily()
        End If

        FamilyViewCtrl1.Invalidate()

    End Sub

#End Region


    Private Sub btnShowAll_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowAll.Click


        Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)

        ' Each click flips the mode and passes the new value to SetVisible. For example, the first
        ' click sets False and shows caption 2561, and the second restores True and caption 7057.
        ' LngId is cleared before Text is assigned in both branches.
        If m_manuel = True Then
            m_manuel = False
            seldoc.SetVisible(m_manuel)
            btnShowAll.LngId = Nothing
            btnShowAll.Text = LocalisationDb.GetLng(2561)
        Else
            m_manuel = True
            seldoc.SetVisible(m_manuel)
            btnShowAll.LngId = Nothing
            btnShowAll.Text = LocalisationDb.GetLng(7057)
        End If

        FamilyViewCtrl1.Invalidate()
    End Sub

    Private Sub btnReset_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click


        Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)
        Dim mngr As New FamVwMngr

        ' Clears every selection, restores the representatives, then reapplies the current
        ' visibility mode.
        seldoc.ClearAll()
        seldoc.SetRepraes()
        SetEndVisibility(seldoc)
    End Sub

    Private Sub btnCancel_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub FamilyViewCtrl1_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FamilyViewCtrl1.KeyDown
        ' Space marks every document of each family whose Hover flag is set; families not under
        ' the pointer are left as they are.
        If e.KeyCode = Keys.Space Then
            For Each fam As Family In FamilyViewCtrl1.Families
                If fam.Hover Then

                    For Each member As Member In fam.Members
                        For Each doc As Document In member.Documents
                            doc.IsSelected = True
                        Next
                    Next
                End If
            Next

        End If

    End Sub

    Private Sub FamilyViewCtrl1_mouseclick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FamilyViewCtrl1.MouseClick

        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' Uses the screen-based MousePosition rather than e.Location because the
            ' ContextMenuStrip.Show overload used here takes screen coordinates.
            cmsSelectAllOfFamily.Show(MousePosition.X, MousePosition.Y)

        End If
    End Sub

    ''' <summary>
    ''' Same selection as the space key, reached from the context menu.
    ''' </summary>
    Private Sub AllPatentsOfPatentFamily_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllPatentsOfPatentFamily.Click
        For Each fam As Family In FamilyViewCtrl1.Families
            If fam.Hover Then

                For Each member As Member In fam.Members
                    For Each doc As Document In member.Documents
                        doc.IsSelected = True
                    Next
                Next
            End If
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog is rebuilt when it is Nothing or disposed, so it is always bound to
        ' FamilyViewCtrl1.
        If m_SetTopTop Is Nothing Then
            m_SetTopTop = New SetToTopForm(FamilyViewCtrl1)
        End If

        If m_SetTopTop.IsDisposed Then
            m_SetTopTop = New SetToTopForm(FamilyViewCtrl1)
        End If

        If m_SetTopTop.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim lst As New List(Of String)
            ' Each list item is turned into a string of the form country code, a space, then a
            ' kind label; SetToTop_Select splits on that space.
            For Each i In m_SetTopTop.lstTop.Items
                lst.Add(CType(i, String))
            Next

            SetToTop_Select(lst, m_SetTopTop.chkSelectAll.Checked)

        End If
    End Sub
    ''' <summary>
    ''' Clears all selections, then applies each entry in order. Kind label 2839 maps to type 0,
    ''' 2841 to type 2 and 2842 to type 1; any other label keeps -100 and the entry is ignored.
    ''' </summary>
    Private Sub SetToTop_Select(ByVal lst As List(Of String), ByVal isSelectAll As Boolean)

        'deselect doc
        For Each f As Family In FamilyViewCtrl1.Families
            For Each m As Member In f.Members
                For Each d As Document In m.Documents
                    d.IsSelected = False
                Next
            Next
            f.IsSelected = False
        Next

        Dim lststd As List(Of SIPConst.FkdMat) = New List(Of SIPConst.FkdMat)
        lststd = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
        ' Sorted with FkdMatCcComparer before matching, though the matching loops scan the whole
        ' list either way.
        lststd.Sort(New SIPConst.FkdMatCcComparer())

        Dim lstFamilies As List(Of Long) = New List(Of Long)
        For Each entryCr As String In lst
            ' The entry must contain a space: IndexOf returns -1 otherwise and Substring(0, -1)
            ' throws. For example, "EP label" gives cc "EP" and kindcode "label".
            Dim cc As String = entryCr.Substring(0, entryCr.IndexOf(" ", 0))
            Dim kindcode As String = entryCr.Substring(entryCr.IndexOf(" ", 0) + 1, entryCr.Length - (entryCr.IndexOf(" ", 0) + 1))
            Dim colTypeId As Long = -100
            If kindcode = LocalisationDb.GetLng(2839) Then
                colTypeId = 0
            End If
            If kindcode = LocalisationDb.GetLng(2841) Then
                colTypeId = 2
            End If
            If kindcode = LocalisationDb.GetLng(2842) Then
                colTypeId = 1
            End If
            If colTypeId >= 0 Then
                For Each f As Family In FamilyViewCtrl1.Families
                    ' Without select-all, a family is handled by at most one entry. lstFamilies
                    ' records families where something was selected, so if a family got a DE
                    ' document from the first entry, a later US entry skips it.
                    If isSelectAll Then
                        SetToTopSelectAll(lststd, cc, colTypeId, f)
                    Else
                        Dim SetFlag As Boolean = False
                        If lstFamilies.Contains(f.FamId) = False Then
                            For Each d As Document In f.AllDocs
                                ' A cc equal to text 2843 means any country. A document matches
                                ' when its Cc and Kd pair appears in the table with this type;
                                ' Continue For then skips the country-specific test.
                                If cc = LocalisationDb.GetLng(2843) Then  ' Kind number ,All
                                    For Each filterentry As SIPConst.FkdMat In lststd
                                        If filterentry.Cc = d.Cc And filterentry.Kd = d.Kd AndAlso filterentry.Type = colTypeId Then
                                            If colTypeId = 0 Then
                                                ' For type 0, kinds A3, A4, A5, D1 and D2 are never
                                                ' selected even when the table lists them; ToUpper
                                                ' makes the test case-insensitive.
                                                If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" _
                                                    And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
                                                    d.IsSelected = True
                                                    SetFlag = True
                                                End If
                                            Else
                                                d.IsSelected = True
                                                SetFlag = True
                                            End If
                                        End If
                                    Next
                                    Continue For
                                End If
                                If cc = d.Cc Then
                                    For Each filterentry As SIPConst.FkdMat In lststd
                                        If filterentry.Cc = d.Cc And filterentry.Kd = d.Kd AndAlso filterentry.Type = colTypeId Then
                                            If colTypeId = 0 Then
                                                If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" _
                                                    And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
                                                    d.IsSelected = True
                                                    SetFlag = True
                                                End If
                                            Else
                                                d.IsSelected = True
                                                SetFlag = True
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' SetFlag is set only when at least one document was selected, so a family
                        ' with no match stays eligible for later entries.
                        If SetFlag Then
                            lstFamilies.Add(f.FamId)
                        End If
                    End If

                Next
            End If

        Next

        FamilyViewCtrl1.Invalidate()

    End Sub

    ''' <summary>
    ''' Same matching as the non-select-all branch but without the once-per-family rule. It is
    ''' called for every family and every entry, so selections add up.
    ''' </summary>
    Private Sub SetToTopSelectAll(ByVal fkDlst As List(Of SIPConst.FkdMat), ByVal cc As String, ByVal typeId As Integer, ByVal f As Family)


        For Each d As Document In f.AllDocs
            If cc = LocalisationDb.GetLng(2843) Then  ' Kind number ,All
                For Each filterentry As SIPConst.FkdMat In fkDlst
                    If filterentry.Cc = d.CC And filterentry.Kd = d.Kd AndAlso filterentry.Type = typeId Then
                        If typeId = 0 Then
                            If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" _
                                And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
                                d.IsSelected = True
                            End If
                        Else
                            d.IsSelected = True
                        End If
                    End If
                Next
                Continue For
            End If
            If cc = d.CC Then
                For Each filterentry As SIPConst.FkdMat In fkDlst
                    If filterentry.Cc = d.CC And filterentry.Kd = d.Kd AndAlso filterentry.Type = typeId Then
                        If typeId = 0 Then
                            If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" _
                                And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
                                d.IsSelected = True
                            End If
                        Else
                            d.IsSelected = True
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub cmdPatNoSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPatNoSelect.Click
        ' Same lazy create-or-rebuild rule as the set-to-top dialog.
        If m_PatNoSel Is Nothing Then
            m_PatNoSel = New PatNoSelectForm
        End If

        If m_PatNoSel.IsDisposed Then
            m_PatNoSel = New PatNoSelectForm
        End If

        m_PatNoSel.ShowDialog()

        If m_PatNoSel.DialogResult = Windows.Forms.DialogResult.OK Then

            DoPatNoSelection(m_PatNoSel.txtPatNo.Text)

        End If
    End Sub

    ''' <summary>
    ''' Parses the typed text into patent numbers, clears all selections, then selects each document
    ''' whose country and number match exactly and whose kind contains the parsed kind. For example,
    ''' kind "B" matches "B1" and "B2".
    ''' </summary>
    Private Sub DoPatNoSelection(ByVal patNos As String)

        Dim arr As ArrayList

        arr = PatentNumberParser.GetPatNoList(patNos)

        For Each f As Family In FamilyViewCtrl1.Families
            For Each m As Member In f.Members
                For Each d As Document In m.Documents
                    d.IsSelected = False
                Next
            Next
            f.IsSelected = False
        Next

        Dim p As PatentNumberParser.typePatNo
        For Each patEntry In arr
            p = CType(patEntry, PatentNumberParser.typePatNo)

            For Each f As Family In FamilyViewCtrl1.Families
                For Each d As Document In f.AllDocs
                    If d.CC = p.cc And d.DocNo = p.docNo And d.Kd.Contains(p.kd) Then
                        d.IsSelected = True
                    End If
                Next
            Next
        Next
        FamilyViewCtrl1.Invalidate()

    End Sub

    ''' <summary>
    ''' Selects according to m_docid_lst, which is still empty if the filter dialog never sent ids,
    ''' then redraws in the current mode.
    ''' </summary>
    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click

        Dim seldoc As New SelectedDocuments(FamilyViewCtrl1)
        seldoc.SelectAll(m_docid_lst)
        SetEndVisibility(seldoc)

    End Sub
  
End Class
