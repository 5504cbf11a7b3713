' Fills a FormTopIpc with a ranked table of IPC or CPC classes and drives its loading display.
' PrepareForm passes the parameters to the form, hides and empties the grid, increments FillRun
' and, for CPC, hides the level controls and realigns the top controls. BuildLoading places the
' progress bar and loading label. BuildClassList looks up the IPC entries for a batch of ClassEty
' ids and copies their names and texts into them, moving the gray progress toward 50. BuildColumns
' creates the five grid columns, using Invoke to add them on the UI thread when called from
' another thread.
Imports VelneZa.SpecificClasses.Analyse
Imports IxsaLix.Types
Imports VelneZa.Analyse
Imports IPCSelect

Public MustInherit Class ClassificationCreator
#Region "Properties"
    Protected Type As ClassType = ClassType.NotSet
    Protected FillRun As Integer ' counts the runs PrepareForm set up; a fill of an older run stops
    Private _svrTopClassification As ServerTopClassification
    Public ReadOnly Property SvrTopClassification() As ServerTopClassification
        Get
            ' Created on first access, and the same instance is returned from then on.
            If _svrTopClassification Is Nothing Then _svrTopClassification = New ServerTopClassification
            Return _svrTopClassification
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Add ClassName (and IPC text) to the provided classLst
    ''' </summary>
    Protected Sub BuildClassList(ByVal clsLst As List(Of ClassEty), ByVal frm As FormTopIpc)
        Dim ipc As Dictionary(Of Integer, IPCItem)
        Dim prgr As Double = 0
        Dim idList As New List(Of Integer)

        'collect the ipcIds
        For Each cls As ClassEty In clsLst
            ' Ids of 0 are never requested from IPCList.
            If Not cls.IpcId = 0 Then
                idList.Add(cls.IpcId)
            End If
        Next
        'load the ipc from the IPCList
        ipc = New Dictionary(Of Integer, IPCItem)
        ' One batch lookup replaces the empty dictionary created on the line before.
        ipc = IPCList.GetItemsById(idList.ToArray)

        'set the ipcName (shortname) and the text into the clsLst
        For Each cls As ClassEty In clsLst
            Dim tmpIpc As IPCItem = Nothing
            ' Entries whose id is not in the result keep their fields unchanged and do not advance
            ' the progress.
            If ipc.TryGetValue(cls.IpcId, tmpIpc) Then
                cls.IpcName = tmpIpc.GetShortName
                cls.IpcText = tmpIpc.Text
                cls.ipc = tmpIpc

                'show the progress
                prgr += 50 / clsLst.Count
                ' Each matched entry adds 50/Count, so the bar reaches 50 only if every entry
                ' matches. With 4 entries it goes 12.5, 25, 37.5, 50. Invoke moves the update onto
                ' the UI thread when this runs on a worker thread.
                If frm.InvokeRequired Then
                    frm.Invoke(New DelegateSetProgressOnForm(AddressOf SetProgressOnForm), frm, prgr)
                Else
                    SetProgressOnForm(frm, prgr)
                End If
            End If
        Next
    End Sub

    Private Sub SetProgressOnForm(ByVal frm As FormTopIpc, ByVal prgr As Double)
        ' CInt rounds halves to even, so 12.5 shows as 12 and 37.5 as 38.
        frm.progressbar.GrayPercent = CInt(prgr)
    End Sub

    Protected Sub PrepareForm(ByVal inFrm As FormTopIpc, ByVal memIds() As Integer, ByVal svrTabId As Long, ByVal refresh As Boolean)
        'Settings the params (first time)
        If memIds Is Nothing Then
            ' The first argument tells the form whether a member-id list was supplied.
            inFrm.SetParams(False, svrTabId, Nothing)
        Else
            inFrm.SetParams(True, svrTabId, memIds)
        End If

        'Making some form objects that are not needed not visible.
        inFrm.IpcSelected = True
        inFrm.lstTopIpc.Visible = False
        inFrm.lblLoading.BackColor = Color.FromKnownColor(KnownColor.Control)
        inFrm.lblLoading.LngId = 1126
        FillRun += 1
        inFrm.lstTopIpc.Rows.Clear()
        inFrm.lstTopIpc.Columns.Clear()
        If Not refresh Then
            ' On a refresh the form is neither shown nor restored. Otherwise a hidden form is
            ' shown and a visible one is set back to normal size.
            If Not inFrm.Visible Then inFrm.Show() Else inFrm.WindowState = FormWindowState.Normal
        End If

        ' For CPC, cmbTop moves to X 10 and cmdChange is placed 10 pixels to its right, on the
        ' same top and with the same height. With a 120-pixel cmbTop, cmdChange lands at X 140.
        If Type = ClassType.Cpc Then
            inFrm.chkUseLvl.Visible = False
            inFrm.cmbIpcLvl.Visible = False

            inFrm.cmdChange.Visible = True
            Dim point As Point = inFrm.cmbTop.Location
            point.X = 10
            inFrm.cmbTop.Location = point
            point = inFrm.cmdChange.Location
            point.X = 10 + inFrm.cmbTop.Size.Width + 10
            point.Y = inFrm.cmbTop.Location.Y
            inFrm.cmdChange.Location = point
            Dim siz As Size = inFrm.cmdChange.Size
            siz.Height = inFrm.cmbTop.Size.Height
            inFrm.cmdChange.Size = siz
        End If
    End Sub

    Protected Sub BuildLoading(ByVal inFrm As FormTopIpc)
        inFrm.progressbar.Enabled = True
        inFrm.progressbar.Visible = True
        inFrm.lblLoading.Enabled = True
        inFrm.lblLoading.Visible = True

        Dim siz As Size
        Dim point As Point
        siz = inFrm.progressbar.Size
        ' The bar is 60 pixels narrower than the form and starts at X 20.
        siz.Width = inFrm.Width - 60
        inFrm.progressbar.Size = siz
        point = New Point
        point.X = 20
        ' The bar is centred vertically in Panel1. For a panel height of 300 and a bar height of
        ' 20, Y is 140. The label is then centred horizontally and placed its own height plus 20
        ' pixels above the bar.
        point.Y = CInt((inFrm.SplitContainer1.Panel1.Height - siz.Height) / 2)
        inFrm.progressbar.ForeColor = Color.LightGray
        inFrm.progressbar.Location = point
        inFrm.progressbar.GrayPercent = 0
        inFrm.progressbar.GreenPercent = 0
        point.X = CInt((inFrm.SplitContainer1.Panel1.Width - inFrm.lblLoading.Width) / 2)
        point.Y = inFrm.progressbar.Location.Y - inFrm.lblLoading.Size.Height - 20
        inFrm.lblLoading.Location = point
        ' Refresh repaints the form at once, so the loading state appears before any further work
        ' runs.
        inFrm.Refresh()
    End Sub

    Protected Sub BuildColumns(ByVal inFrm As FormTopIpc)
        'Creating the 5 necessary columns
        Dim clmRank As New DataGridViewColumn(New DataGridViewTextBoxCell)
        Dim clmClass As New DataGridViewColumn(New DataGridViewTextBoxCell)
        Dim clmClassTxt As New DataGridViewColumn(New DataGridViewTextBoxCell)
        Dim clmCount As New DataGridViewColumn(New DataGridViewTextBoxCell)
        Dim clmPrgr As New Common.Controls.SipProgressColumn
        clmRank.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmRank.Width = 55
        clmRank.SortMode = DataGridViewColumnSortMode.Automatic
        clmRank.HeaderText = LngSelect.LocalisationDb.GetLng(1021)
        clmRank.Name = "clmRank"
        clmClass.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmClass.SortMode = DataGridViewColumnSortMode.Automatic
        Dim tmp As String
        ' With an unset Type the header stays empty and a message box appears, but the column is
        ' still created and added.
        If Type = ClassType.Ipc Then
            tmp = "IPC"
        ElseIf Type = ClassType.Cpc Then
            tmp = "CPC"
        Else
            tmp = ""
            MsgBox("Error! Classtype was not set!")
        End If
        clmClass.HeaderText = tmp
        clmClass.Name = "clmClass"
        clmClassTxt.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmClassTxt.SortMode = DataGridViewColumnSortMode.Automatic
        clmClassTxt.HeaderText = LngSelect.LocalisationDb.GetLng(65)
        clmClassTxt.Name = "clmClassTxt"
        clmCount.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmCount.Width = 60
        clmCount.SortMode = DataGridViewColumnSortMode.Automatic
        clmCount.HeaderText = LngSelect.LocalisationDb.GetLng(1050)
        clmCount.Name = "clmCount"
        clmPrgr.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmPrgr.Width = 175
        clmPrgr.SortMode = DataGridViewColumnSortMode.Automatic
        clmPrgr.HeaderText = LngSelect.LocalisationDb.GetLng(2654)
        clmPrgr.Name = "clmPrgr"

        'add the columns to the list
        Dim lst As New List(Of DataGridViewColumn)
        ' The order sets the column indexes. AddColumns gives index 2, the class-text column, the
        ' Fill size mode.
        lst.Add(clmRank)
        lst.Add(clmClass)
        lst.Add(clmClassTxt)
        lst.Add(clmCount)
        lst.Add(clmPrgr)

        ' The columns are built on the calling thread, but they are added to the grid only on the
        ' UI thread.
        If inFrm.InvokeRequired Then
            inFrm.Invoke(New DelegateAddColumns(AddressOf AddColumns), inFrm, lst)
        Else
            AddColumns(inFrm, lst)
        End If
    End Sub

    ''' <summary>
    ''' Columns(2) is the class-text column only when the grid held no columns beforehand, as is the
    ''' case after PrepareForm clears them.
    ''' </summary>
    Private Sub AddColumns(ByVal inFrm As FormTopIpc, ByVal lst As List(Of DataGridViewColumn))
        For Each column As DataGridViewColumn In lst
            'and to the form
            inFrm.lstTopIpc.Columns.Add(column)
        Next

        'set the size of the classtxt column to fill the rest of the grid
        inFrm.lstTopIpc.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

#Region "Thread"
    ''' <summary>
    ''' These signatures match AddColumns and SetProgressOnForm so that both can be passed to
    ''' Control.Invoke.
    ''' </summary>
    Private Delegate Sub DelegateAddColumns(ByVal clsFrm As FormTopIpc, ByVal lst As List(Of DataGridViewColumn))
    Private Delegate Sub DelegateSetProgressOnForm(ByVal frm As FormTopIpc, ByVal prgr As Double)
#End Region

    Public Enum ClassType
        NotSet
        Ipc
        Cpc
    End Enum
End Class
