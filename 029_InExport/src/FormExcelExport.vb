' Lets the user pick which patent columns, comment mode and additional fields go into an Excel
' export, then downloads the chosen documents and writes the workbook. On load the
' additional-field grid is filled first, and then the last saved choices are read back from the
' per-user server options, so a saved field id can find its row. On OK the choices are saved again
' and copied into showCol. The documents for mDocIds are then downloaded into resList, a target
' path is asked for, and ExcelExport_v2 writes the file. The saved option string uses fixed
' character positions that SveOptToSvr and LoadOptFromSvr share, so both must change together.
Imports VelneZa
Imports System.Globalization
Imports IxsaLix.Dialogs
Imports System.IO
Imports DocumentFormat.OpenXml.Drawing
Imports FamilyView
Imports Common.Forms
Imports IxsaLix.Images
Imports LngSelect
Imports Common.Diagnostics

Public Class FormExcelExport

    ''' <summary>
    ''' Holds the export data; OK downloads into it, and its AddFldList is where the selected
    ''' additional fields are looked up.
    ''' </summary>
    Private resList As New ResultListData(ResultListData.ExportType.Excel)
    ''' <summary>
    ''' Toggle state for btnChkAll: True means the next click clears every box, and False means the
    ''' next click sets them all.
    ''' </summary>
    Private allChk As Boolean
    Private mUsr As IxsaLix.Types.User
    Private mDocIds As Integer() = New Integer() {}
    Private mMemIds As Long() = New Long() {}
    ''' <summary>
    ''' Template path read from the saved options; it stays empty when none was saved or the saved
    ''' file no longer exists.
    ''' </summary>
    Private tmplPath As String = ""

    ''' <summary>
    ''' The ids and user are only stored here; nothing is loaded until the form's Load event and the
    ''' OK click.
    ''' </summary>
    Public Sub New(ByVal docIds As Integer(), ByVal memIds As Long(), ByVal usr As IxsaLix.Types.User)
        mDocIds = docIds
        mMemIds = memIds
        mUsr = usr
        InitializeComponent()
        colAddFldName.HeaderText = LngSelect.LocalisationDb.GetLng(2611)
    End Sub

    Private Sub FormExcelExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        allChk = True
        progBar.Visible = False


        'Load additional fields
        Dim addFldList As AdditionalFieldList = InAdditionalField.GetFieldList()
        If addFldList.Count > 0 Then
            For Each rec As AdditionalField In addFldList.Values
                ' The first value becomes the row key, which GetSelFldIds saves and LoadOptFromSvr
                ' matches against; the check cell in column 0 starts unchecked.
                lstAddFlds.Rows.Add(rec.Id, New Object() {False, rec.Name})
            Next
        End If


        ' Clearing before adding keeps the four comment choices from being listed twice if Load
        ' runs again; btnNone stays selected unless the saved options pick another item.
        btnStatCmt.Items.Clear()
        btnStatCmt.Items.AddRange(New ToolStripItem() {btnNone, btnPatFam, btnDoc, btnMaxEval})
        btnStatCmt.SelectItem(btnNone)

        SetLng()
        lstAddFlds.Font = New Font("Verdana", 9)

        ' Must follow the grid fill above, because loading the saved additional-field ids only
        ' ticks rows that already exist.
        InitDefVal()

        btnFamilyView.Visible = True
    End Sub

    Private Sub InitDefVal()
        'Init with last input or standard init values
        If (True) Then
            LoadOptFromSvr()
        End If
    End Sub

    ''' <summary>
    ''' Controls whose designer text is a number hold a localisation id, and that text is swapped
    ''' for the localised string; for example, a text of "2611" is passed to GetLng as 2611.
    ''' </summary>
    Private Sub SetLng()

        For Each c As Control In Me.Controls
            If IsNumeric(c.Text) Then

                If c.Name = "GroupBox1" Or c.Name = "GroupBox2" Then
                    For Each g As Control In c.Controls
                        ' nudMaxFamCnt is skipped because its Text is its numeric value, not a
                        ' text id. Child controls are visited only inside the two named group
                        ' boxes, and only when the box's own text is numeric.
                        If IsNumeric(g.Text) And g.Name <> "nudMaxFamCnt" Then
                            g.Text = LocalisationDb.GetLng(Convert.ToInt64(g.Text))
                        End If
                    Next
                End If

                c.Text = LocalisationDb.GetLng(Convert.ToInt64(c.Text))
            End If
        Next
    End Sub

#Region "Button Action"

    ''' <summary>
    ''' Both branches also change the button's LngId, so its caption follows the toggle state.
    ''' </summary>
    Private Sub btnChkAll_Click(sender As Object, e As EventArgs) Handles btnChkAll.Click
        If allChk Then
            ChkAll(False)
            allChk = False
            btnChkAll.LngId = 255
        Else
            ChkAll(True)
            allChk = True
            btnChkAll.LngId = 2607
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        ' This runs before GetFilePath below, so the saved template path and showCol.TemplatePath
        ' hold the value from loading, not the file chosen in this click.
        SveOptToSvr()

        Dim CSV As New ExcelExport_v2()
        Dim dic As New Dictionary(Of String, Boolean)

        Dim bNoImageLink As Boolean
        ' The flag passed to the writer is the opposite of the doc-number link box: when the box
        ' is ticked, bNoImageLink is False.
        If chkBxDocNoLink.Checked = True Then bNoImageLink = False Else bNoImageLink = True

        showCol.ImgCol = chkBxImg.Checked
        showCol.TitleCol = chkBxTitle.Checked
        showCol.AbstCol = chkBxAbst.Checked
        showCol.FiledCol = chkBxFiled.Checked
        showCol.AppCol = chkBxApp.Checked
        showCol.InvCol = chkBxInv.Checked
        showCol.LegalStatCol = chkBxLegalStat.Checked
        showCol.PubCol = chkBxPub.Checked
        showCol.CorpAbstCol = chkBxCorpAbst.Checked
        showCol.IpcCol = chkBxIPC.Checked
        showCol.CpcCol = chkCpc.Checked
        showCol.SgtCol = chkBxSgt.Checked
        showCol.FamIdCol = chkBxFamId.Checked
        showCol.FamCol = chkBxFam.Checked
        showCol.MaxPatFamCnt = nudMaxFamCnt.Value
        showCol.FamLegalStatCol = chkBxFamLegalStat.Checked
        showCol.ShowDocNoLink = chkBxDocNoLink.Checked
        showCol.OppCol = chkBxOppDate.Checked
        showCol.PdfDocLink = chkPdfLink.Checked
        showCol.TemplatePath = tmplPath
        showCol.useAsDef = True
        showCol.PrioDate = chkPriorityDate.Checked
        showCol.Citation = chkCititation.Checked
        showCol.Granted = chkGrant.Checked
        showCol.AppYearNumber = chkFiledYearNumb.Checked
        showCol.Prio = chkPriority.Checked
        showCol.CmtFamCol = False
        showCol.CmtDocCol = False
        showCol.CmtValCol = False
        ' The comment mode is chosen by comparing the selected text with each menu item's text;
        ' with btnNone selected, all three flags stay False.
        If btnStatCmt.SelectedItem = btnPatFam.Text Then
            showCol.CmtFamCol = True
        ElseIf btnStatCmt.SelectedItem = btnDoc.Text Then
            showCol.CmtDocCol = True
        ElseIf btnStatCmt.SelectedItem = btnMaxEval.Text Then
            showCol.CmtValCol = True
        End If


        'getImg 
        btnCancel.Enabled = False
        ' The buttons are disabled and the progress bar shown so a second export cannot be started
        ' meanwhile; DoEvents lets the form repaint before Download runs on this thread.
        btnOk.Enabled = False
        btnChkAll.Enabled = False
        progBar.Visible = True
        progBar.GrayPercent = 0
        Application.DoEvents()
        resList.Download(mDocIds, mUsr)
        Dim expPath As String = GetFilePath(mDocIds)

        ' An empty path means no documents were given or no file was chosen, and the export is
        ' skipped.
        If expPath <> "" Then
            ' After a cancelled download the user is asked whether to export the partial rows;
            ' with zero rows nothing is written and no question is asked.
            If resList.Cancelled Then
                If resList.RowCount > 0 Then
                    Dim msgBox As New DialogBox
                    msgBox.ShowYesNo("Some infos were loaded, do you want to export them?", "SIP")
                    If msgBox.ClickedButton Is msgBox.Buttons.Yes Then
                        CSV.CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, bNoImageLink, expPath, GetSelAddFlds(), progBar)
                    End If
                End If
            Else
                CSV.CreateExcelWorksheet(resList, resList.ImageList, resList.PatentList, bNoImageLink, expPath, GetSelAddFlds(), progBar)
            End If


        End If
        ' On every path (written, declined or skipped) the form is hidden rather than closed.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Returns an empty string when docIds is empty, without asking for a file. Otherwise the
    ''' chosen path gets ".xlsx" appended unless it already ends with it, so "report" becomes
    ''' "report.xlsx".
    ''' </summary>
    Private Function GetFilePath(docIds As Integer()) As String
        Dim errMsg As String = ""
        Dim FilePath As String = ""
        Dim myCI As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

        If docIds.Count = 0 Then
            errMsg = "unable to export: no data available/selected"
        Else
            FilePath = ExcelExportCommon.GetFilePath()
            If FilePath <> "" AndAlso Not FilePath.EndsWith(".xlsx") Then FilePath = FilePath & ".xlsx"
        End If

        Return FilePath
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Sets every additional-field row and every column box to the same value, leaving the comment
    ''' drop-down and nudMaxFamCnt unchanged. Setting chkBxFam also raises its CheckedChanged
    ''' handler, which enables or disables the family count and family legal status boxes.
    ''' </summary>
    Private Sub ChkAll(ByVal chk As Boolean)
        For Each row As DataGridViewRow In lstAddFlds.Rows
            row.Cells(0).Value = chk
        Next

        chkBxDocNoLink.Checked = chk
        chkBxImg.Checked = chk
        chkBxTitle.Checked = chk
        chkBxAbst.Checked = chk
        chkBxFiled.Checked = chk
        chkBxPub.Checked = chk
        chkBxApp.Checked = chk
        chkBxInv.Checked = chk
        chkBxLegalStat.Checked = chk
        chkBxCorpAbst.Checked = chk
        chkBxIPC.Checked = chk
        chkCpc.Checked = chk
        chkBxSgt.Checked = chk
        chkBxFamId.Checked = chk
        chkBxFam.Checked = chk
        chkBxFamLegalStat.Checked = chk
        chkBxOppDate.Checked = chk
        chkPdfLink.Checked = chk
        chkPriorityDate.Checked = chk
        chkCititation.Checked = chk
        chkGrant.Checked = chk
        chkFiledYearNumb.Checked = chk
        chkPriority.Checked = chk
    End Sub

    ''' <summary>
    ''' Returns the ticked fields in grid row order, each looked up by its row key in
    ''' resList.AddFldList, so every ticked key must be present there; btnOk_Click calls it after
    ''' Download.
    ''' </summary>
    Private Function GetSelAddFlds() As List(Of AdditionalField)
        Dim lst As New List(Of AdditionalField)

        For Each row As Common.Controls.SipViewRow In lstAddFlds.Rows
            If row.Cells(0).Value = True Then
                lst.Add(resList.AddFldList(row.Key))
            End If
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Makes the same selection as GetSelAddFlds but returns only the row keys, for saving in the
    ''' user options.
    ''' </summary>
    Private Function GetSelFldIds() As List(Of Long)
        Dim lst As New List(Of Long)

        For Each row As Common.Controls.SipViewRow In lstAddFlds.Rows
            If row.Cells(0).Value = True Then
                lst.Add(row.Key)
            End If
        Next

        Return lst
    End Function

#End Region

    ''' <summary>
    ''' Each box becomes one character, "1" or "0", at a fixed position, and positions 9 to 11 carry
    ''' the comment mode with at most one "1". The position order differs from the showCol order, so
    ''' new flags must be added at the end to keep strings saved earlier readable.
    ''' </summary>
    Private Sub SveOptToSvr()
        'Set options
        Dim valStr As String = ((If(chkBxImg.Checked, 1, 0)).ToString & _
                                (If(chkBxTitle.Checked, 1, 0)).ToString & _
                                (If(chkBxAbst.Checked, 1, 0)).ToString & _
                                (If(chkBxFiled.Checked, 1, 0)).ToString & _
                                (If(chkBxApp.Checked, 1, 0)).ToString & _
                                (If(chkBxInv.Checked, 1, 0)).ToString & _
                                (If(chkBxLegalStat.Checked, 1, 0)).ToString & _
                                (If(chkBxPub.Checked, 1, 0)).ToString & _
                                (If(chkBxCorpAbst.Checked, 1, 0)).ToString & _
                                (If(btnStatCmt.SelectedItem = btnPatFam.Text, 1, 0)).ToString & _
                                (If(btnStatCmt.SelectedItem = btnDoc.Text, 1, 0)).ToString & _
                                (If(btnStatCmt.SelectedItem = btnMaxEval.Text, 1, 0)).ToString & _
                                (If(chkBxIPC.Checked, 1, 0)).ToString & _
                                (If(chkBxSgt.Checked, 1, 0)).ToString & _
                                (If(chkBxFamId.Checked, 1, 0)).ToString & _
                                (If(chkBxFam.Checked, 1, 0)).ToString & _
                                (If(chkBxFamLegalStat.Checked, 1, 0)).ToString & _
                                (If(chkBxDocNoLink.Checked, 1, 0)).ToString & _
                                (If(chkBxOppDate.Checked, 1, 0)).ToString & _
                                (If(chkPdfLink.Checked, 1, 0)).ToString & _
                                (If(chkCpc.Checked, 1, 0)).ToString & _
                                (If(chkPriorityDate.Checked, 1, 0)).ToString & _
                                (If(chkCititation.Checked, 1, 0)).ToString & _
                                (If(chkGrant.Checked, 1, 0)).ToString & _
                                (If(chkFiledYearNumb.Checked, 1, 0)).ToString & _
                                (If(chkPriority.Checked, 1, 0)).ToString)



        Dim selFldIds As List(Of Long) = GetSelFldIds()
        Dim selFlds As String = ""
        For Each id As Long In selFldIds
            selFlds &= id.ToString & ","
        Next

        'remove last comma
        If selFlds.Length > 0 AndAlso selFlds(selFlds.Length - 1) = "," Then selFlds = selFlds.Substring(0, selFlds.Length - 1)

        Dim userOpt As ServerUserOptions = ServerUserOptions.UserOptions
        userOpt.ValStr("exclExp_Opt") = valStr
        userOpt.ValNum("exclExp_OptFamCnt") = nudMaxFamCnt.Value
        userOpt.ValStr("exclExp_OptTmplPath") = tmplPath
        userOpt.ValStr("exclExp_AddFlds") = selFlds
        ' Upload sends all four values together, and the next form load reads them back in
        ' LoadOptFromSvr.
        userOpt.Upload()
    End Sub

    ''' <summary>
    ''' Each position is applied only when the saved string is long enough. A shorter string, saved
    ''' when there were fewer flags, leaves the later boxes at their designer values.
    ''' </summary>
    Private Sub LoadOptFromSvr()
        'Get options
        Dim usrOpt As ServerUserOptions = ServerUserOptions.UserOptions
        Dim str As String = usrOpt.ValStr("exclExp_Opt")
        ' A character "0" gives False and any other digit gives True; a non-digit makes
        ' Convert.ToInt32 throw.
        If str.Length > 0 Then chkBxImg.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(0))))
        If str.Length > 1 Then chkBxTitle.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(1))))
        If str.Length > 2 Then chkBxAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(2))))
        If str.Length > 3 Then chkBxFiled.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(3))))
        If str.Length > 4 Then chkBxApp.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(4))))
        If str.Length > 5 Then chkBxInv.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(5))))
        If str.Length > 6 Then chkBxLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(6))))
        If str.Length > 7 Then chkBxPub.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(7))))
        If str.Length > 8 Then chkBxCorpAbst.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(8))))
        ' The comment mode is read only when all three positions exist. The first "1" among
        ' positions 9, 10 and 11 wins, and with none set the btnNone selection from Load remains.
        If str.Length > 11 Then
            If Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(9)))) Then
                btnStatCmt.SelectItem(btnPatFam)
            ElseIf Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(10)))) Then
                btnStatCmt.SelectItem(btnDoc)
            ElseIf Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(11)))) Then
                btnStatCmt.SelectItem(btnMaxEval)
            End If
        End If
        If str.Length > 12 Then chkBxIPC.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(12))))
        If str.Length > 13 Then chkBxSgt.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(13))))
        If str.Length > 14 Then chkBxFamId.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(14))))
        If str.Length > 15 Then chkBxFam.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(15))))
        If str.Length > 16 Then chkBxFamLegalStat.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(16))))
        If str.Length > 17 Then chkBxDocNoLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(17))))
        If str.Length > 18 Then chkBxOppDate.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(18))))
        If str.Length > 19 Then chkPdfLink.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(19))))
        If str.Length > 20 Then chkCpc.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(20))))
        If str.Length > 21 Then chkPriorityDate.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(21))))
        If str.Length > 22 Then chkCititation.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(22))))
        If str.Length > 23 Then chkGrant.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(23))))
        If str.Length > 24 Then chkFiledYearNumb.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(24))))
        If str.Length > 25 Then chkPriority.Checked = Convert.ToBoolean(Convert.ToInt32(Convert.ToString(str(25))))

        ' A NumericUpDown throws if the saved number lies outside its Minimum and Maximum.
        nudMaxFamCnt.Value = usrOpt.ValNum("exclExp_OptFamCnt")
        tmplPath = usrOpt.ValStr("exclExp_OptTmplPath")
        ' A saved template that no longer exists is reported and dropped, so OK then saves and
        ' passes an empty path instead.
        If tmplPath <> "" Then
            If File.Exists(tmplPath) = False Then
                MsgBox("Template file does not exist: " & vbCrLf & vbCrLf & tmplPath)
                tmplPath = ""
            End If
        End If

        'additional fields
        str = usrOpt.ValStr("exclExp_AddFlds")
        ' Saved ids are compared as strings with each row key, and matching rows are ticked. Rows
        ' are never unticked here, so unmatched rows keep the False set in Load.
        For Each fldStr As String In str.Split(",")
            For Each row As Common.Controls.SipViewRow In lstAddFlds.Rows
                If row.Key.ToString = fldStr Then
                    row.Cells(0).Value = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Handles both the help button and the form's HelpRequested event, such as F1; any failure to
    ''' open help is reported and shown rather than raised.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click, MyBase.HelpRequested
        Try
            HelpLink.OpenHelp("G_Lnk_Help_ExcelExport_")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the given string to Process.Start; failures are reported and shown the same way as in
    ''' btnHelp_Click.
    ''' </summary>
    Private Sub NavigateURL(ByVal in_url As String)

        Try
            System.Diagnostics.Process.Start(in_url)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The family count and family legal status settings only matter for the family column, so they
    ''' are enabled only while that box is ticked; this handler runs only when Checked actually
    ''' changes.
    ''' </summary>
    Private Sub chkBxFam_CheckedChanged(sender As Object, e As EventArgs) Handles chkBxFam.CheckedChanged
        If chkBxFam.Checked Then
            nudMaxFamCnt.Enabled = True
            chkBxFamLegalStat.Enabled = True
        Else
            nudMaxFamCnt.Enabled = False
            chkBxFamLegalStat.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The ids returned here replace mDocIds, so the next OK downloads and exports them instead of
    ''' the ids passed to the constructor.
    ''' </summary>
    Private Sub btnFamilyView_Click_1(sender As Object, e As EventArgs) Handles btnFamilyView.Click
        Dim fv As New Itf(mUsr, mMemIds, mDocIds)

        Dim docs As Integer() = New Integer() {}
        Dim rngDocidList As New List(Of Integer)

        'Get docIds
        docs = fv.GetDocids()

        ' An empty or Nothing result keeps the current ids. Otherwise the list is reversed before
        ' it is stored, so {5, 8, 9} becomes {9, 8, 5}.
        If docs IsNot Nothing AndAlso docs.Count > 0 Then
            rngDocidList = docs.ToList()
            rngDocidList.Reverse()
            mDocIds = rngDocidList.ToArray()
        End If
    End Sub
End Class
