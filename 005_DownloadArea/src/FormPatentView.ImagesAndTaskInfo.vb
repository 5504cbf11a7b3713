' Handles the patent view's task and comment dialogs, steps a family member through the active
' research task's statuses, loads figure pages into the image and mosaic controls while driving a
' text progress bar, and resizes header labels. SetAllImages and ClearMultipageImage share
' ImageLockObj and the breakup flag: clearing raises breakup before taking the lock, so a load in
' progress stops at its next page check and releases the lock. SetAllImages makes every change to
' the image controls and the progress bar through Invoke. Handlers catch their own exceptions and
' show them in a message box rather than letting them propagate.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports ActionItems
Imports ActionItems.ViewModels
Imports AddFldPanels
Imports ApplicantClass2
Imports Common
Imports Common.Controls
Imports Deal.SIP.Document
Imports DocumentLinkBrowser
Imports FamilyView
Imports RentaRia
Imports InavOptions
Imports InavOptionsUi
Imports INPADOC
Imports KeyWords
Imports LngSelect.INPADOC
Imports LngSelect
Imports SIP.Core
Imports VelneZa
Imports VelneZa.Evaluation
Imports VelneZa.Exceptions
Imports VelneZa.Flags
Imports VelneZa.PatDownload
Imports VelneZa.User
Imports SipTextSearch
Imports SIPFamilyChart
Imports VelneZa.Tasks
Imports VelneZa.Tasks.Items
Imports VelneZa.Tasks.Research
Imports System.Windows.Forms
Imports System.Windows.Markup

Partial Public Class FormPatentView
    Inherits RentaRia.InavBaseForm

    ''' <summary>
    ''' Each control added directly to the form is passed to AddClickHandlers; a failure there is
    ''' reported in an error box and the control is still added.
    ''' </summary>
    Private Sub Ctrl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        Try
            AddClickHandlers(e.Control)
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children of the form are checked, so a CommentTextBox that sits inside a panel
    ''' or other container is not visited by this loop.
    ''' </summary>
    Private Sub Ctrl_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            'Close all Commenttextboxes by Clicking outside
            For Each ctrl As Control In Me.Controls
                If TypeOf (ctrl) Is CommentTextBox Then
                    CType(ctrl, CommentTextBox).CloseTextBox()
                End If
            Next
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the rows of the task info window as a flat list in which header rows come before the
    ''' status rows they introduce, then shows it modally.
    ''' </summary>
    Private Sub btnTaskInfo_Click(sender As Object, e As EventArgs) Handles btnTaskInfo.Click
        Dim menuButtonData As List(Of TaskEditInfoModel) = Nothing
        Dim window As WindowTaskEditInfo = Nothing
        Try
            window = New WindowTaskEditInfo
            menuButtonData = New List(Of TaskEditInfoModel)
            ' Regular mode has no task headers or task statuses and lists every comment status.
            ' Other modes list only the statuses configured on the active task.
            If User.Login.StartMode <> InavStartType.Regular Then
                menuButtonData.Add(New TaskEditInfoModel(Nothing, "Aufgaben", TaskEditInfoModelType.Header))
                For Each stat In TaskStatusManager.GetTaskStatus().Values
                    ' With no active task the "Aufgaben" header is still added but gets no status
                    ' rows beneath it.
                    If TaskManager.ActiveTask IsNot Nothing AndAlso TaskManager.ActiveTask.Status.Contains(stat.ID) Then
                        menuButtonData.Add(New TaskEditInfoModel(stat.Icon, stat.Text, TaskEditInfoModelType.TaskStat))
                    End If
                Next
            End If
            menuButtonData.Add(New TaskEditInfoModel(Nothing, "Kommentare", TaskEditInfoModelType.CmtHeader))
            If User.Login.StartMode <> InavStartType.Regular Then
                ' Outside Regular mode, comment statuses are listed only for a research task, and
                ' only those whose Id is a key of its DocCmtStatus.
                If TaskManager.ActiveTask IsNot Nothing AndAlso TaskManager.ActiveTask.Type = BaseTask.TaskType.ResearchTask Then
                    'add "DocCommentTask.Status"
                    For Each stat In m_StatusDict.Values
                        Dim research As VelneZa.Tasks.Task = DirectCast(TaskManager.ActiveTask, VelneZa.Tasks.Task)
                        If research.DocCmtStatus.ContainsKey(stat.Id) Then
                            menuButtonData.Add(New TaskEditInfoModel(stat.Icon, stat.Text, TaskEditInfoModelType.DocCmt))
                        End If
                    Next
                End If
            Else
                For Each stat In m_StatusDict.Values
                    menuButtonData.Add(New TaskEditInfoModel(stat.Icon, stat.Text, TaskEditInfoModelType.DocCmt))
                Next
            End If
            window.DataContext = New TaskEditInfoViewModel(menuButtonData)
            window.ShowDialog()
        Catch ex As Exception
            MsgBox("Error in handler btnTaskInfo.Click: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' switches sipPatentMember.TaskStatId
    ''' </summary>
    Private Sub SwitchReserchTaskStat(ByVal docId As Long)
        ' A docId that is not in the family table leaves everything unchanged and raises no event.
        If meFamily.ContainsKey(docId) Then
            Dim patMem As SipPatentMember = meFamily.Item(docId)

            Dim researchTask As VelneZa.Tasks.BaseTask = VelneZa.Tasks.TaskManager.ActiveTask

            Dim taskStats As New List(Of TaskStat)
            ' Status IDs with no registered TaskStat are skipped, so they can never be the target
            ' of a step.
            For Each id In researchTask.Status
                Dim stat = TaskStatusManager.GetTaskStatus(id)
                If stat IsNot Nothing Then
                    taskStats.Add(stat)
                End If
            Next

            taskStats = taskStats.OrderBy(Function(s) s.Value).ToList

            ' Only a positive TaskStatId counts as an assigned status.
            If patMem.TaskStatId > 0 Then
                ' If the current ID is not among the task's statuses, cur stays -1 and the next
                ' step picks taskStats(0), just like an unassigned member.
                Dim cur As Integer = -1
                For Each stat In taskStats
                    If stat.ID = patMem.TaskStatId Then
                        cur = taskStats.IndexOf(stat)
                    End If
                Next
                If taskStats.Count = cur + 1 Then
                    patMem.TaskStatId = -1
                Else
                    patMem.TaskStatId = taskStats(cur + 1).ID
                End If
            Else
                ' With no statuses configured, the ID keeps its non-positive value, so the patent
                ' is removed from the task below.
                If taskStats.Count > 0 Then patMem.TaskStatId = taskStats(0).ID
            End If

            ' A positive ID is written to the research task; any other value removes the patent
            ' from it.
            If patMem.TaskStatId > 0 Then
                Research.ResearchTaskManager.AddPatent(researchTask.ID, docId, patMem.TaskStatId)
            Else
                Research.ResearchTaskManager.RemovePatent(researchTask.ID, docId)
            End If

            ' The family table is refreshed before listeners hear of the change.
            UpdateFamilyTable()

            RaiseEvent TaskItemStatChanged()
        End If
    End Sub

#Region "FamilyImages evaluation"

    Private Sub btnTaskCmtInfo_Click(sender As Object, e As EventArgs) Handles btnTaskCmtInfo.Click
        Try
            ' Opening the history also stops the fading of the info button and restores its plain
            ' icon.
            If m_TaskItem Is Nothing = False Then
                _fadingTimer.Stop()
                btnTaskCmtInfo.Image = My.Resources.Resources.Info
                _taskCmtInfoIsFaded = False

                Dim window As New TaskCommentHistoryWindow(New TaskCommentHistoryViewModel(m_TaskItem.Comments))
                window.ShowDialog()
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The history view model is created once and reloaded on each click; any earlier history
    ''' window is closed, so at most one is open, and the new one is shown modeless.
    ''' </summary>
    Private Sub btnWorkFlowHistory_Click(sender As Object, e As EventArgs) Handles btnWorkFlowHistory.Click
        Try
            If m_workFlowHistory Is Nothing Then
                m_workFlowHistory = New WorkFlowHistoryWindowViewModel
            End If
            m_workFlowHistory.Load(Me.meDocId, m_TaskItem.TaskId)

            If m_workFlowWindow IsNot Nothing Then m_workFlowWindow.Close()
            m_workFlowWindow = New ActionItems.Windows.WorkflowHistoryWindow(m_workFlowHistory)
            m_workFlowWindow.Show()
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "FamilyImages"

    ''' <summary>
    ''' Appends pages after the images already shown, so indices and totals start from the current
    ''' count. Example: with 3 images present and 5 new pages, the pages go to indices 3 to 7 and
    ''' the progress text runs from 4/8 to 8/8.
    ''' </summary>
    Private Sub SetAllImages(ByVal ByteImages As AllFiguresQueryResult)
        Try
            'adding all figures to the pic control
            picImage.DisableSaveButton()

            SyncLock ImageLockObj
                Dim imgStart As Integer
                Dim imgCount As Integer
                Dim imgExist As Boolean
                imgStart = picImage.Images.Count
                imgExist = True

                ' A missing or empty result still updates the total, shows the no-further-images
                ' text and enables saving; the Return below also leaves the SyncLock, which
                ' releases the lock.
                If ByteImages Is Nothing OrElse ByteImages.Pages Is Nothing OrElse ByteImages.Pages.Count = 0 Then
                    Invoke(Sub()
                               SetProgressBarOnNoImG()
                           End Sub)
                    picImage.EnableSaveButton()
                    imgCount = 0
                    imgExist = False
                Else
                    imgCount = ByteImages.Pages.Count
                End If
                Dim imgTotal As Integer = imgStart + imgCount
                Invoke(Sub() picImage.TotalImageCount = imgTotal)
                If Not imgExist Then
                    Return
                End If

                Dim imagearr(imgCount - 1) As Image
                Dim imgIndex As Integer = imgStart
                Dim imgArrIndex As Integer = 0

                Dim ms As MemoryStream = Nothing
                ' Up to 20 pages are all decoded before any is added to the controls; larger
                ' results are decoded and added one page at a time.
                If ByteImages IsNot Nothing And imgCount > 0 And imgCount <= 20 Then
                    Dim imgArrayIndex As Integer = 0

                    For Each imgPage In ByteImages.Pages
                        ' breakup is raised by ClearMultipageImage, so the load stops early when
                        ' the view is cleared.
                        If breakup Then
                            Exit For
                        End If
                        ms = New MemoryStream(imgPage.ImageData)
                        Dim img As Image = Image.FromStream(ms)
                        imagearr(imgArrayIndex) = img
                        imgArrayIndex += 1
                    Next

                    For Each img In imagearr
                        If breakup Then
                            Exit For
                        End If

                        ' Invoke waits for the delegate to finish, so the lambdas read imgIndex
                        ' and imgArrIndex before the increments below.
                        Invoke(Sub() picMosaic.Images.Add(imgIndex, imagearr(imgArrIndex)))
                        Invoke(Sub() picImage.Images.Add(imgIndex, imagearr(imgArrIndex)))
                        Invoke(Sub() updateProgressBar(imgIndex + 1, imgTotal))

                        imgIndex += 1
                        imgArrIndex += 1

                    Next
                Else
                    For Each imgPage In ByteImages.Pages
                        If breakup Then
                            Exit For
                        End If
                        ms = New MemoryStream(imgPage.ImageData)
                        Dim img As Image = Image.FromStream(ms)
                        Invoke(Sub() picMosaic.Images.Add(imgIndex, img))
                        Invoke(Sub() picImage.Images.Add(imgIndex, img))

                        Invoke(Sub() updateProgressBar(imgIndex + 1, imgTotal))
                        imgIndex += 1
                        imgArrIndex += 1
                    Next
                End If

                If imgCount > 0 Then
                    ' After a non-empty load both controls jump to the first image.
                    Invoke(Sub() picMosaic.SetActImagePosition(1))
                    Invoke(Sub() picImage.SetActImagePosition(1))
                End If
            End SyncLock
            picImage.EnableSaveButton()

        Catch Outex As OutOfMemoryException
            Dim mess As String = ""
            mess = LngSelect.My.Resources.strings.notEnoughMemoryToDisplayAllPages
            Invoke(Sub() SetProgressBarOnError(mess))
        Catch ex As Exception
            Invoke(Sub() SetProgressBarOnError("Error: " & ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Shows val/maxVal as text and fills green in proportion. Example: 3 of 8 gives 37.5, which
    ''' Convert.ToInt32 rounds to the even value 38; a zero maxVal leaves the bar empty.
    ''' </summary>
    Private Sub updateProgressBar(ByVal val As Integer, ByVal maxVal As Integer)
        prgImg.RedPercent = 0
        prgImg.GreenPercent = 0
        prgImg.GrayPercent = 0
        prgImg.Text = val.ToString & "/" & maxVal.ToString
        If maxVal > 0 Then
            prgImg.GreenPercent = System.Convert.ToInt32(val / maxVal * 100)
        End If
    End Sub

    Private Sub SetProgressBarOnNoImG()
        prgImg.Text = LngSelect.My.Resources.strings.noFurtherImages
        ' Position 0 is passed to the image control here, while a finished load sets position 1.
        picImage.SetActImagePosition(0)
    End Sub

    ''' <summary>
    ''' A full red bar with the message as its text marks a failed load.
    ''' </summary>
    Public Sub SetProgressBarOnError(ByVal message As String)
        prgImg.RedPercent = 100
        prgImg.GreenPercent = 0
        prgImg.GrayPercent = 0
        prgImg.Text = message
    End Sub

    Private Sub ClearMultipageImage()
        Try
            ' Set before taking the lock, so a running SetAllImages can leave its loop and release
            ' the lock; the Finally resets it so later loads are not stopped.
            breakup = True
            SyncLock ImageLockObj
                Invoke(Sub() picImage.Images.Clear())
            End SyncLock
        Catch ex As Exception
            Throw ex
        Finally
            breakup = False
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Clears the text selection in each list that does not have focus, then resets the header
    ''' captions and widths for the new layout.
    ''' </summary>
    Private Sub tableLayoutFiledPub_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tableLayoutFiledPub.Resize
        If Me.lstApplicant.Focused = False Then
            Me.lstApplicant.SelectionLength = 0
        End If
        If Me.lstCpc.Focused = False Then
            Me.lstCpc.SelectionLength = 0
        End If
        If Me.lstInventor.Focused = False Then
            Me.lstInventor.SelectionLength = 0
        End If
        If Me.lstIpc.Focused = False Then
            Me.lstIpc.SelectionLength = 0
        End If

        'LabelDocNo
        Dim iImageWidth As Integer
        iImageWidth = 0
        If Me.picDocNoIco.Image IsNot Nothing Then
            iImageWidth = Me.picDocNoIco.Width
        End If
        ' The document number label takes the panel width, less the icon width only when an icon
        ' is shown.
        Me.LabelDocNo.Width = Me.pnlDocNo.Width - iImageWidth

        Dim strDefaultText As String

        strDefaultText = LngSelect.ExtendedInterface.Filed & ":"
        RefreshLabelSizeAndText(Me.lblFiled, strDefaultText)

        strDefaultText = LngSelect.ExtendedInterface.Opposition & ":"
        RefreshLabelSizeAndText(Me.lblOpposition, strDefaultText)

        strDefaultText = LngSelect.ExtendedInterface.Applicant & ":"
        RefreshLabelSizeAndText(Me.lblApplicant, strDefaultText)

        strDefaultText = FirstCharUp(LngSelect.ExtendedInterface.Published) & ":"
        RefreshLabelSizeAndText(Me.lblPub, strDefaultText)

        strDefaultText = "IPC/CPC" & ":"
        RefreshLabelSizeAndText(Me.lblIpc, strDefaultText)

        strDefaultText = LngSelect.ExtendedInterface.Inventor & ":"
        RefreshLabelSizeAndText(Me.lblInventor, strDefaultText)
    End Sub

    ''' <summary>
    ''' Sets the caption and makes the label exactly as wide as TextRenderer measures the text in
    ''' the label's font.
    ''' </summary>
    Private Sub RefreshLabelSizeAndText(ByVal Label As Label, ByVal strDefaultText As String)
        Using g As System.Drawing.Graphics = Label.CreateGraphics
            Label.Text = strDefaultText
            Dim size As Size = TextRenderer.MeasureText(strDefaultText, Label.Font)
            Dim iWidth As Integer = size.Width

            Label.Width = iWidth
        End Using
    End Sub

    ''' <summary>
    ''' Does the same selection clearing as the Resize handler, without the label layout.
    ''' </summary>
    Private Sub tableLayoutFiledPub_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tableLayoutFiledPub.SizeChanged
        If Me.lstApplicant.Focused = False Then
            Me.lstApplicant.SelectionLength = 0
        End If
        If Me.lstCpc.Focused = False Then
            Me.lstCpc.SelectionLength = 0
        End If
        If Me.lstInventor.Focused = False Then
            Me.lstInventor.SelectionLength = 0
        End If
        If Me.lstIpc.Focused = False Then
            Me.lstIpc.SelectionLength = 0
        End If

    End Sub

#Region "Shortcuts"
#End Region

#Region "AddFld"
    Public Delegate Sub AddFldChangedEventHandler(ByVal famId As Long, ByVal memId As Long, ByVal docId As Long, ByVal chngAddFldData As VelneZa.AdditionalFieldDataList)
#End Region

#Region "Tooltips"
    ''' <summary>
    ''' The full document number is shown as a tooltip only once m_DocNo is set; otherwise hovering
    ''' changes nothing.
    ''' </summary>
    Private Sub LabelDocNo_MouseHover(sender As Object, e As EventArgs) Handles LabelDocNo.MouseHover
        If m_DocNo IsNot Nothing Then
            _Tooltip1.SetToolTip(LabelDocNo, m_DocNo.FullDocNo)
        End If
    End Sub
#End Region
End Class
