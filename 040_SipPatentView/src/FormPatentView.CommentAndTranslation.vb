' Handles the patent view's document-comment, translation and image-navigation interactions.
' Comment status comes from whichever button in pnlDocCmtButtons is checked, and that button's
' Name holds the numeric status id. Saving goes through ServerDocComment, then raises
' DocCmtChanged. Translation languages are parsed once from a user option into _languages and
' handed to FormTranslation. The loading indicator shown before a download is hidden again by
' SetTranslationStatus, which marshals to the control's thread when needed.
Imports System.ComponentModel
Imports VelneZa
Imports IxsaLix
Imports LngSelect
Imports GlobMain.Glob
Imports IxsaLix.Forms
Imports IxsaLix.Controls
Imports VelneZa.Options
Imports IxsaLix.Types
Imports CommentHistory
Imports DocLinkBrowser
Imports Utils
Imports SIPFamilyChart
Imports System.Drawing
Imports TextHighlight
Imports System.Collections.Generic
Imports SIPCitationTree


Partial Public Class FormPatentView
    Inherits SipSimpleForm

#Region "Controls"
#End Region

#Region "Event in PatView"

    ''' <summary>
    ''' Delegate signatures for the form's events; ButtonClick, DocCmtChanged and StartCleverSearch
    ''' are the ones raised here.
    ''' </summary>
    Public Delegate Sub ButtonClickEventHandler(t As ButtonClickType, actPat As SipPatentMember)
    Public Delegate Sub DocCmtChangedEventHandler(docId As Long, memId As Long, docCmt As DocumentComment, statList As DocCmtStatusList)
    Public Delegate Sub ImagePositionChangedEventHandler(sender As System.Windows.Forms.Control, imgPos As Integer)
    Public Delegate Sub ImageRotationChangedEventHandler(sender As System.Windows.Forms.Control, imgPos As Integer, rotation As System.Drawing.RotateFlipType)
    Public Delegate Sub MemStatChangedEventHandler(memId As Long, stat As Long)
    Public Delegate Sub PatentChangeEventHandler(p As SipPatentMember)
    Public Delegate Sub SearchButtonClickEventHandler(t As ButtonClickType, lst As Dictionary(Of Integer, String))
    Public Delegate Sub StartCleverSearchEventHandler(docId As Long, memId As Long)

#End Region

#Region "Member fields"

#End Region

#Region "Constructor"


#End Region

#Region "UI events"
    ''' <summary>
    ''' When the comment was edited, asks Yes/No with a preview of the chosen status (icon or colour
    ''' swatch plus text) and the comment text. Additional-field edits are saved without asking.
    ''' </summary>
    Private Sub CheckDocCmtChange()
        'COMMENT
        If meDocCmtChanged Then
            ' With no checked button the key is Integer.MinValue, so the lookup misses and a
            ' placeholder status built from 0 and empty text fills the preview.
            Dim s As Long = GetSelDocCmtStat()
            Dim stat As New DocCmtStatus(0, "")
            If meStatList.ContainsKey(s) Then
                stat = meStatList(s)
            End If
            Dim dia As New DialogBox
            Dim pnl As New Panel
            Dim p As New PictureBox
            Dim l As New LocalisedControls.Label
            Dim t As New LocalisedControls.Label
            pnl.Height = 20
            pnl.Dock = DockStyle.Top
            p.Width = 20
            p.Dock = DockStyle.Left
            ' A status with a usable icon shows it; otherwise the swatch shows the status colour.
            If stat.IconOK Then
                p.Image = stat.Icon
            Else
                p.BackColor = stat.Color
            End If
            l.Font = New Font("Verdana", 9)
            l.Dock = DockStyle.Fill
            l.TextAlign = ContentAlignment.MiddleLeft
            l.AutoSize = False
            l.Text = stat.Text
            t.Font = New Font("Verdana", 9)
            t.Dock = DockStyle.Top
            t.Height = 22
            t.Text = txtDocCmt.Text
            ' The Fill label is added before the left-docked picture so the picture takes its
            ' 20-pixel strip first and the label fills the rest.
            pnl.Controls.Add(l)
            pnl.Controls.Add(p)
            ' With an empty comment, the text label is left out of the dialog.
            If t.Text.Length = 0 Then
                dia.ShowDialog("You have changed document comment, do you want to save?", "Save Comment", pnl, dia.Buttons.Yes, dia.Buttons.No)
            Else
                dia.ShowDialog("You have changed document comment, do you want to save?", "Save Comment", pnl, t, dia.Buttons.Yes, dia.Buttons.No)
            End If

            If dia.ClickedButton Is dia.Buttons.Yes Then
                ' On a failed save or a missing status, SaveDocCmt only shows a message and leaves
                ' the change flags set.
                SaveDocCmt(False)
            Else
                ' Declining ends with the same SetDocCmtAddFldChange(False, True) call that a
                ' successful save makes.
                SetDocCmtBtnChecked(False)
                SetDocCmtAddFldChange(False, True)
            End If
        End If

        'ADDITIONAL FIELDS
        If meAddFldChanged Then
            ' Additional fields are saved whatever the answer above, under the current document,
            ' member and user ids.
            tabAddFld.Save(meDocId, meMemId, User.Id)
            SetDocCmtAddFldChange(False, False)
        End If

    End Sub

    Private Sub SaveDocCmt(doUpdateView As Boolean)
        Dim cmtStat As Integer = GetSelDocCmtStat
        ' Integer.MinValue is GetSelDocCmtStat's value for no checked button.
        If cmtStat > Integer.MinValue Then
            Dim cmt As DocumentComment

            cmt = ServerDocComment.AddComment(meDocId, meMemId, cmtStat, txtDocCmt.Text, User.Id)
            ' A CmtId of 0 or less from the server counts as a failed save.
            If cmt.CmtId > 0 Then
                SetDocCmtAddFldChange(False, True)
                ' Listeners get the saved comment and the status list; doUpdateView True also
                ' refreshes the family table.
                RaiseEvent DocCmtChanged(meDocId, meMemId, cmt, meStatList)
                If doUpdateView Then
                    UpdateFamilyTable(True)
                End If

            Else
                Dim dia As New DialogBox
                dia.ShowOk("Add comment failed.")
            End If
        Else
            Dim dia As New DialogBox
            dia.ShowOk("Please select comment status.")
        End If
    End Sub

    ''' <summary>
    ''' Each SipSimpleButton's Name must parse as an integer, or Convert.ToInt32 throws. If several
    ''' are checked, the last in collection order wins.
    ''' </summary>
    Private Function GetSelDocCmtStat() As Integer
        GetSelDocCmtStat = Integer.MinValue
        For Each ctrl As Control In pnlDocCmtButtons.Controls
            If TypeOf ctrl Is SipSimpleButton Then
                If CType(ctrl, SipSimpleButton).Checked Then
                    GetSelDocCmtStat = Convert.ToInt32(ctrl.Name)
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' The menu is built once on first use and reused, shown just below txtDocNo.
    ''' </summary>
    Private Sub ShowDocNoMenu()
        If mDocNoMenu Is Nothing Then
            mDocNoMenu = New SipContextMenu
            mDocNoMenu.Items.Add(Glob(2074)).Name = "itmCopy"
            mDocNoMenu.Items.Add(Glob(5082)).Name = "itmLinkCopy"
        End If
        mDocNoMenu.Show(txtDocNo, 0, txtDocNo.Height)
    End Sub


    ''' <summary>
    ''' Items are told apart by the Name set when the menu was built.
    ''' </summary>
    Private Sub mDocNoMenu_ItemClicked(sender As Object, srcCtrl As System.Windows.Forms.Control, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mDocNoMenu.ItemClicked
        If e.ClickedItem.Name = "itmCopy" Then
            Clipboard.SetText(txtDocNo.Text)
        ElseIf e.ClickedItem.Name = "itmLinkCopy" Then
            Clipboard.SetText(GetInventionExplorerLink(meDocId))
        End If
    End Sub

    ''' <summary>
    ''' Only documents present in meFamily are updated; e.g. cnt 3 sets HasDocLinks True, cnt 0 sets
    ''' it False.
    ''' </summary>
    Private Sub DocLinkBrowser_LinkListChanged(docId As Long, cnt As Integer)
        If meFamily.ContainsKey(docId) Then
            meFamily(docId).HasDocLinks = (cnt > 0)
            SetHasLink(New SetHasLinkVal(cnt > 0))
            UpdateFamilyTable(False)
        End If
    End Sub


    Private Sub btnCheck_Click(sender As Object, e As EventArgs) Handles btnCheck.Click

        ' Checked state picks SelOn or SelOff; either way the event carries the current document's
        ' family member.
        If sender.Checked Then
            RaiseEvent ButtonClick(ButtonClickType.SelOn, meFamily(meDocId))
        Else
            RaiseEvent ButtonClick(ButtonClickType.SelOff, meFamily(meDocId))
        End If
    End Sub

    Private Sub tabAddFld_SomethingChaged() Handles tabAddFld.SomethingChaged
        SetDocCmtAddFldChange(True, False)
    End Sub
    Private Sub pnlTopRight_SizeChanged() Handles pnlTopRight.SizeChanged
        ' Below 320 pixels of image width the show-all button appears.
        If picImage.Width < 320 Then
            picImage.pnlShowAllBtn.Visible = True
        Else
            picImage.pnlShowAllBtn.Visible = False
        End If
    End Sub

    Private Sub btnShowAllImgBtn_Click() Handles btnShowAllImgBtn.Click
        ' Leaves the right pane 340 minus twice the splitter width: width 1000 and splitter 4 give
        ' distance 664 and a 332-pixel pane, above the 320 threshold.
        splitMain.SplitterDistance = splitMain.Width + splitMain.SplitterWidth - 340
    End Sub

    Private Sub itmCleverSearch_Click(sender As Object, e As EventArgs)
        RaiseEvent StartCleverSearch(meDocId, meMemId)
    End Sub

    Public Sub SelectNextImage()
        ' Invoke runs the step on the form's thread and blocks until it finishes.
        Me.Invoke(New MethodInvoker(Sub() INV_SelectNextImage()))
    End Sub
    Public Sub SelectPrevImage()
        Me.Invoke(New MethodInvoker(Sub() INV_SelectPrevImage()))
    End Sub

    Public Sub INV_SelectNextImage()
        Dim pos As Integer = picImage.ActImagePosition
        ' Stops at the last image without wrapping; the main viewer and mosaic are kept on the
        ' same position.
        If pos + 1 < picImage.Images.Count Then
            picImage.SetActImagePosition(pos + 1)
            picMosaic.SetActImagePosition(pos + 1)
        End If
    End Sub

    Public Sub INV_SelectPrevImage()
        Dim pos As Integer = picImage.ActImagePosition
        ' Stops at the first image, mirroring INV_SelectNextImage.
        If pos - 1 >= 0 Then
            picImage.SetActImagePosition(pos - 1)
            picMosaic.SetActImagePosition(pos - 1)
        End If
    End Sub

    Private Sub btnTranslation_Click(sender As Object, e As EventArgs) Handles btnTranslation.Click

        ' Languages are loaded on the first click only; the dialog is recreated when it was never
        ' built or has been disposed.
        If _languages.Count = 0 Then
            InitLngLst()
        End If
        If meFormTranslation Is Nothing Then
            meFormTranslation = New FormTranslation(_languages)
        End If
        If meFormTranslation.IsDisposed Then
            meFormTranslation = New FormTranslation(_languages)
        End If

        ' Only OK starts the download; the loading circle stays visible until SetTranslationStatus
        ' hides it.
        If meFormTranslation.ShowDialog() = DialogResult.OK Then
            HostLoadingCircle.Visible = True
            Glob.ViewHandler.DownloadTranslation(meFormTranslation.GetTranslationLanguage, meFormTranslation.chkTitle.Checked, meFormTranslation.chkAbst.Checked, meFormTranslation.chkClaim.Checked, meFormTranslation.chkDsc.Checked, txtDocNo.Text)
        End If
    End Sub

    Private Sub InitLngLst()
        Dim _translangStr As String = ServerUserOptions.UserOptions.ValStr("G_Trans_Lng")
        Dim _lst As List(Of String) = SplitLanguage(_translangStr)
        For i As Long = 0 To _lst.Count - 1
            ' Keys are the zero-based positions of the codes in the parsed list.
            _languages.Add(i, _lst(i))
        Next
    End Sub

    ''' <summary>
    ''' Takes two-letter codes, skipping one separator character and any spaces after it. E.g. "de,
    ''' fr,en" gives "de", then " fr,en" trims to "fr,en", giving "fr", then "en". A leftover of
    ''' exactly two characters is the last code; a single character is dropped.
    ''' </summary>
    Private Function SplitLanguage(ByVal lngStr As String) As List(Of String)
        Dim _lngList As New List(Of String)
        Do While lngStr.Length >= 3
            _lngList.Add(lngStr.Substring(0, 2))
            lngStr = lngStr.Substring(3, lngStr.Length - 3)
            lngStr = lngStr.Trim

        Loop
        If lngStr.Length = 2 Then
            _lngList.Add(lngStr)
        End If
        Return _lngList

    End Function

    Private Sub SetTranslationStatus(v As SetTransStatusValue)
        ' True hides the indicator. False with a message also hides it and shows the error. False
        ' without a message leaves it visible.
        If v.Status Then
            ' The InvokeRequired check lets this be called from any thread.
            If HostLoadingCircle.InvokeRequired Then
                HostLoadingCircle.Invoke(New MethodInvoker(Sub() InvokeTranslationInvisible()))
            Else
                HostLoadingCircle.Visible = False
            End If
        ElseIf v.Status = False AndAlso Not String.IsNullOrEmpty(v.ErrMsg) Then
            If HostLoadingCircle.InvokeRequired Then
                HostLoadingCircle.Invoke(New MethodInvoker(Sub() InvokeTranslationInvisible()))
            Else
                HostLoadingCircle.Visible = False
            End If
            MsgBox("Document: " & v.Doc & " " & "Translation Error: " & v.ErrMsg)
        End If

    End Sub

    Private Sub InvokeTranslationInvisible()
        HostLoadingCircle.Visible = False
    End Sub

    ''' <summary>
    ''' Bound to ResizeEnd, so the scrollbar is refreshed once after a drag finishes rather than at
    ''' every size step.
    ''' </summary>
    Private Sub FormPatentView_Resize(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        txtPatentInfo.UpdateScrollbarAfterResize()

    End Sub
#End Region

End Class
