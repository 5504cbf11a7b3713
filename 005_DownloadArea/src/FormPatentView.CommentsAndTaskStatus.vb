' Drives the document-evaluation side of the patent view: the comment-status combo box, the
' comment text, the additional fields, the task status buttons, navigation, the document-number
' menu, image stepping and translation download. THREAD_LoadDocCmtStat fills m_StatusDict and then
' fills cboDocCmtStat on the panel's thread; later status lookups all read that dictionary.
' Picking a status or typing a comment sets m_DocStatCommentChanged, and editing additional fields
' sets m_AddFldChanged. These two flags control the Save and Cancel buttons and decide what
' OnLeavePatent saves before MoveForward or MoveBackward raise their navigation event. Checking a
' task status button records the choice through the task managers and then moves forward.
Imports RentaRia
Imports System.Threading
Imports VelneZa
Imports WordExport
Imports InavBasics
Imports System.Drawing
Imports System.Windows
Imports InavOptionsUi
Imports ApplicantClass2
Imports DocumentLinkBrowser
Imports Common.Constants.FamilyTableConstants
Imports Common.WidgetLocal
Imports Common.WidgetLocal.Style
Imports UserObject
Imports FamilyView
Imports Common.Controls
Imports SIP.Core.Core.StatusNumber
Imports SIP.Core.Core
Imports SIP.Core.Logging
Imports SIP.Core
Imports Common.Controls.Document

Partial Public Class FormPatentView
  Inherits RentaRia.InavBaseForm

  ''' <summary>
  ''' Stores the dictionary in m_StatusDict before the UI fill because the selection handler and
  ''' GetHighestCommentStatusOfDocument later look statuses up in that same field; Invoke waits
  ''' until INVOKE_LoadDocCmtStat has finished on PanelEvaluation's thread.
  ''' </summary>
  Private Sub THREAD_LoadDocCmtStat()
    Try
      m_StatusDict = Evaluation.Manager.GetStatusDict
      PanelEvaluation.Invoke(New MethodInvoker(Sub() INVOKE_LoadDocCmtStat(m_StatusDict)))
    Catch ex As Exception
      MsgBox("Error in THREAD_LoadDocCmtStat: " & ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub

  ''' <summary>
  ''' The single place that decides how a status reads in the combo box; at present it is just the
  ''' status Text.
  ''' </summary>
  Private Function CommentStatusEntry(cmtStat As Evaluation.Status.Model) As String
    Return cmtStat.Text
  End Function

  ''' <summary>
  ''' Items are appended to whatever cboDocCmtStat already holds, in the dictionary's enumeration
  ''' order.
  ''' </summary>
  Private Sub INVOKE_LoadDocCmtStat(statDict As Dictionary(Of Integer, Evaluation.Status.Model))
    Try
      Dim bFoundItems As Boolean = False

      'Add CommentStatuses
      For Each cmtStat As Evaluation.Status.Model In statDict.Values
        Dim CommentStatusExtText As String = CommentStatusEntry(cmtStat)
        ' The item key is the status Id, which cboDocCmtStat_SelectedIndexChanged reads back
        ' through m_Key to find the matching status.
        Dim itm As New ComboBoxItem(CommentStatusExtText, cmtStat.Id, cmtStat.IconImage)
        cboDocCmtStat.Items.Add(itm)
        bFoundItems = True
      Next
      ' Width is adapted only when at least one status was added, so an empty dictionary leaves
      ' the combo box as it was.
      If bFoundItems Then cboDocCmtStat.AdaptWidthToText()

    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub


  ''' <summary>
  ''' Applies one checked state to every TaskItemStatButton on pnlTaskItemCtrls; the type test skips
  ''' any other controls on the panel.
  ''' </summary>
  Private Sub SetTaskItemStatBtnChecked(isChecked As Boolean)
    For Each c As Control In pnlTaskItemCtrls.Controls
      If TypeOf c Is TaskItemStatButton Then
        DirectCast(c, TaskItemStatButton).SetChecked(isChecked, False)
      End If
    Next
  End Sub


  ''' <summary>
  ''' sets the visibility of all TaskItemStatButtons
  ''' </summary>
  ''' <param name="isVisible"></param>
  ''' <remarks></remarks>
  Private Sub SetAllTaskItemStatBtnVisible(isVisible As Boolean)
    Try
      For Each c As Control In pnlTaskItemCtrls.Controls
        If TypeOf c Is TaskItemStatButton Then
          c.Visible = isVisible
        End If
      Next
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub


  ''' <summary>
  ''' Enables or disables every TaskItemStatButton on the panel.
  ''' </summary>
  Private Sub SetAllTaskItemStatBtnEnabled(isEnabled As Boolean)
    Try
      For Each c As Control In pnlTaskItemCtrls.Controls
        If TypeOf c Is TaskItemStatButton Then
          DirectCast(c, TaskItemStatButton).Enabled = isEnabled
        End If
      Next

      ' The workflow history button ignores isEnabled and depends only on whether a task item is
      ' loaded.
      btnWorkFlowHistory.Enabled = m_TaskItem IsNot Nothing
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Acts only in TaskProject start mode and leaves the button untouched in every other mode.
  ''' </summary>
  Private Sub SetTaskItemStatBtnEnabled(btn As TaskItemStatButton)

    If User.Login.StartMode <> User.InavStartType.TaskProject Then Return

    ' Finish, NotRelevant and Edit statuses are disabled; every other status type is enabled.
    If btn.TaskItemStat.Type = VelneZa.Tasks.TaskStatType.Finish OrElse
       btn.TaskItemStat.Type = VelneZa.Tasks.TaskStatType.NotRelevant OrElse
       btn.TaskItemStat.Type = VelneZa.Tasks.TaskStatType.Edit Then

      btn.Enabled = False
    Else
      btn.Enabled = True
    End If

  End Sub

  ''' <summary>
  ''' Wird ausgelöst wenn auf einen TaskItemStatButton geklickt wird
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="newCheckstate"></param>
  ''' <param name="cancel"></param>
  ''' <remarks></remarks>
  Private Sub btnTaskItemStatus_CheckedChanged(sender As Object, newCheckstate As Boolean, ByRef cancel As Boolean)

    ' The handler sets cancel to True whenever it has applied the checked state itself or refuses
    ' the change; paths that only raise ButtonClick leave it False.
    Try
      Dim btn As TaskItemStatButton = DirectCast(sender, TaskItemStatButton)

      ' In research mode the buttons behave like radio buttons: all are unchecked, then only the
      ' clicked one is re-checked when it was being checked.
      If User.Login.StartMode = User.InavStartType.ResearchTask Then

        For Each c As Control In pnlTaskItemCtrls.Controls
          If TypeOf c Is TaskItemStatButton Then
            DirectCast(c, TaskItemStatButton).SetChecked(False, False)
          End If
        Next
        If newCheckstate = False Then
          ' Unchecking removes the patent from the active research task; checking adds it with the
          ' clicked button's status ID.
          VelneZa.Tasks.Research.ResearchTaskManager.RemovePatent(VelneZa.Tasks.TaskManager.ActiveTask.Id, meDocId)
          btn.SetChecked(False, False)
        Else
          VelneZa.Tasks.Research.ResearchTaskManager.AddPatent(VelneZa.Tasks.TaskManager.ActiveTask.Id, meDocId, btn.TaskItemStat.ID)
          btn.SetChecked(True, False)
        End If
        RaiseEvent TaskItemStatChanged()
        cancel = True
        ' Only a check moves on to the next document, and MoveForward first saves pending edits.
        If newCheckstate = True Then MoveForward()

      ElseIf User.Login.StartMode = User.InavStartType.TaskProject Then

        ' With no task item loaded the click is ignored and cancel stays False.
        If m_TaskItem Is Nothing Then Return

        ' A task item already marked NotRelevant rejects every click.
        If m_TaskItem.Stat.Type = VelneZa.Tasks.TaskStatType.NotRelevant Then
          cancel = True
        Else
          If newCheckstate = True Then

            ' The item's existing status comment is passed along, so it stays with the new status.
            Dim changeReturn As VelneZa.Tasks.Items.XML.Parser.RelationResult = VelneZa.Tasks.Items.ItemManager.SetUserTaskItemStat(VelneZa.Tasks.TaskManager.ActiveTask.Id, meDocId, Projects.ProjectManager.ActiveProject.Id, btn.TaskItemStat.ID, m_TaskItem.StatCmt)

            ' On success the same exclusive-check pattern as in research mode runs before moving
            ' forward.
            If changeReturn.success Then
              For Each c As Control In pnlTaskItemCtrls.Controls
                If TypeOf c Is TaskItemStatButton Then
                  DirectCast(c, TaskItemStatButton).SetChecked(False, False)
                End If
              Next

              btn.SetChecked(True, False)

              RaiseEvent TaskItemStatChanged()
              cancel = True

              MoveForward()
            Else
              ' Result codes 1 and 2 route to the document comment action, and code 3 routes to
              ' the SgtAssign action; any other failure shows the returned message.
              If changeReturn.code = 1 OrElse changeReturn.code = 2 Then
                RaiseEvent ButtonClick(ButtonClickType.DocComment, meFamily(meDocId))
              ElseIf changeReturn.code = 3 Then
                RaiseEvent ButtonClick(ButtonClickType.SgtAssign, meFamily(meDocId))
              Else
                MsgBox(changeReturn.msg)
                cancel = True
              End If
            End If
          Else
            ' Unchecking is always refused in task project mode, so a status can only be replaced
            ' by checking another button.
            cancel = True
          End If
        End If

      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Saves the additional fields of the current document and reports the changed values to
  ''' listeners.
  ''' </summary>
  Private Sub SaveAdditionalFields()
    Dim pat = meFamily(meDocId)
    Dim addFldData As AdditionalFieldDataList = Nothing
    ' Save fills addFldData by reference; AddFldChanged is raised only when that list has entries.
    Dim returnErr As Boolean = tabAddFld.Save(meDocId, meMemId, User.Login.ActiveUser.Id, addFldData)
    If addFldData.Count > 0 Then
      RaiseEvent AddFldChanged(pat.FamId, meMemId, meDocId, addFldData)
    End If
    'added if, so reload will not be done when a module was activated
    If returnErr = False Then
      ' Values are reloaded only when Save returns False, as the comment above describes.
      tabAddFld.LoadAddFieldValues(meDocId)
    End If
    ' Clears the additional-field flag and both buttons, even when a status comment is still
    ' pending.
    m_AddFldChanged = False
    btnSaveAddFld.Enabled = False
    btnCnclAddFld.Enabled = False
  End Sub

  ''' <summary>
  ''' Saves only when one of the change flags is set. Answering No to the confirmation skips saving
  ''' but leaves both flags set.
  ''' </summary>
  Private Sub OnLeavePatent(Optional bWithConfirmation As Boolean = False)
    ' Save unsaved data of CommentArea and Evaluation Area
    If m_DocStatCommentChanged Or m_AddFldChanged Then

      Dim bSave As Boolean = True

      If bWithConfirmation Then
        If MsgBox(LngSelect.My.Resources.strings.QuestionSaveInput, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
          bSave = False
        End If
      End If

      'Speichern wenn nicht abgebrochen wurde
      If bSave Then

        ' Additional fields are saved before the status comment.
        If m_AddFldChanged Then
          SaveAdditionalFields()
        End If

        If m_DocStatCommentChanged Then
          'Bewertung 
          SaveDocStatComment()
        End If

      End If

    End If

  End Sub

  ''' <summary>
  ''' Saving happens before the Forward event so pending edits belong to the document being left.
  ''' </summary>
  Sub MoveForward(Optional bWithConfirmation As Boolean = False)
    OnLeavePatent(bWithConfirmation)
    RaiseEvent ButtonClick(ButtonClickType.Forward, meFamily(meDocId))
  End Sub

  Private Sub MoveBackward(Optional bWithConfirmation As Boolean = False)
    OnLeavePatent(bWithConfirmation)
    RaiseEvent ButtonClick(ButtonClickType.Back, meFamily(meDocId))
  End Sub

#Region "Document CommentArea"

  'Eine Bewertung (Stern) für alle
  Private Sub cboDocCmtStat_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDocCmtStat.SelectedIndexChanged
    ' -1 means no selection; setting SelectedIndex to -1 yields a Nothing item, and that takes the
    ' branch that clears the status.
    Try
      Dim iCmtStatId As Long = -1
      Dim itmData As ComboBoxItem = DirectCast(cboDocCmtStat.SelectedItem, ComboBoxItem)
      If Not itmData Is Nothing Then
        iCmtStatId = itmData.m_Key
      End If
      If iCmtStatId >= 0 Then
        'Bewertung gefunden
        For Each val As Evaluation.Status.Model In m_StatusDict.Values
          If val.ID = iCmtStatId Then
            m_AssignedDocStatus = val
            Exit For
          End If
        Next

        'Taste drücken erlaubt
        SetDocCommentStatusChanged(True)
      Else
        'Bewertung nicht gefunden
        m_AssignedDocStatus = Nothing
        SetDocCommentStatusChanged(False)
      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical)
    End Try
  End Sub


  Private Sub txtBoxComment_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBoxComment.TextChanged
    ' Only non-empty text marks a change; clearing the box does not reset the flag.
    If txtBoxComment.Text <> "" Then
      SetDocCommentStatusChanged(True)
    End If
  End Sub

  Private Sub btnShowAddFld_Click(sender As Object, e As EventArgs) Handles btnShowAddFld.Click
    Try
      ' Toggles visibility, but when the feature is not allowed the result is forced to False, so
      ' the button can only hide the area.
      _bAddFieldsVisible = Not _bAddFieldsVisible

      If INavOptions.ExtendedInterface.AllowAddFieldsFeature = False Then
        _bAddFieldsVisible = False
      End If

      splitDocCmt.Visible = _bAddFieldsVisible
      CommentArea.Visible = _bAddFieldsVisible

      ' Index 0 puts splitDocCmt at the front of Panel1's z-order.
      splitMain.Panel1.Controls.SetChildIndex(splitDocCmt, 0)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Keeps the Save and Cancel buttons in step with the additional-field flag.
  ''' </summary>
  Private Sub SetAddFldChange(isChanged As Boolean)
    btnCnclAddFld.Enabled = isChanged
    btnSaveAddFld.Enabled = isChanged
    m_AddFldChanged = isChanged
  End Sub


  'Enable/Disable Bewertung
  Private Sub SetDocCommentStatusChanged(bChanged As Boolean)
    ' Save and Cancel stay enabled while either the comment area or the additional fields have
    ' pending changes.
    btnCnclAddFld.Enabled = bChanged Or m_AddFldChanged
    btnSaveAddFld.Enabled = bChanged Or m_AddFldChanged
    ' The comment box is usable only while a status change is pending.
    txtBoxComment.Enabled = bChanged
    If bChanged Then
      If txtBoxComment.Text.Length = 0 Then
        txtBoxComment.GreyedText = LngSelect.ExtendedInterface.Comment
      End If
      ' The greyed hint is set again when the flag switches from False to True.
      If bChanged <> m_DocStatCommentChanged Then
        txtBoxComment.GreyedText = LngSelect.ExtendedInterface.Comment
      End If
    Else
      ' The text is wiped only when no status is assigned, so a comment under an assigned status
      ' survives.
      If IsNothing(m_AssignedDocStatus) Then
        txtBoxComment.Text = ""
      End If
    End If
    m_DocStatCommentChanged = bChanged
  End Sub


#Region "default"

  'reset the comment text and the Combobox
  Private Sub ClearDocCommentStatus()
    ' When an item was selected, setting the index to -1 raises SelectedIndexChanged, which clears
    ' m_AssignedDocStatus.
    txtBoxComment.Clear()
    cboDocCmtStat.SelectedIndex = -1
  End Sub

  ''' <summary>
  ''' Discards edits in both areas: it reloads the stored field values, clears the flag and buttons,
  ''' and resets the comment and status.
  ''' </summary>
  Private Sub btnCnclAddFld_Click(sender As Object, e As EventArgs) Handles btnCnclAddFld.Click
    Try
      ' Auto Fill of Add Fields is possible only on family change
      tabAddFld.LoadAddFieldValues(meDocId)
      ' Disable Cancel and Save Button
      SetAddFldChange(False)

      'reset the comment text and the Combobox
      ClearDocCommentStatus()
      SetDocCommentStatusChanged(False)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Saves additional fields first; when no status comment is pending, the family table is
  ''' refreshed directly instead.
  ''' </summary>
  Private Sub btnSaveAddFld_Click(sender As Object, e As EventArgs) Handles btnSaveAddFld.Click
    Try
      If m_AddFldChanged Then
        SaveAdditionalFields()
      End If

      If m_DocStatCommentChanged Then
        SaveDocStatComment()
      Else
        UpdateFamilyTable(True)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Returns the status with the largest Value among the document's comments. Values 2, 5, 3 return
  ''' the status with 5, and the first one wins on ties. An empty list, or only values of 0 or
  ''' below, returns Nothing. A StatId missing from m_StatusDict throws KeyNotFoundException.
  ''' </summary>
  Private Function GetHighestCommentStatusOfDocument(docID As Integer, memID As Integer) As Evaluation.Status.Model

    'Status muss größere Zahl haben als der vorhrige, dann wird er gesetzt
    Dim cmtList As DocCommentList = ServerDocComment.GetCommentList(docID, memID)

    Dim prevStatVal As Integer = 0
    Dim highestStat As Evaluation.Status.Model = Nothing

    For Each stat As DocumentComment In cmtList.Values
      Dim newVal As Integer = m_StatusDict(stat.StatId).Value
      If newVal > prevStatVal Then
        prevStatVal = newVal
        highestStat = m_StatusDict(stat.StatId)
      End If
    Next

    Return highestStat

  End Function


  Private Sub SaveDocStatComment()

    'nur wenn wirklich etwas neu geändert wird: (Bewertung oder geänderter Kommentar)
    If Not (Not m_DocStatCommentChanged Or m_AssignedDocStatus Is Nothing) Then

      Try

        Dim pat = meFamily(meDocId)
        Dim statComment As String = txtBoxComment.Text
        ' The comment is stored against the document and member of the current family entry.
        Dim updateModel As Evaluation.Model = Evaluation.Manager.AddDocCmt(pat.DocId, pat.MemId, m_AssignedDocStatus, statComment)

        ' The comment list is read after AddDocCmt, and the highest status is passed alongside the
        ' one just assigned.
        Dim highestStatus As Evaluation.Status.Model = GetHighestCommentStatusOfDocument(pat.DocId, pat.MemId)

        RaiseEvent DocCommentStatusChanged(pat.FamId, pat.MemId, pat.DocId, updateModel.ID, m_AssignedDocStatus, highestStatus, False)
        MeGlob.Glob1.ViewHandler.SetDocNoIco()

        'Update ControlArea and Status Button
        m_DocStatCommentChanged = False
        btnCnclAddFld.Enabled = False
        btnSaveAddFld.Enabled = False

      Catch ex As Exception
        MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
      End Try

    End If

  End Sub

#End Region

#End Region

  ''' <summary>
  ''' The menu is built once and reused; its items are recognised by Name in mDocNoMenu_ItemClicked,
  ''' and it opens just below LabelDocNo.
  ''' </summary>
  Private Sub ShowDocNoMenu()
    If mDocNoMenu Is Nothing Then
      mDocNoMenu = New SipContextMenu()
      mDocNoMenu.Items.Add(LngSelect.My.Resources.strings.copy).Name = "itmCopy"
      mDocNoMenu.Items.Add(LngSelect.My.Resources.strings.copyLink).Name = "itmLinkCopy"
    End If

    mDocNoMenu.Show(Me.LabelDocNo, 0, LabelDocNo.Height)
  End Sub

  Private Sub mDocNoMenu_ItemClicked(sender As Object, srcCtrl As System.Windows.Forms.Control, e As ToolStripItemClickedEventArgs) Handles mDocNoMenu.ItemClicked
    Try
      If e.ClickedItem.Name = "itmCopy" Then
        ' Prefers the full document number and falls back to the label text when m_DocNo is not
        ' set.
        If Not m_DocNo Is Nothing Then
          Windows.Forms.Clipboard.SetText(m_DocNo.FullDocNo)
        Else
          Windows.Forms.Clipboard.SetText(LabelDocNo.Text)
        End If
      ElseIf e.ClickedItem.Name = "itmLinkCopy" Then
        Windows.Forms.Clipboard.SetText(GetTaldeMexLink(meDocId))
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Link changes for documents outside meFamily are ignored; any positive count marks the document
  ''' as linked.
  ''' </summary>
  Private Sub DocLinkBrowser_LinkListChanged(docId As Long, cnt As Integer)
    Try

      If meFamily.ContainsKey(docId) Then
        meFamily(docId).HasDocLinks = cnt > 0
        SetHasLink(New SetHasLinkVal(cnt > 0))
        UpdateFamilyTable(False)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  Private Sub tabAddFld_SomethingChaged() Handles tabAddFld.SomethingChaged
    Try
      SetAddFldChange(True)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  Private Sub pnlTopRight_SizeChanged() Handles pnlTopRight.SizeChanged
    Try
      ' With _Min_SplitMainWidth 400 the threshold is 380, so an image 379 wide shows the show-all
      ' button.
      Dim maxImage As Integer = _Min_SplitMainWidth - 20
      'show this button when the image width is too small
      If picImage.Width < maxImage Then
        picImage.pnlShowAllBtn.Visible = True
      Else
        picImage.pnlShowAllBtn.Visible = False
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub


  Private Sub btnShowAllImgBtn_Click() Handles btnShowAllImgBtn.Click
    Try
      ' For example, width 1000, splitter 4 and minimum 400 give 596. Negative results are clamped
      ' to 0.
      Dim newSpDist As Integer = splitMain.Width - splitMain.SplitterWidth - _Min_SplitMainWidth
      If newSpDist < 0 Then newSpDist = 0
      splitMain.SplitterDistance = newSpDist
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' We start the clever search and pass over the region or classification around the DocNo
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub itmCleverSearch_Click(sender As Object, e As EventArgs)
    Try
      RaiseEvent StartCleverSearch(meDocId, meMemId)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Marshals onto the form's thread and waits there, so callers on other threads can step images.
  ''' </summary>
  Public Overloads Sub SelectNextImage()
    Invoke(New MethodInvoker(Sub() INV_SelectNextImage()))
  End Sub
  Public Overloads Sub SelectPrevImage()
    Invoke(New MethodInvoker(Sub() INV_SelectPrevImage()))
  End Sub

  Public Overloads Sub INV_SelectNextImage()
    Try
      ' Steps forward only while a next image exists; with 3 images at position 2 nothing happens.
      ' picImage and picMosaic move to the same index.
      Dim actIdx As Integer = picImage.ActImagePosition
      Dim countImages As Integer = picImage.Images.Count
      If (actIdx + 1) < countImages Then
        'change the position of the current image at position + 1
        Call picImage.SetActImagePosition(actIdx + 1)
        Call picMosaic.SetActImagePosition(actIdx + 1)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub
  Public Overloads Sub INV_SelectPrevImage()
    Try

      Dim actIdx As Integer = picImage.ActImagePosition
      ' Stops at the first image, position 0.
      If (actIdx - 1) >= 0 Then
        Call picImage.SetActImagePosition(actIdx - 1)
        Call picMosaic.SetActImagePosition(actIdx - 1)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub


#Region "Translation"

  Private Sub btnTranslation_Click(sender As Object, e As EventArgs) Handles btnTranslation.Click
    Try
      ' The language list is built once, on the first click.
      If _languages.Count = 0 Then
        InitLngLst()
      End If

      ' The dialog is created on first use and recreated after disposal; otherwise the same
      ' instance is reused.
      If meFormTranslation Is Nothing Then
        meFormTranslation = New FormTranslation(Me._languages)
      End If

      If meFormTranslation.IsDisposed Then
        meFormTranslation = New FormTranslation(Me._languages)
      End If

      If meFormTranslation.ShowDialog() = Windows.Forms.DialogResult.OK Then
        ' The loading circle shown here is hidden again by SetTranslationStatus.
        HostLoadingCircle.Visible = True
        ' The label's current text is captured before it is replaced with the full number, and
        ' that earlier text goes to DownloadTranslation.
        Dim tmp As String = LabelDocNo.Text
        If Not IsNothing(m_DocNo) Then
          LabelDocNo.Text = m_DocNo.FullDocNo
        End If

        MeGlob.Glob1.ViewHandler.DownloadTranslation(meFormTranslation.GetTranslationLanguage(), meFormTranslation.chkTitle.Checked, meFormTranslation.chkAbst.Checked, meFormTranslation.chkClaim.Checked, meFormTranslation.chkDsc.Checked, tmp)
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub


  Private Sub InitLngLst()
    ' Keys run 0 to n-1 in the order the codes appear in the option string.
    Dim lng As String = ServerUserOptions.UserOptions.ValStr("G_Trans_Lng")

    Dim lngString() As String = SplitLanguage(lng).ToArray()

    For i As Integer = 0 To lngString.Count - 1
      _languages.Add(CLng(i), lngString(i))
    Next
  End Sub
  ''' <summary>
  ''' Reads two-character codes, each followed by one separator. For "de,en, fr": "de" is taken and
  ''' "en, fr" remains, then "en" is taken and the trimmed rest "fr" is exactly two characters and
  ''' is added. A leftover of length 0 or 1 is dropped.
  ''' </summary>
  Private Function SplitLanguage(lngStr As String) As List(Of String)
    Dim lngLst As List(Of String) = New List(Of String)()
    While lngStr.Length >= 3
      lngLst.Add(lngStr.Substring(0, 2))
      lngStr = lngStr.Substring(3, lngStr.Length - 3)
      lngStr = lngStr.Trim()
    End While
    If lngStr.Length = 2 Then
      lngLst.Add(lngStr)
    End If

    Return lngLst
  End Function


  ''' <summary>
  ''' After the for each loop in g.Viewhandler.DownloadTranslation the Translation Status is set to false
  ''' The 'Loading Icon' is released (set to Visible = false)
  ''' </summary>
  ''' <param name="v"></param>
  ''' <remarks></remarks>
  Private Sub SetTranslationStatus(v As SetTransStatusValue)
    ' Success hides the circle. A failure with a message hides it and reports the error. A failure
    ' with no message changes nothing, so the circle stays visible.
    If v.Status = True Then
      ' The InvokeRequired test lets this run from whatever thread reports the status.
      If HostLoadingCircle.InvokeRequired Then
        HostLoadingCircle.Invoke(New MethodInvoker(Sub() InvokeTranslationInvisible))
      Else
        HostLoadingCircle.Visible = False
      End If
    ElseIf v.Status = False AndAlso Not String.IsNullOrEmpty(v.ErrMsg) Then
      If HostLoadingCircle.InvokeRequired Then
        HostLoadingCircle.Invoke(New MethodInvoker(Sub() InvokeTranslationInvisible))
      Else
        HostLoadingCircle.Visible = False
      End If
      MsgBox("Document: " & v.Doc & " Translation Error: " & v.ErrMsg)
    End If
  End Sub


  Private Sub InvokeTranslationInvisible()
    HostLoadingCircle.Visible = False
  End Sub

#End Region

  ''' <summary>
  ''' Handles ResizeEnd, so it runs once after the user finishes resizing rather than at every size
  ''' step.
  ''' </summary>
  Private Sub FormPatentView_Resize(sender As Object, e As EventArgs) Handles Me.ResizeEnd
    Try
      txtPatentInfo.UpdateScrollbarAfterResize()
      AdaptCommentArea()
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Walks the whole control tree recursively, and ControlAdded lets Ctrl_ControlAdded react to
  ''' controls added later. Calling it again on the same control attaches the handlers a second
  ''' time.
  ''' </summary>
  Private Sub AddClickHandlers(c As Control)
    AddHandler c.ControlAdded, AddressOf Ctrl_ControlAdded
    AddHandler c.Click, AddressOf Ctrl_Click
    For Each o As Control In c.Controls
      AddClickHandlers(o)
    Next
  End Sub

End Class
