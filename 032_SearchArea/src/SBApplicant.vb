' Drives an applicant criterion inside a search form, in one of two modes: a free-text query with
' source check boxes, or a list of applicant keys picked through dialogs. The radio options route
' through HandleOptClick, which shows either the text box with its options panel or the key list,
' and enables only the matching picker button. btnAssNorm_Click fills the list from whichever
' dialog fits the checked option. MakeGlobXML and the shared CreateXml overloads turn the current
' state into search XML, and OpenSearch reads such XML back through GetAppNormList and
' GetAppListFromString. GetSearch builds ApplicantTextSearch or ApplicantSearch objects from the
' same state.
Imports ApplicantClass2
Imports VelneZa
Imports Common.Controls
Imports IxsaLix.Types
Imports System.Text
Imports SearchArea.Common



Public Class SBApplicant
    Inherits BaseSearchBlock

#Region "controls"
    ''' <summary>
    ''' All four picker buttons share btnAssNorm_Click, which picks its dialog by the checked radio
    ''' option, not by the button that raised the click.
    ''' </summary>
    Private WithEvents btnAssStd As SipSimpleButton
    Private WithEvents btnAssNonStd As SipSimpleButton
    Private WithEvents btnAssSipCls As SipSimpleButton
    Private WithEvents btnAssGrp As SipSimpleButton

    ''' <summary>
    ''' Each option's click handler calls HandleOptClick with a fixed code: 2 standard, 3
    ''' non-standard, 4 text, 5 SIP class, 6 group.
    ''' </summary>
    Private WithEvents optAssStd As RadioButton
    Private WithEvents optAssNonStd As RadioButton
    Private WithEvents optAssSipCls As RadioButton
    Private WithEvents optAssOrg As RadioButton
    Private WithEvents optAssGrp As RadioButton

    ''' <summary>
    ''' In text mode these boxes give the bit flags 1, 2 and 4 used by MakeGlobXML and GetSearch.
    ''' CreateControls starts chkStd as checked.
    ''' </summary>
    Private chkStd As New CheckBox
    Private chkNonStd As New CheckBox
    Private chkINPADOC As New CheckBox

    ''' <summary>
    ''' Each row's Key holds an applicant or company id, and its single column "appCol" holds the
    ''' display name.
    ''' </summary>
    Private appList As SipExtendedView
    Private txtAssOrg As SipFlatTextBox
    Private lblCount As Label
    Private pnlRight As Panel
    Private pnlOptions As Panel
    Private pnlOptSep As New Panel
#End Region

    ''' <summary>
    ''' Created on first read of FormSipCls and then kept for reuse.
    ''' </summary>
    Private meFormSipCls As ApplicantClass2.SelectSipStdDialog = Nothing

#Region "application forms"
    Private meFormApp As FormAssInvX = Nothing
    Private meFormAppOrg As FormAssInvX = Nothing

#End Region


    Public Sub New()
        MyBase.New(False)
    End Sub
    Private advanced As Boolean

    ''' <summary>
    ''' The title comes from localisation entry 120 and is the same whether the block is expanded or
    ''' collapsed. Professional or premium licences show the non-standard option and all three
    ''' source boxes. Only premium shows the SIP class option, and the group option is shown under
    ''' every licence.
    ''' </summary>
    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LngSelect.LocalisationDb.GetLng(120L)
        meTitleCollapsed = meTitleExpand

        Title = meTitleExpand
        meHelpLinkKey = "G_Lnk_Help_SBApplicant"

        If IxsaLix.LicenceInfo.IsProfessional Or IxsaLix.LicenceInfo.IsPremium Then
            chkINPADOC.Visible = True
            chkStd.Visible = True
            chkNonStd.Visible = True
            btnAssNonStd.Visible = True
            optAssNonStd.Visible = True
            EnablePremiumFunctions(IxsaLix.LicenceInfo.IsPremium)
        Else
            chkINPADOC.Visible = False
            chkStd.Visible = False
            chkNonStd.Visible = False
            btnAssNonStd.Visible = False
            optAssNonStd.Visible = False
            EnablePremiumFunctions(False)
        End If

    End Sub

    ''' <summary>
    ''' Only the SIP class pair follows the argument. The group pair is made visible whatever value
    ''' is passed.
    ''' </summary>
    Private Sub EnablePremiumFunctions(enabled As Boolean)
        btnAssSipCls.Visible = enabled
        optAssSipCls.Visible = enabled

        btnAssGrp.Visible = True
        optAssGrp.Visible = True
    End Sub


    ''' <summary>
    ''' Ignores inBigHeight so the expanded block is always 160 pixels high.
    ''' </summary>
    Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
        MyBase.SetSize(inSmallHeight, 160)
    End Sub

    Protected Overrides Sub CreateControls()

        ' The button and radio pairs sit 26 pixels apart (y = 4, 30, 56, 82). Each radio is 2
        ' pixels lower than its button so the two line up.
        btnAssStd = CType(MakeCtrl(New SipSimpleButton, "btnAssStd", New Size(125, 20), New Point(25, 4), 5024), SipSimpleButton)
        optAssStd = CType(MakeCtrl(New RadioButton, "optAssStd", New Size(25, 15), New Point(9, 6), 0), RadioButton)
        btnAssNonStd = CType(MakeCtrl(New SipSimpleButton, "btnAssNonStd", New Size(125, 20), New Point(25, 30), 5023), SipSimpleButton)
        optAssNonStd = CType(MakeCtrl(New RadioButton, "optAssNonStd", New Size(25, 15), New Point(9, 32), 0), RadioButton)
        btnAssSipCls = CType(MakeCtrl(New SipSimpleButton, "btnAssSipCls", New Size(125, 20), New Point(25, 56), 5021), SipSimpleButton)
        optAssSipCls = CType(MakeCtrl(New RadioButton, "optAssSipCls", New Size(25, 15), New Point(9, 58), 0), RadioButton)
        btnAssGrp = CType(MakeCtrl(New SipSimpleButton, "btnAssGrp", New Size(125, 20), New Point(25, 82), 5022), SipSimpleButton)
        optAssGrp = CType(MakeCtrl(New RadioButton, "optAssGrp", New Size(25, 15), New Point(9, 84), 0), RadioButton)
        optAssOrg = CType(MakeCtrl(New RadioButton, "optAssOrg", New Size(105, 22), New Point(9, 110), 1823), RadioButton)
        lblCount = CType(MakeCtrl(New Label, "lblCount", New Size(50, 12), New Point(75, 100), 0), Label)
        lblCount.TextAlign = ContentAlignment.TopRight
        lblCount.AutoSize = True
        lblCount.Visible = False


        ' The text box and the list get the same rectangle. Both are later docked to fill
        ' pnlRight, and HandleOptClick keeps only one of them visible.
        txtAssOrg = CType(MakeCtrl(New SipFlatTextBox, "txtAssOrg", New Size(450, 110), New Point(155, 4), 0), SipFlatTextBox)
        appList = CType(MakeCtrl(New SipExtendedView, "lstRes", New Size(450, 110), New Point(155, 4), 0), SipExtendedView)


        With appList
            ' Columns.Add returns the new index, so the single column is sized at once. Its name
            ' "appCol" is what GetIdListFromList reads.
            .Columns(.Columns.Add("appCol", "Applicant")).Width = appList.Width
            .ColumnHeadersVisible = False
            .ScrollBars = ScrollBars.Vertical
            .AllowUserToDeleteRows = True
            .RowHeight = 15
            .ResizeColumn = 0
            ' Text mode is the starting mode, and the optAssOrg_Click call at the end of this
            ' method applies its visibility.
            optAssOrg.Checked = True
            .Visible = False
            txtAssOrg.Visible = True
        End With

        pnlRight = CType(MakeCtrl(New Panel, "pnlRight", New Size(450, 128), New Point(155, 4), 0), Panel)
        pnlOptions = CType(MakeCtrl(New Panel, "pnlOptions", New Size(20, 20), New Point(0, 0), 0), Panel)


        ' WinForms docks children from the last added to the first. So pnlOptions takes the bottom
        ' edge, pnlOptSep sits above it as a 4-pixel gap, and the fill controls take the rest.
        appList.Dock = DockStyle.Fill
        txtAssOrg.Dock = DockStyle.Fill

        pnlOptions.Dock = DockStyle.Bottom
        ' The boxes are added INPADOC, non-standard, standard, so left docking lays them out left
        ' to right as standard, non-standard, INPADOC.
        chkStd.Dock = DockStyle.Left
        chkNonStd.Dock = DockStyle.Left
        chkINPADOC.Dock = DockStyle.Left
        pnlOptSep.Height = 4
        pnlOptSep.Dock = DockStyle.Bottom

        chkNonStd.Width = 114
        chkStd.Width = 114
        chkINPADOC.Text = "INPADOC"
        chkNonStd.Text = LngSelect.LocalisationDb.GetLng(5023)
        chkStd.Text = LngSelect.LocalisationDb.GetLng(5024)
        chkStd.Checked = True
        pnlOptions.Controls.Add(chkINPADOC)
        pnlOptions.Controls.Add(chkNonStd)
        pnlOptions.Controls.Add(chkStd)


        pnlRight.Controls.Add(appList)
        pnlRight.Controls.Add(txtAssOrg)
        pnlRight.Controls.Add(pnlOptSep)
        pnlRight.Controls.Add(pnlOptions)


        countTextDeEn = LngSelect.LocalisationDb.GetLng(1050) & ": "
        ' Calling the handler directly applies text mode's layout. Setting Checked in code raises
        ' CheckedChanged, not Click.
        optAssOrg_Click(Nothing, Nothing)

        ' Every change to the row collection, including Clear, refreshes the count label through
        ' List_Changed.
        AddHandler appList.RowsOrg.CollectionChanged, AddressOf List_Changed
    End Sub
    Private countTextDeEn As String = ""
    ''' <summary>
    ''' Sets the label text to the localised prefix and the row count, for example "&lt;entry
    ''' 1050&gt;: 3" for three rows. It then places the label to the left of the list, aligned with
    ''' the list's bottom edge.
    ''' </summary>
    Private Sub List_Changed(sender As Object, e As System.ComponentModel.CollectionChangeEventArgs)

        lblCount.Text = countTextDeEn & appList.Rows.Count.ToString
        lblCount.Left = appList.Left - lblCount.Width - lblCountSpace
        lblCount.Top = appList.Bottom - lblCount.Height
    End Sub

    ''' <summary>
    ''' The controls nested in pnlRight reach the block through that panel, not one by one.
    ''' </summary>
    Protected Overrides Sub AddControls()
        AddControl(btnAssStd)
        AddControl(optAssStd)
        AddControl(btnAssNonStd)
        AddControl(optAssNonStd)
        AddControl(btnAssSipCls)
        AddControl(optAssSipCls)
        AddControl(btnAssGrp)
        AddControl(optAssGrp)
        AddControl(optAssOrg)

        AddControl(pnlRight)

        AddControl(pnlRight)
        AddControl(lblCount)
    End Sub

    ''' <summary>
    ''' The right panel starts at x = 155, so subtracting 162 leaves a 7-pixel right margin. For
    ''' example, a block 700 pixels wide gives a panel 538 pixels wide.
    ''' </summary>
    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        If pnlRight IsNot Nothing Then pnlRight.Width = Me.Width - 162
    End Sub

#Region "Foreign Form for Applicant"


    Private ReadOnly Property FormSipCls As ApplicantClass2.SelectSipStdDialog
        Get
            If meFormSipCls Is Nothing Then
                meFormSipCls = New ApplicantClass2.SelectSipStdDialog
            End If
            Return meFormSipCls

        End Get
    End Property

    ''' <summary>
    ''' Copies the current rows into tDict so the dialog opens with the present selection. Only one
    ''' option is checked at a time, so at most one dialog opens. On OK the rows are replaced by the
    ''' returned list, and on cancel they stay as they were.
    ''' </summary>
    Private Sub btnAssNorm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssStd.Click, btnAssSipCls.Click, btnAssNonStd.Click, btnAssGrp.Click
        Dim tmpKeyName As KeyNameType
        Dim tmpList As New List(Of KeyNameType)
        Dim rowobj(0) As Object
        Dim aRow As Object
        Dim res As Boolean

        Dim tDict = New List(Of KeyNameType)


        res = False
        For Each aRow In Me.appList.Rows
            tmpKeyName = New KeyNameType
            ' aRow is typed Object, so cells, value and key are resolved late-bound at run time.
            tmpKeyName.Name = aRow.cells(0).value.ToString
            tmpKeyName.Id = aRow.key
            tDict.Add(tmpKeyName)
        Next

        If optAssGrp.Checked Then
            ' The group dialog is opened for the current user's id.
            Dim frm As New SelectUserAssGroupDialog(CInt(MeGlob.Glob.User.Id))
            frm.SetList(tDict)
            frm.IsFromSearch(True)

            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                res = True
                tmpList = frm.GetList()
            End If
            frm.Dispose()
        End If
        If optAssNonStd.Checked Or optAssStd.Checked Then
            Dim tType As FormAssInvX.WindowType

            ' Standard maps to WindowType.app and non-standard to WindowType.apporg.
            If optAssStd.Checked Then
                tType = FormAssInvX.WindowType.app
            Else
                tType = FormAssInvX.WindowType.apporg
            End If

            Dim frm As New FormAssInvX(tType)
            frm.SetList(tDict)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then


                tmpList = frm.GetList
                res = True
            End If
            frm.Dispose()
        End If

        If optAssSipCls.Checked Then
            Dim frm As New ApplicantClass2.SelectSipStdDialog
            frm.SetListAuid(tDict)

            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' A SIP standard result goes through SipStd.MigrateInstant before display.
                ' Otherwise the block switches to non-standard mode and shows the dialog's
                ' original list.
                If frm.IsSipStd Then
                    tmpList = frm.GetList
                    Dim aSipStd As New VelneZa.SipStd
                    tmpList = aSipStd.MigrateInstant(tmpList)
                Else
                    optAssNonStd.Checked = True
                    ' This switch clears the rows, which is harmless because the list is rebuilt
                    ' from tmpList below.
                    optAssNonStd_Click(Nothing, Nothing)

                    tmpList = frm.GetListOriginal

                End If

                res = True
            Else
                res = False
            End If
            frm.Dispose()
        End If

        If res Then

            ' Rows are replaced as a whole, so entries removed in the dialog disappear here too.
            Me.appList.Rows.Clear()
            For Each tmpKeyName In tmpList
                rowobj(0) = tmpKeyName.Name
                appList.Rows.Add(tmpKeyName.Id, rowobj)
            Next
        End If
    End Sub


    ''' <summary>
    ''' An exception from HandleOptClick is reported and shown in a message box instead of leaving
    ''' the event handler.
    ''' </summary>
    Private Sub optAssStd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssStd.Click
        Try
            HandleOptClick(2)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub optAssNonStd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssNonStd.Click
        Try
            HandleOptClick(3)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub optAssOrg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssOrg.Click
        Try
            HandleOptClick(4)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub optAssSipCls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssSipCls.Click
        Try
            HandleOptClick(5)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub optAssGrp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAssGrp.Click
        Try
            HandleOptClick(6)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Example: for t = 5 the rows are cleared and the list is shown, only btnAssSipCls is enabled,
    ''' and the text box and options panel are hidden. Moving between any list modes therefore
    ''' discards the current selection, while t = 4 keeps the rows but hides them.
    ''' </summary>
    Private Sub HandleOptClick(ByVal t As Integer)

        If t = 2 Or t = 3 Or t = 5 Or t = 6 Then
            Me.appList.Rows.Clear()
            appList.Visible = True
        Else
            appList.Visible = False
        End If
        btnAssStd.Enabled = t = 2
        btnAssNonStd.Enabled = t = 3
        btnAssSipCls.Enabled = t = 5
        btnAssGrp.Enabled = t = 6
        txtAssOrg.Visible = t = 4
        pnlOptions.Visible = t = 4
        pnlOptSep.Visible = t = 4

    End Sub
#End Region

    ''' <summary>
    ''' In text mode the check boxes become a bit mask. For example, standard plus INPADOC gives 1 +
    ''' 4 = 5, which makes CreateXml write an "ass" and an "assinp" element.
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(prs As Parse, pos As Integer, makeShort As Boolean)
        If optAssOrg.Checked Then

            Dim iTxtSrchType As Integer = 0
            If optAssGrp.Checked Or chkStd.Checked Then iTxtSrchType += 1
            If chkNonStd.Checked Then iTxtSrchType += 2
            If chkINPADOC.Checked Then iTxtSrchType += 4

            CreateXml(prs, txtAssOrg.Text, iTxtSrchType, IncludeWholeFamNum, makeShort)

        Else
            ' In list mode the checked option is mapped to its AppSearchType code. That code
            ' becomes the "type" attribute and selects the element name in the list overload of
            ' CreateXml.
            Dim t As Long = 0
            If optAssStd.Checked Then
                t = AppSearchType.norm
            ElseIf optAssNonStd.Checked Then
                t = AppSearchType.nonstd
            ElseIf optAssSipCls.Checked Then
                t = AppSearchType.sipcls2
            ElseIf optAssGrp.Checked Then
                t = AppSearchType.usergrp
            End If


            ' The same rows are written twice: as ids only ("12,34") and as id#name pairs
            ' ("12#Acme##34#Beta##").
            CreateXml(prs, CInt(t), GetAppIdList(False, makeShort), GetAppIdList(True, makeShort), IncludeWholeFamNum, makeShort)

        End If

    End Sub

    ''' <summary>
    ''' Builds a standalone condition document with a "Cnd" root from plain values. Type 3 (text)
    ''' goes to the text overload, and every other type goes to the list overload.
    ''' </summary>
    Public Shared Function CreateXml(type As Integer, asslst As String, assnamelst As String, asstxt As String, txtSrchType As Long, withfam As Boolean) As String


        Dim prs As New Parse
        prs.CreateXmlEty("Cnd")
        If type = AppSearchType.text Then
            CreateXml(prs, asstxt, txtSrchType, withfam, False)
        Else
            CreateXml(prs, type, asslst, assnamelst, withfam, False)
        End If
        Return prs.GetSource

    End Function


    ''' <summary>
    ''' Opens an "ass" bracket whose type attribute is "3", the text code. Each set bit in
    ''' txtSrchType adds one element for the same text: 1 gives "ass", 2 gives "assorg" and 4 gives
    ''' "assinp".
    ''' </summary>
    Protected Shared Sub CreateXml(prs As Parse, asstxt As String, txtSrchType As Long, withfam As Boolean, makeShort As Boolean)

        prs.xmlSrch.AddBrk(0, "ass")
        Dim nde As Xml.XmlNode
        nde = prs.xmlSrch.actNde
        Dim attr As Xml.XmlAttribute
        attr = nde.OwnerDocument.CreateAttribute("type")
        nde.Attributes.Append(attr)
        attr.Value = "3"

        ' In short form, text over 100 characters is cut to its first token from GetShortText and
        ' written only under "ass", whatever the flags say.
        If makeShort And asstxt.Length > 100 Then
            prs.CreateAssInvXml(GetShortText(asstxt), "ass")
        Else

            If (txtSrchType And 1) = 1 Then
                prs.CreateAssInvXml(asstxt, "ass")
            End If
            If (txtSrchType And 2) = 2 Then
                prs.CreateAssInvXml(asstxt, "assorg")
            End If
            If (txtSrchType And 4) = 4 Then
                prs.CreateAssInvXml(asstxt, "assinp")
            End If
        End If

        Dim wholeFamAttr As Xml.XmlAttribute
        wholeFamAttr = prs.xmlSrch.xDoc.CreateAttribute("wholefam")
        wholeFamAttr.Value = CStr(IIf(withfam, "1", "0"))
        ' The wholefam attribute goes to the node found by following FirstChild four levels down
        ' from the document, so it depends on the document having that fixed nesting.
        prs.xmlSrch.xDoc.FirstChild.FirstChild.FirstChild.FirstChild.Attributes.Append(wholeFamAttr)
        prs.xmlSrch.CloseBrk()


    End Sub

    ''' <summary>
    ''' Writes one "in" column whose element name follows the type: asslstorg for nonstd, sipass for
    ''' sipcls, uagl for usergrp and sipass2 for sipcls2. Any other type, text included, falls back
    ''' to asslst. The id list, the name list and the family flag are stored as attributes on that
    ''' column.
    ''' </summary>
    Protected Shared Sub CreateXml(prs As Parse, type As Integer, asslst As String, assnamelst As String, withfam As Boolean, makeShort As Boolean)

        prs.xmlSrch.AddBrk(0, "ass")
        Dim nde As Xml.XmlNode
        nde = prs.xmlSrch.actNde
        Dim attr As Xml.XmlAttribute
        attr = nde.OwnerDocument.CreateAttribute("type")
        nde.Attributes.Append(attr)
        Dim el As String = "asslst"

        attr.Value = type.ToString
        If type = AppSearchType.nonstd Then
            el = "asslstorg"
        End If
        If type = AppSearchType.sipcls Then
            el = "sipass"
        End If
        If type = AppSearchType.usergrp Then
            el = "uagl"
        End If
        If type = AppSearchType.sipcls2 Then
            el = "sipass2"
        End If

        prs.xmlSrch.AddCol(el, 0, xmlSearch.compareType.xsIn)
        prs.xmlSrch.AddMoreAttribute("asslst", asslst)
        prs.xmlSrch.AddMoreAttribute("assnamelst", assnamelst)
        prs.xmlSrch.AddMoreAttribute("wholefam", CStr(IIf(withfam, "1", "0")))
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()

    End Sub

    ''' <summary>
    ''' Calls GetNextPos twice, the second search starting where the first stopped, and returns the
    ''' text between the two positions. If the first search returns -1 the result is empty. If the
    ''' second returns -1 the token runs to the end of the text. Any exception is reported and gives
    ''' an empty string.
    ''' </summary>
    Public Shared Function GetShortText(ByRef inText As String) As String
        Dim SearchCharsArr() As Char = {"(", ")", ":", ";", ".", ",", "!", " ", vbTab, vbLf, vbCr}

        Dim startPos As Integer = 0
        Dim endpos As Integer = 0
        Dim retText As String
        Try
            startPos = Common.Tools.Text.GetNextPos(inText, SearchCharsArr, 0, False, Common.Tools.Text.SearchDirection.Forward)
            If startPos = -1 Then
                retText = ""
            Else
                endpos = Common.Tools.Text.GetNextPos(inText, SearchCharsArr, startPos, True, Common.Tools.Text.SearchDirection.Forward)
                If endpos = -1 Then
                    endpos = inText.Length
                End If

                retText = inText.Substring(startPos, endpos - startPos)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retText = ""
        End Try
        Return retText
    End Function

    ''' <summary>
    ''' Passes straight through to GetIdListFromList.
    ''' </summary>
    Private Function GetAppIdList(inWithName As Boolean, makeShort As Boolean) As String


        Dim retList As String = ""

        retList = GetIdListFromList(inWithName, makeShort)

        Return retList


    End Function

    ''' <summary>
    ''' Produces the same two formats as GetIdListFromList, taking its entries from a dictionary
    ''' instead of the list rows.
    ''' </summary>
    Private Function GetSipAss(ByVal assDict As Dictionary(Of Long, String), ByVal inWithName As Boolean, makeShort As Boolean) As String
        Dim sRetList As String = ""

        Dim sb As New StringBuilder
        For Each kvp As KeyValuePair(Of Long, String) In assDict
            If inWithName Then
                ' Names are entity-converted first, and any '#' left is written as "&$35;" so the
                ' "#" and "##" separators stay unambiguous. GetAppListFromString turns it back.
                ' For example, id 12 with name "A#B" gives "12#A&$35;B##".
                sb.Append(kvp.Key.ToString & "#" & Common.Data.XML.EntityConverter.Convert(kvp.Value.ToString).Replace("#", "&$35;") & "##")
            Else
                sb.Append("," & kvp.Key.ToString)
            End If
        Next
        sRetList = sb.ToString
        ' Trimming removes the leading comma of the id-only form, so ",12,34" becomes "12,34". The
        ' "##" ending of the named form is kept.
        sRetList = sRetList.Trim(CChar(" "), CChar(","))

        Return sRetList
    End Function

    ''' <summary>
    ''' With makeShort, only the first row is written.
    ''' </summary>
    Private Function GetIdListFromList(inWithName As Boolean, makeShort As Boolean) As String
        'key can be an application-auid or a company-auid.

        Dim sRetList As String = ""

        Dim sb As New StringBuilder
        For Each tmpKey As SipViewRow In appList.Rows
            If inWithName Then
                sb.Append(tmpKey.Key.ToString & "#" & Common.Data.XML.EntityConverter.Convert(tmpKey.Cells("appCol").Value.ToString).Replace("#", "&$35;") & "##")
            Else
                sb.Append("," & tmpKey.Key.ToString)
            End If
            If makeShort Then Exit For
        Next
        sRetList = sb.ToString
        sRetList = sRetList.Trim(CChar(" "), CChar(","))

        Return sRetList
    End Function


    ''' <summary>
    ''' The Boolean result of OpenSearch is not used.
    ''' </summary>
    Protected Overrides Sub OpenGlobal(xDoc As Xml.XmlDocument, isSearchTest As Boolean)

        OpenSearch(xDoc, isSearchTest)


    End Sub

    ''' <summary>
    ''' Reads the type from the root's "type" attribute and the family flag from its first child. If
    ''' "wholefam" is missing, IncludeWholeFam keeps its current value. A type with no branch below
    ''' throws InvalidOperationException.
    ''' </summary>
    Private Function OpenSearch(ByVal xDoc As Xml.XmlDocument, isSearchTest As Boolean) As Boolean
        Dim rObj(0) As Object

        Dim lst As List(Of KeyNameType) = Nothing
        Dim nde As Xml.XmlNode
        nde = xDoc.FirstChild
        Dim typ As AppSearchType = CType(CLng(nde.Attributes.GetNamedItem("type").Value), AppSearchType)


        If nde.FirstChild.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If nde.FirstChild.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                IncludeWholeFam = True
            Else
                IncludeWholeFam = False
            End If
        End If

        If typ = AppSearchType.norm Then
            ' isSearchTest is passed as makeShort, so in a search test only the first entry is
            ' parsed.
            lst = GetAppNormList(xDoc.InnerXml, isSearchTest)
            ' The handler runs first because it clears the rows and sets visibility. Setting
            ' Checked afterwards does not raise Click again.
            optAssStd_Click(Nothing, Nothing)
            optAssStd.Checked = True
        ElseIf typ = AppSearchType.nonstd Then
            lst = GetAppNormList(xDoc.InnerXml, isSearchTest)
            optAssNonStd_Click(Nothing, Nothing)
            optAssNonStd.Checked = True
        ElseIf typ = AppSearchType.sipcls Then
            lst = GetAppNormList(xDoc.InnerXml, isSearchTest)
            optAssSipCls_Click(Nothing, Nothing)
            optAssSipCls.Checked = True

            ' Old SIP class lists are converted with SipStd.Migrate, and any failure is rethrown
            ' wrapped with a message naming SIP CLS 2.
            Try
                Dim aSipStd As New VelneZa.SipStd
                lst = aSipStd.Migrate(lst)
                typ = AppSearchType.sipcls2
            Catch ex As Exception
                Throw New Exception("Error while Migrating to SIP CLS 2", ex)
            End Try


        ElseIf typ = AppSearchType.sipcls2 Then
            lst = GetAppNormList(xDoc.InnerXml, isSearchTest)
            optAssSipCls_Click(Nothing, Nothing)
            optAssSipCls.Checked = True

        ElseIf typ = AppSearchType.usergrp Then
            lst = GetAppNormList(xDoc.InnerXml, isSearchTest)
            optAssGrp_Click(Nothing, Nothing)
            optAssGrp.Checked = True
        ElseIf typ = AppSearchType.text Then

            Dim ass As String = ""
            Dim node2 As Xml.XmlNode

            ' Each child's "val" attribute sets its matching source box. Boxes are only ever set
            ' here, so one already checked stays checked. The query text is rebuilt from the
            ' root's first child.
            For Each node2 In nde.ChildNodes
                Dim tempAss As String = CreateTextFromNode(nde.FirstChild)
                If tempAss.Length > 0 Then
                    ass = tempAss.Replace("_", "?")
                End If
                If node2.Attributes("val").Value = "ass" Then
                    chkStd.Checked = True
                ElseIf node2.Attributes("val").Value = "assorg" Then
                    chkNonStd.Checked = True
                ElseIf node2.Attributes("val").Value = "assinp" Then
                    chkINPADOC.Checked = True
                End If
            Next
            txtAssOrg.Text = ass
            optAssOrg_Click(Nothing, Nothing)
            optAssOrg.Checked = True
        Else
            Throw New InvalidOperationException("Unknown applicant search type: " & typ.ToString)
        End If

        ' Rows are added only in list modes and after the mode switch above has cleared the list.
        ' A search test adds just the first entry.
        If lst IsNot Nothing Then

            If optAssStd.Checked OrElse optAssNonStd.Checked OrElse optAssSipCls.Checked OrElse optAssGrp.Checked Then

                Dim tKeyName As KeyNameType

                For Each tKeyName In lst
                    rObj(0) = tKeyName.Name
                    appList.Rows.Add(tKeyName.Id, rObj)
                    If isSearchTest Then Exit For
                Next
            End If
        End If
    End Function


    ''' <summary>
    ''' Switches the mode for the given type and appends the entries. A type with no branch here,
    ''' such as sipcls2, leaves the current mode and its rows as they are and appends to them.
    ''' </summary>
    Public Sub InitList(ByVal appLst As Dictionary(Of Integer, String), ByVal type As AppSearchType)
        If type = AppSearchType.norm Then
            optAssStd_Click(Nothing, Nothing)
            optAssStd.Checked = True
        ElseIf type = AppSearchType.nonstd Then
            optAssNonStd_Click(Nothing, Nothing)
            optAssNonStd.Checked = True
        ElseIf type = AppSearchType.sipcls Then
            optAssSipCls_Click(Nothing, Nothing)
            optAssSipCls.Checked = True
        ElseIf type = AppSearchType.text Then
            optAssOrg_Click(Nothing, Nothing)
            optAssOrg.Checked = True
        ElseIf type = AppSearchType.usergrp Then
            optAssGrp_Click(Nothing, Nothing)
            optAssGrp.Checked = True
        End If

        If appLst IsNot Nothing Then
            For Each tmp As KeyValuePair(Of Integer, String) In appLst
                Me.appList.Rows.Add(tmp.Key, New Object() {tmp.Value})
            Next
        End If
    End Sub


    ''' <summary>
    ''' Flattens nested brk, val and op nodes into query text. For example, a brk holding val "a_b",
    ''' op "OR" and val "c" is built as " (a?b OR c ) " and tidied to "(a?b OR c)". The double-space
    ''' replace runs once, so it only merges pairs.
    ''' </summary>
    Public Shared Function CreateTextFromNode(ByRef inNode As Xml.XmlNode) As String
        Dim text As New StringBuilder
        AddTextFromNode(inNode, text)
        Return text.ToString().Trim().Replace("( ", "(").Replace(" )", ")").Replace("  ", " ")
    End Function
    ''' <summary>
    ''' Child elements with any other name are skipped, together with everything below them.
    ''' </summary>
    Private Shared Sub AddTextFromNode(ByRef inNode As Xml.XmlNode, ByRef outText As StringBuilder)
        Dim childNode As Xml.XmlNode
        For Each childNode In inNode.ChildNodes
            If childNode.Name.ToLower.Trim.Equals("brk") Then
                outText.Append(" (")
                AddTextFromNode(childNode, outText)
                outText.Append(") ")
            ElseIf childNode.Name.ToLower.Trim.Equals("val") Or childNode.Name.ToLower.Trim.Equals("op") Then
                outText.Append(childNode.Attributes("val").Value.Replace("_", "?") & " ")
            End If

        Next
    End Sub


    ''' <remarks>currently only normal lists can be returned.</remarks>
    Private Function GetAppNormList(inCond As String, makeShort As Boolean) As List(Of IxsaLix.Types.KeyNameType)

        ' Reparses the condition string and reads "assnamelst" from the root's first child. If
        ' that attribute is missing, GetNamedItem returns Nothing and reading its Value throws.
        Dim retLst As New List(Of KeyNameType)

        Dim sList As String

        Dim xDoc As New Xml.XmlDocument
        xDoc.LoadXml(inCond)
        Dim nde As Xml.XmlNode
        nde = xDoc.FirstChild

        sList = nde.FirstChild.Attributes.GetNamedItem("assnamelst").Value
        retLst = GetAppListFromString(sList, makeShort)

        Return retLst

    End Function

    ''' <summary>
    ''' Parses "id#name##" entries. For example, "12#Acme##34###" gives id 12 with name "Acme", then
    ''' id 34 with an empty name. The next search starts at the end of the string and finds nothing,
    ''' which ends the loop. Null or empty input returns Nothing instead of an empty list.
    ''' </summary>
    Private Function GetAppListFromString(inStr As String, makeShort As Boolean) As List(Of KeyNameType)
        Dim tmpKey As KeyNameType
        Dim retLst As New List(Of KeyNameType)
        Dim startPos As Integer = 0
        Dim endPos As Integer = 0
        Dim tempAppAuid As Long
        Dim tempAppName As String = ""
        If inStr IsNot Nothing AndAlso inStr.Length <> 0 Then
            While startPos > -1
                Try
                    startPos = inStr.IndexOf("#", endPos)

                    If startPos = -1 Then Exit While
                    ' If the id text is not numeric, CLng throws. The error is reported and the
                    ' entries read so far are returned.
                    tempAppAuid = CLng(inStr.Substring(endPos, startPos - endPos))
                    endPos = inStr.IndexOf("##", startPos)

                    If endPos = -1 Then Exit While

                    ' An empty name is stored as "12###", so the "##" search matches at the same
                    ' '#' that ends the id; the end marker starts one further on.
                    If startPos = endPos Then
                        endPos += 1
                        tempAppName = ""
                    Else
                        startPos += 1
                        tempAppName = inStr.Substring(startPos, endPos - startPos).Replace("&$35;", "#")

                    End If
                    endPos += 2
                    tmpKey = New KeyNameType
                    tmpKey.Id = tempAppAuid
                    tmpKey.Name = tempAppName
                    retLst.Add(tmpKey)
                    If makeShort Then Exit While

                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    ' The read position has not moved past the entry: reading stops here.
                    Exit While
                End Try
            End While
        Else
            retLst = Nothing
        End If


        Return retLst

    End Function

    ''' <summary>
    ''' Text mode needs non-empty text and at least one source box. It then trial-parses the text as
    ''' a boolean query, and any exception from CreateSrchXml marks the block as invalid. List mode
    ''' needs at least one row.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()

        If optAssOrg.Checked Then
            If txtAssOrg.Text.Trim.Length = 0 Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2338))
            Else
                If chkStd.Checked = False And chkNonStd.Checked = False And chkINPADOC.Checked = False Then
                    Throw New Exception("At least one check box must be checked")
                End If
                Dim lParse As New Parse
                Dim errStr As String
                lParse.isAss = True
                errStr = ""

                lParse.CreateXmlEty("Cnd")
                lParse.CreateSrchXml(txtAssOrg.Text, "ass", Parse.SearchType.srchBool, xmlSearch.compareType.xsDefault, True)
            End If
        Else
            If Me.appList.Rows.Count = 0 Then
                Throw New Exception(LngSelect.LocalisationDb.GetLng(2339))
            End If
        End If

    End Sub

    ''' <summary>
    ''' The block is never reported as empty, whatever its contents.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Focuses the text box even when list mode has it hidden.
    ''' </summary>
    Public Overrides Sub SetFocus()
        txtAssOrg.Focus()

    End Sub

    ''' <summary>
    ''' Clears both the text and the rows. The mode and the check boxes keep their state.
    ''' </summary>
    Public Overrides Sub ClearBlock()
        txtAssOrg.Text = ""
        Me.appList.Rows.Clear()

    End Sub

#Region "CI 2.0"

    ''' <summary>
    ''' Text mode uses the same 1/2/4 bit mask as MakeGlobXML, and list mode maps each option to an
    ''' ApplicantSearchType. In both modes FullFamily comes from IncludeWholeFam.
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase

        If optAssOrg.Checked Then
            Dim search As New ApplicantTextSearch
            If chkStd.Checked Then search.Type += 1
            If chkNonStd.Checked Then search.Type += 2
            If chkINPADOC.Checked Then search.Type += 4
            search.Text = txtAssOrg.Text
            search.FullFamily = IncludeWholeFam
            Return search
        Else
            Dim search As New ApplicantSearch
            If optAssStd.Checked Then
                search.Type = ApplicantSearch.ApplicantSearchType.epo
            ElseIf optAssNonStd.Checked Then
                search.Type = ApplicantSearch.ApplicantSearchType.original
            ElseIf optAssSipCls.Checked Then
                search.Type = ApplicantSearch.ApplicantSearchType.sipStd
            ElseIf optAssGrp.Checked Then
                search.Type = ApplicantSearch.ApplicantSearchType.assGrp
            End If
            GetList(search.lst)
            search.FullFamily = IncludeWholeFam
            Return search
        End If

    End Function

    ''' <summary>
    ''' The given list is emptied first so it ends up holding exactly the current row keys. CInt
    ''' throws OverflowException for a key outside the Integer range.
    ''' </summary>
    Private Sub GetList(ByVal lst As List(Of Integer))
        lst.Clear()
        For Each v As SipViewRow In appList.Rows
            lst.Add(CInt(v.Key))
        Next
    End Sub

#End Region

#Region "special marshalling"

    ''' <summary>
    ''' These values are written to, and read back from, the "type" attribute of the search XML, so
    ''' changing one breaks reading searches stored with the old value. text evaluates to 3.
    ''' </summary>
    Public Enum AppSearchType As Integer
        norm = 1
        text = 4 - 1
        nonstd = 4
        sipcls = 5
        usergrp = 6
        sipcls2 = 7
    End Enum


#End Region
End Class
