' Lets the user mark documents inside the patent families shown in FamilyViewCtrl1, and on OK
' raises senddocids with the chosen ids. Most buttons wrap the same control in a new
' SelectedDocuments object, change selection or visibility through it, then call SetEndVisibility
' to open families and repaint. Other paths set Document.IsSelected directly: the Space key and
' context menu act on the hovered family, the selection assistant matches country and publication
' type, and the patent number dialog matches parsed numbers. The filter dialog stores ids in
' m_docid_lst and m_representative through its sendDocIds event, and filterAnalysis and Select All
' later read them.
Imports INavOptions.SIPConst
Imports INavOptions
Partial Public Class ExportSubDialog_FamilySelectionForm
    ''' <summary>
    ''' Raised only by btnOk_click, and only when GetSelectedDocIds returns an array rather than
    ''' Nothing.
    ''' </summary>
    Public Event senddocids(lst() As Integer)


    ''' <summary>
    ''' Document ids from the filter dialog's sendDocIds event. The handler replaces the list
    ''' instead of filling it, so it stays empty until the filter has reported.
    ''' </summary>
    Private m_docid_lst As New List(Of Long)
    ''' <summary>
    ''' Representative ids delivered together with m_docid_lst and passed beside it to SortByDocIds.
    ''' </summary>
    Private m_representative As New List(Of Long)
    ''' <summary>
    ''' Built on the first family member filter click through LoadKindOfDocuments.InitComponents,
    ''' then the same instance is shown again on later clicks.
    ''' </summary>
    Private WithEvents m_frmfilter As FormFilter
    ''' <summary>
    ''' Created on first use and again whenever the previous instance has been disposed.
    ''' </summary>
    Private WithEvents m_SetTopTop As SetToTopForm
    ''' <summary>
    ''' Created on first use and again whenever the previous instance has been disposed.
    ''' </summary>
    Private WithEvents m_PatNoSel As PatNoSelectForm
    ''' <summary>
    ''' Starts True and is flipped by btnShowAll_click. SetEndVisibility reads it to decide whether
    ''' to reset visibility before opening families.
    ''' </summary>
    Private m_manuel As Boolean = True
    ''' <summary>
    ''' One tooltip component shared by all buttons; Translate assigns its texts.
    ''' </summary>
    Private _ttip As New ToolTip

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TopPanel.VerticalScroll.Visible = True
        ' Runs on each construction, before the Load handler that fills the family view.
        LoadKindOfDocuments.LoadKdDes()
    End Sub

    ''' <summary>
    ''' Sets every caption and tooltip from the LngSelect string resources. Load calls it, and the
    ''' Show All caption it sets is later switched by btnShowAll_click.
    ''' </summary>
    Public Sub Translate()
        Me.Text = LngSelect.My.Resources.strings.selectFamilyMembers
        btnClearAll.Text = LngSelect.My.Resources.strings.clearAll
        btnReset.Text = LngSelect.My.Resources.strings.reset
        btnSelAll.Text = LngSelect.My.Resources.strings.selectAll
        btnShowAll.Text = LngSelect.My.Resources.strings.showAll
        btnSelectionAssistant.Text = LngSelect.My.Resources.strings.selectionAssistant
        cmdPatNoSelect.Text = LngSelect.My.Resources.strings.patentNumber & " " & LngSelect.My.Resources.strings.selection
        btnFamMem.Text = LngSelect.My.Resources.strings.famMember
        btnOK.Text = LngSelect.My.Resources.strings.ok
        btnCancel.Text = LngSelect.My.Resources.strings.cancel
        lblSelection.Text = LngSelect.My.Resources.strings.selection
        AllPatentsOfPatentFamily.Text = LngSelect.My.Resources.strings.selectAll
        _ttip.SetToolTip(btnClearAll, LngSelect.My.Resources.strings.clearAll)
        _ttip.SetToolTip(btnReset, LngSelect.My.Resources.strings.reset)
        _ttip.SetToolTip(btnSelAll, LngSelect.My.Resources.strings.selectAll)
        _ttip.SetToolTip(btnShowAll, LngSelect.My.Resources.strings.showAll)
        _ttip.SetToolTip(btnSelectionAssistant, LngSelect.My.Resources.strings.selectionAssistant)
        _ttip.SetToolTip(cmdPatNoSelect, LngSelect.My.Resources.strings.patentNumber & " " & LngSelect.My.Resources.strings.selection)
        _ttip.SetToolTip(btnFamMem, LngSelect.My.Resources.strings.filterTheFamilyMembers)
    End Sub

    ''' <summary>
    ''' Stores the list references as they are passed. The event has to arrive while the filter
    ''' dialog is open, because btnFamMem_click calls filterAnalysis right after ShowDialog returns.
    ''' </summary>
    Private Sub GetDocidsFromSearch(ByVal lst As List(Of Long), ByVal lng As List(Of Long)) Handles m_frmfilter.sendDocIds
        m_docid_lst = lst
        m_representative = lng
    End Sub

    ''' <summary>
    ''' Captions are translated first. Then the representatives from Glob.DocIdsLst are marked and
    ''' the view height is fitted to the client area.
    ''' </summary>
    Private Sub FormView_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim selDoc As New SelectedDocuments(FamilyViewCtrl1)
        Translate()

        selDoc.SetRepresentative(Glob.DocIdsLst)
        AdaptFamViewheight()
        BringToFront()
    End Sub

    Private Sub btnClearAll_click(sender As System.Object, e As System.EventArgs) Handles btnClearAll.Click
        Dim idx As Integer
        ' MsgBox returns a MsgBoxResult, held here as an Integer. Anything other than Yes leaves
        ' the selection untouched.
        idx = MsgBox(LngSelect.My.Resources.strings.doYouWantToRemoveAllSelection, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Application.ProductName)
        If idx = MsgBoxResult.Yes Then
            Dim selDoc As New SelectedDocuments(FamilyViewCtrl1)
            selDoc.ClearAll()

            Release(selDoc)
            ' Opens families and repaints, so the cleared state shows immediately.
            SetEndVisibility(selDoc)
        End If
    End Sub

    Private Sub Release(sd As SelectedDocuments)


    End Sub

    ''' <summary>
    ''' Opens the filter dialog modally. Only on OK are the ids it reported used to re-sort the
    ''' view.
    ''' </summary>
    Private Sub btnFamMem_click(sender As Object, e As System.EventArgs) Handles btnFamMem.Click
        Dim ldK As New LoadKindOfDocuments(FamilyViewCtrl1)
        If m_frmfilter Is Nothing = True Then
            ldK.InitComponents(m_frmfilter)
        End If
        Me.m_frmfilter.ShowDialog()
        If m_frmfilter.DialogResult = Windows.Forms.DialogResult.OK Then
            filterAnalysis()
            If m_docid_lst.Count <> 0 Then

            End If

        End If
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Collects the selected ids. With none selected it shows a message and returns, so the form
    ''' stays open and no event is raised.
    ''' </summary>
    Private Sub btnOk_click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        Dim lstSelectedIDs() As Integer = Nothing
        lstSelectedIDs = sd.GetSelectedDocIds()
        If lstSelectedIDs Is Nothing Then
            MsgBox(LngSelect.My.Resources.strings.pleaseSelectAPatent)
            Exit Sub
        End If
        ' DialogResult is set before the event is raised and the form is closed, so the caller
        ' reads OK once the dialog returns.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        RaiseEvent senddocids(lstSelectedIDs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Re-sorts the families by the filter's ids and representatives, then applies the same
    ''' visibility and repaint as the other buttons.
    ''' </summary>
    Private Sub filterAnalysis()
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        sd.SortByDocIds(m_docid_lst, m_representative)
        SetEndVisibility(sd)

    End Sub

    ''' <summary>
    ''' In show-all mode (m_manuel False), visibility is switched on and then off before the
    ''' families are opened. Otherwise the families are only opened. Every path ends with a repaint.
    ''' </summary>
    Private Sub SetEndVisibility(sd As SelectedDocuments)
        If m_manuel = False Then
            sd.SetVisible(True)
            sd.SetVisible(False)
            sd.OpenFamily()
        Else
            sd.OpenFamily()
        End If
        FamilyViewCtrl1.Invalidate()

    End Sub

    ''' <summary>
    ''' Toggles m_manuel and passes the new value to SetVisible. True to False sets the caption to
    ''' showAll, and False to True sets it to showSelected.
    ''' </summary>
    Private Sub btnShowAll_click(sender As Object, e As System.EventArgs) Handles btnShowAll.Click
        Dim sd As SelectedDocuments = New SelectedDocuments(FamilyViewCtrl1)
        If m_manuel = True Then
            m_manuel = False
            sd.SetVisible(m_manuel)
            btnShowAll.Text = LngSelect.My.Resources.strings.showAll
        Else
            m_manuel = True
            sd.SetVisible(m_manuel)
            btnShowAll.Text = LngSelect.My.Resources.strings.showSelected
        End If
        FamilyViewCtrl1.Invalidate()
    End Sub

    ''' <summary>
    ''' Clears every selection, marks the representatives again through SetRepraes, then opens and
    ''' repaints like the other buttons.
    ''' </summary>
    Private Sub btnReset_click(sender As Object, e As System.EventArgs) Handles btnReset.Click
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        Dim fvm As New FamVwMngr
        sd.ClearAll()
        sd.SetRepraes()
        SetEndVisibility(sd)
    End Sub

    Private Sub btnCancel_click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Space marks every document of each member in every family whose Hover flag is set. The
    ''' family's own IsSelected is not changed.
    ''' </summary>
    Private Sub FamilyViewCtrl1_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FamilyViewCtrl1.KeyDown
        If e.KeyCode = Keys.Space Then
            For Each f As Family In FamilyViewCtrl1.Families
                If f.Hover = True Then
                    For Each mb As Member In f.Members
                        For Each doc As Document In mb.Documents
                            doc.IsSelected = True
                        Next
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' A right click opens the context menu at the screen mouse position. Its item reruns the
    ''' hover-based selection.
    ''' </summary>
    Private Sub FamilyViewCtrl1_mouseclick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FamilyViewCtrl1.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            cmsSelectAllOfFamily.Show(MousePosition.X, MousePosition.Y)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the Space key, which depends on the family still being flagged as hovered when
    ''' the menu item is clicked.
    ''' </summary>
    Private Sub AllPatentsOfPatentFamily_click(sender As System.Object, e As System.EventArgs) Handles AllPatentsOfPatentFamily.Click
        For Each f As Family In FamilyViewCtrl1.Families
            If f.Hover = True Then
                For Each mb As Member In f.Members
                    For Each doc As Document In mb.Documents
                        doc.IsSelected = True
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the selection assistant. On OK its list items and its select-all checkbox drive
    ''' SetToTop_Select.
    ''' </summary>
    Private Sub btnSelectionAssistant_Click(sender As Object, e As System.EventArgs) Handles btnSelectionAssistant.Click
        If m_SetTopTop Is Nothing = True Then
            m_SetTopTop = New SetToTopForm(Me.FamilyViewCtrl1)

        End If
        If m_SetTopTop.IsDisposed = True Then
            m_SetTopTop = New SetToTopForm(Me.FamilyViewCtrl1)
        End If
        If m_SetTopTop.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim lst As New List(Of String)
            For Each i As Object In m_SetTopTop.lstTop.Items
                ' Each list item is converted from Object to String. Items are expected in the
                ' form country code, one space, then a publication type caption.
                lst.Add(i)
            Next
            SetToTop_Select(lst, m_SetTopTop.chkSelectAll.Checked)
        End If
    End Sub

    ''' <summary>
    ''' First clears the selection of every document and family, so only matches from this run stay
    ''' selected. Each item is split at its first space; for example "DE " plus the grant caption
    ''' gives cc "DE" and typeId 2. An item with no space makes Substring throw.
    ''' </summary>
    Private Sub SetToTop_Select(lst As List(Of String), ByVal isSelectAll As Boolean)
        For Each f As Family In FamilyViewCtrl1.Families
            For Each mb As Member In f.Members
                For Each d As Document In mb.Documents
                    d.IsSelected = False
                Next
            Next
            f.IsSelected = False

        Next
        ' Reference table of country and kind code pairs with their type, sorted by country code
        ' before matching.
        Dim fkdLst As New List(Of FkdMat)
        fkdLst = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
        fkdLst.Sort(New FkdMatCcComparer())
        ' Families that already got a document from an earlier item. In normal mode later items
        ' skip them, so the first matching item wins per family. With items DE grant then US
        ' grant, a family holding a DE grant gets only that; a family without one can still take
        ' its US grant.
        Dim famAlreadySelectedLst As New List(Of Long)
        For Each i As String In lst
            Dim cc As String = i.Substring(0, i.IndexOf(" ", 0))
            Dim doctype As String = i.Substring(i.IndexOf(" ", 0) + 1, i.Length - (i.IndexOf(" ", 0) + 1))
            ' Application maps to 0, utility model to 1 and grant to 2. A caption matching none of
            ' them keeps -100 and the item is ignored.
            Dim typeId As Long = -100
            If doctype = LngSelect.My.Resources.strings.publicationOfTheApplication Then
                typeId = 0
            End If
            If doctype = LngSelect.My.Resources.strings.publicationOfTheGrant Then
                typeId = 2

            End If
            If doctype = LngSelect.My.Resources.strings.publicationOfUtilityModel Then
                typeId = 1
            End If
            If typeId >= 0 Then
                For Each f As Family In FamilyViewCtrl1.Families
                    ' Select-all mode bypasses the already-selected family list, so each item
                    ' marks its matches in every family.
                    If isSelectAll = True Then
                        SetToTopSelectAll(fkdLst, cc, typeId, f)
                        Continue For
                    End If
                    Dim famIsSelected As Boolean = False
                    If famAlreadySelectedLst.Contains(f.FamId) = True Then
                        Continue For
                    End If
                    For Each d As Document In f.AllDocs
                        ' The "other" entry ignores the country and marks any document whose
                        ' country, kind code and type all appear together in the table. Continue
                        ' For then skips the country-specific check.
                        If cc = LngSelect.My.Resources.strings.other Then
                            For Each fkdIsm As FkdMat In fkdLst
                                If fkdIsm.Cc = d.CC And fkdIsm.Kd = d.Kd AndAlso fkdIsm.Type = typeId Then
                                    ' For the application type, the kind codes A3, A4, A5, D1 and
                                    ' D2 are never selected, whatever their case, even when the
                                    ' table lists them.
                                    If typeId = 0 Then
                                        If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
                                            d.IsSelected = True
                                            famIsSelected = True
                                        End If
                                    Else
                                        d.IsSelected = True
                                        famIsSelected = True
                                    End If
                                End If
                            Next
                            Continue For
                        End If
                        If cc = d.CC Then

                            For Each fkdIsm As FkdMat In fkdLst
                                If fkdIsm.Cc = d.CC And fkdIsm.Kd = d.Kd AndAlso fkdIsm.Type = typeId Then
                                    If typeId = 0 Then
                                        If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
                                            d.IsSelected = True
                                            famIsSelected = True
                                        End If
                                    Else
                                        d.IsSelected = True
                                        famIsSelected = True
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' Recorded only when at least one document matched, so a family with no match
                    ' stays open to later items.
                    If famIsSelected = True Then
                        famAlreadySelectedLst.Add(f.FamId)
                    End If
                Next
            End If
        Next
        ' Selection flags change the drawing, so the control is repainted once after all items.
        FamilyViewCtrl1.Invalidate()
    End Sub

    ''' <summary>
    ''' Applies the same country, kind and type rules as SetToTop_Select to one family, without
    ''' skipping families already matched.
    ''' </summary>
    Private Sub SetToTopSelectAll(fkDlst As List(Of FkdMat), cc As String, typeId As Integer, f As Family)
        For Each d As Document In f.AllDocs
            If cc = LngSelect.My.Resources.strings.other Then
                For Each fkdIsm As FkdMat In fkDlst
                    If fkdIsm.Cc = d.CC And fkdIsm.Kd = d.Kd AndAlso fkdIsm.Type = typeId Then
                        If typeId = 0 Then
                            If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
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
                For Each fkdIsm As FkdMat In fkDlst
                    If fkdIsm.Cc = d.CC And fkdIsm.Kd = d.Kd AndAlso fkdIsm.Type = typeId Then
                        If typeId = 0 Then
                            If d.Kd.ToUpper <> "A3" And d.Kd.ToUpper <> "A4" And d.Kd.ToUpper <> "A5" And d.Kd.ToUpper <> "D1" And d.Kd.ToUpper <> "D2" Then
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

    ''' <summary>
    ''' The patent number dialog is created on first use and again after disposal. On OK its text
    ''' box content is parsed and applied.
    ''' </summary>
    Private Sub cmdPatNoSelect_Click(sender As System.Object, e As System.EventArgs) Handles cmdPatNoSelect.Click
        If m_PatNoSel Is Nothing = True Then
            m_PatNoSel = New PatNoSelectForm
        End If
        If m_PatNoSel.IsDisposed = True Then
            m_PatNoSel = New PatNoSelectForm
        End If
        m_PatNoSel.ShowDialog()
        If m_PatNoSel.DialogResult = Windows.Forms.DialogResult.OK Then
            DoPatNoSelection(m_PatNoSel.txtPatNo.Text)
        End If
    End Sub

    ''' <summary>
    ''' Clears all selections, parses the text into entries, then selects each document whose
    ''' country and number are equal and whose kind code contains the parsed kind. For example, a
    ''' parsed kind "B" also matches "B1".
    ''' </summary>
    Private Sub DoPatNoSelection(patNos As String)
        Dim patLst As ArrayList = PatentNumberParser.GetPatNoList(patNos)
        For Each f As Family In FamilyViewCtrl1.Families
            For Each mb As Member In f.Members
                For Each d As Document In mb.Documents
                    d.IsSelected = False
                Next
            Next
            f.IsSelected = False
        Next

        For Each o As Object In patLst
            ' The ArrayList holds Object values. An element that is not a typePatNo throws on this
            ' conversion.
            Dim patNo As PatentNumberParser.typePatNo = o
            For Each f As Family In FamilyViewCtrl1.Families
                For Each d As Document In f.AllDocs
                    If d.CC = patNo.cc And d.DocNo = patNo.docNo And d.Kd.Contains(patNo.kd) Then
                        d.IsSelected = True
                    End If
                Next

            Next
        Next
        FamilyViewCtrl1.Invalidate()
    End Sub

    ''' <summary>
    ''' Passes the filter's ids. Before the filter dialog has reported, this list is empty.
    ''' </summary>
    Private Sub btnSelAll_Click(sender As Object, e As System.EventArgs) Handles btnSelAll.Click
        Dim sd As New SelectedDocuments(FamilyViewCtrl1)
        sd.SelectAll(m_docid_lst)
        SetEndVisibility(sd)
    End Sub

    Private Sub ExportSubDialog_FamilySelectionForm_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        AdaptFamViewheight()
    End Sub
    ''' <summary>
    ''' The panel gets the client height minus TableLayoutPanel3, and the family view is set to the
    ''' same height. Load and ResizeEnd both call it.
    ''' </summary>
    Private Sub AdaptFamViewheight()
        TopPanel.Height = ClientSize.Height - TableLayoutPanel3.Height
        FamilyViewCtrl1.Height = TopPanel.Height
    End Sub


End Class
