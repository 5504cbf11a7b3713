' Hosts a WPF task picker inside a WinForms search block and turns the chosen task (or research
' task) and its ticked statuses into a search. The view model `_vm` is made in the constructor and
' handed to the WPF control in CreateControls, so the control and the block share one selection
' state. CheckIsEmpty, GetSearch and MakeGlobXML all branch on the view model's search type to
' pick between the task and research-task sets. OpenGlobal reads back what MakeGlobXML wrote,
' restoring the search type before selecting the task and statuses. ClearBlock resets both sets
' whatever the current type is.
Imports SearchArea.DownLoadCommon
Imports SearchArea.SearchCommon
Imports System.Windows.Forms.Integration
Imports SIP.Core.Tasks
Imports VmBlocks = SIP.Core.Search.ViewModels.Blocks
Imports CtrlBlocks = SIP.Core.Search.Controls.Blocks
Imports SIP.Core
Imports System.Collections.ObjectModel
Imports System.Windows

Public Class SBTask
    Inherits BaseSearchBlock

#Region "Private Variables"
    Private _wpfHost As ElementHost
    Private _vm As VmBlocks.Task
    Private _TaskCtrl As CtrlBlocks.Task
#End Region

#Region "Control Creation"
    Public Sub New()
        MyBase.New(False)
        ' One view model per block; the same instance is later passed to the WPF control, so the
        ' user's picks are read from here.
        _vm = New VmBlocks.Task()
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LngSelect.My.Resources.strings.task
        ' Expanded and collapsed titles are the same text, so collapsing the block leaves the
        ' title unchanged.
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand
    End Sub

    Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
        MyBase.SetSize(inSmallHeight, inBigHeight)
    End Sub

    Protected Overrides Sub CreateControls()
        ' The size and location given here are overridden by the Fill docking set below.
        _wpfHost = MakeCtrl(New ElementHost(), "wpfHost", New System.Drawing.Size(450, 150), New System.Drawing.Point(155, 4), 0)
        _wpfHost.Dock = DockStyle.Fill
        _TaskCtrl = New CtrlBlocks.Task(_vm)
        _wpfHost.Child = _TaskCtrl
        _wpfHost.Dock = DockStyle.Fill
        _wpfHost.AutoSize = True
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(_wpfHost)
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        ' ActualHeight stays 0 until WPF has measured the control, so the host height is left
        ' alone until then.
        If _TaskCtrl IsNot Nothing AndAlso _TaskCtrl.ActualHeight > 0 Then
            ' The host is made twice the control's measured height; CInt rounds the Double, so
            ' 120.6 becomes 121 and the host 242.
            _wpfHost.Height = 2 * CInt(_TaskCtrl.ActualHeight)
        End If
    End Sub
#End Region

#Region "SearchBase Interface - Required Methods"
    ''' <summary>
    ''' Only the selected task of the active search type is checked; statuses do not count here.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        If _vm.SearchType = VmBlocks.Task.TaskSearchType.Task Then
            If _vm.SelectedTask Is Nothing Then
                CheckIsEmpty = True
            Else
                CheckIsEmpty = False
            End If
        Else
            If _vm.SelectedResearchTask Is Nothing Then
                CheckIsEmpty = True
            Else
                CheckIsEmpty = False
            End If

        End If
    End Function

    Protected Overrides Sub CheckIsValid()
        If _vm.SearchType = VmBlocks.Task.TaskSearchType.Task Then
            CheckTaskIsValid(_vm.SelectedTask, _vm.TaskStatus)
        Else
            CheckTaskIsValid(_vm.SelectedResearchTask, _vm.ResearchTaskStatus)
        End If
    End Sub

    ''' <summary>
    ''' Throws when no task is given, or when the status list is Nothing, empty, or has no entry
    ''' ticked by the user.
    ''' </summary>
    Private Sub CheckTaskIsValid(task As BaseTaskViewModel, status As ObservableCollection(Of TaskStatusViewModel))
        If task Is Nothing Then
            Throw New Exception("No task selected")
        Else
            Dim isBlnSel As Boolean = False
            If status IsNot Nothing Then
                For Each stat In status
                    If stat.UserSelected Then
                        isBlnSel = True
                        Exit For
                    End If
                Next
            End If
            If Not isBlnSel Then Throw New Exception("No task status selected")
        End If
    End Sub

    Public Overrides Sub ClearBlock()
        ' Unticks the statuses of every task in the list, not just the selected one, so no stale
        ' ticks remain when another task is picked.
        If _vm.Tasks IsNot Nothing Then
            For Each task As TaskViewModel In _vm.Tasks
                For Each stat In task.TaskStatus
                    stat.UserSelected = False
                Next
            Next
        End If

        _vm.SelectedTask = Nothing

        If _vm.ResearchTasks IsNot Nothing Then
            For Each task As ResearchTaskViewModel In _vm.ResearchTasks
                For Each stat In task.TaskStatus
                    stat.UserSelected = False
                Next
            Next
        End If

        _vm.SelectedResearchTask = Nothing
    End Sub

    Public Overrides Function GetSearch() As SearchBase
        ' Throws before anything is built, so the selected task used below is never Nothing and at
        ' least one status id is collected.
        CheckIsValid()
        Dim theSrch As New TaskSearch()
        theSrch.SearchType = _vm.SearchType

        If theSrch.SearchType = VmBlocks.Task.TaskSearchType.Task Then
            theSrch.TaskId = _vm.SelectedTask.Id
            For Each status In _vm.TaskStatus
                If status.UserSelected Then
                    ' Status ids are added in the collection's order.
                    theSrch.StatLst.Add(status.Id)
                End If
            Next
        Else
            theSrch.TaskId = _vm.SelectedResearchTask.Id
            For Each status In _vm.ResearchTaskStatus
                If status.UserSelected Then
                    theSrch.StatLst.Add(status.Id)
                End If
            Next
        End If
        ' The whole-family flag comes from the base block, not from the view model.
        theSrch.FullFamily = IncludeWholeFam
        Return theSrch
    End Function


    Protected Overrides Sub MakeGlobXML(prs As Parse, pos As Integer, makeShort As Boolean)
        Dim lstL As New List(Of Long)
        If _vm.SearchType = VmBlocks.Task.TaskSearchType.Task Then
            For Each status In _vm.TaskStatus
                If status.UserSelected Then
                    lstL.Add(status.Id)
                End If
            Next
        Else
            For Each status In _vm.ResearchTaskStatus
                If status.UserSelected Then
                    lstL.Add(status.Id)
                End If
            Next
        End If
        ' Joins the ids with commas, e.g. ids 3 and 7 give "3,7"; no ticked statuses give an empty
        ' string. `isfirst` is True once an id has been written.
        Dim sb As New System.Text.StringBuilder
        Dim isfirst As Boolean = False
        For Each ls In lstL
            If isfirst Then sb.Append(",")
            sb.Append(ls)
            isfirst = True
        Next


        prs.xmlSrch.AddBrk(pos, "TaskSearch")
        prs.xmlSrch.AddCol("TaskSearch", 0L, xmlSearch.compareType.xsEqual)
        If _vm.SearchType = VmBlocks.Task.TaskSearchType.Task Then
            prs.xmlSrch.AddMoreAttribute("taskid", _vm.SelectedTask.Id.ToString())
        Else
            prs.xmlSrch.AddMoreAttribute("taskid", _vm.SelectedResearchTask.Id.ToString())
        End If

        prs.xmlSrch.AddMoreAttribute("statlst", sb.ToString())
        ' The enum's name is written, which OpenGlobal parses back with Enum.Parse.
        prs.xmlSrch.AddMoreAttribute("searchType", _vm.SearchType.ToString())
        prs.xmlSrch.AddMoreAttribute("wholefam", If(IncludeWholeFam, "1", "0"))
    End Sub


    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        ' The search node is expected as the first child of the document's first element.
        Dim xnode As System.Xml.XmlNode = xDoc.FirstChild.FirstChild
        Dim agnId As Integer = Integer.Parse(xnode.Attributes.GetNamedItem("taskid").Value)
        Dim statLst As String = xnode.Attributes.GetNamedItem("statlst").Value
        ' AddMoreAttribute writes attribute names in lower case, so "searchType" is read as
        ' "searchtype"; its value is the type's name.
        Dim aType As System.Xml.XmlAttribute = xnode.Attributes("searchtype")
        Dim typ As VmBlocks.Task.TaskSearchType
        If aType IsNot Nothing Then
            typ = CType([Enum].Parse(GetType(VmBlocks.Task.TaskSearchType), aType.Value), VmBlocks.Task.TaskSearchType)
            _vm.SetTaskSearchType(typ)
        Else
            ' Saved searches without a search type attribute are opened as plain task searches.
            _vm.SetTaskSearchType(VmBlocks.Task.TaskSearchType.Task)
        End If

        ' Only the value 1 turns whole family on; any other number turns it off.
        If Convert.ToInt32(xnode.Attributes.GetNamedItem("wholefam").Value) = 1 Then
            IncludeWholeFam = True
        Else
            IncludeWholeFam = False
        End If

        ' The search type has already been set above, before the task and its statuses are
        ' selected.
        _vm.SelectTask(agnId)
        Dim statusList As String() = statLst.Split(","c)
        For Each statusId In statusList
            ' Splitting an empty list gives one empty element, which is skipped here.
            If Not String.IsNullOrEmpty(statusId) Then
                _vm.SelectStatus(Long.Parse(statusId))
            End If
        Next

    End Sub
#End Region

End Class
