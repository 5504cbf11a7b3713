' Fetches a ranked list of entries for a server tab as XML, turns it into AnalyseEntry objects and
' shows them in a grid on FormTopAppAutoClass. Start clears the shared list, requests the XML with
' the tab id and maxCnt, parses it in createLst and hands off to BuildList. BuildList creates or
' reuses the form, fills the grid on the UI thread and then shows the form or brings it to the
' front. The form's events come back through the handlers at the end: a count change reruns Start
' with the remembered tab id, and search additions are passed on to the owner.
Imports IxsaLix
Imports Common.Controls
Imports VelneZa.Types.Data
Imports IxsaLix.Types.Data
Imports VelneZa.Analyse
Imports LngSelect

Partial Public Class TopAppBuilderAutoClass
    ''' <summary>
    ''' Captured once in the constructor, so a later change of the active user is not seen by this
    ''' instance.
    ''' </summary>
    Private ReadOnly _user As VelneZa.User.Model
    ''' <summary>
    ''' Shared by the parse, grid and form steps; Start clears and refills it, so each run replaces
    ''' the previous result.
    ''' </summary>
    Private lst As List(Of AnalyseEntry) = New List(Of AnalyseEntry)
    Private WithEvents frmTpApp As FormTopAppAutoClass

    ''' <summary>
    ''' Raised unchanged whenever the form raises its own AddToSearch.
    ''' </summary>
    Public Event AddToSearch(ByVal lst As Dictionary(Of Integer, String))
    ''' <summary>
    ''' Remembered so updateList and the classification dialog can reuse the tab id of the last
    ''' Start.
    ''' </summary>
    Private _svrTabId As Long

    Public Sub New()
        _user = VelneZa.User.Login.ActiveUser
    End Sub

    Public Sub Start(svrTabId As Long, maxCnt As Long)
        _svrTabId = svrTabId
        Dim inXML As String = ""

        lst.Clear()

        ' An empty XML string counts as failure even if the query itself reports success; the
        ' error box is shown and the previous grid is left as it was.
        If getAnlFromServer(inXML, maxCnt, svrTabId) = False Or inXML = "" Then
            Dim d As New Common.Forms.DialogBox
            d.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        createLst(inXML)
        BuildList()
    End Sub
    Private Sub createLst(ByVal xml As String)
        Dim xmlDoc As New Xml.XmlDocument
        Try
            ' A parse failure is rethrown as a plain Exception whose message is the raw XML text.
            xmlDoc.LoadXml(xml)
        Catch ex As Exception
            Throw New Exception(xml)
        End Try

        Dim elmRoot As Xml.XmlElement = xmlDoc.SelectSingleNode("RN/topapp")
        Dim xn As Xml.XmlNode
        ' Children are read by position, not by name: 0 id, 1 name, 2 count, 3 maximum count.
        For Each xn In elmRoot
            Dim rt As New AnalyseEntry

            rt.Id = xn.ChildNodes(0).InnerText
            rt.Name = xn.ChildNodes(1).InnerText
            ' Entities are converted first, then "<BR>" and ";" become spaces, so names show on
            ' one grid line without semicolons.
            rt.Name = Common.Data.XML.EntityConverter.Convert(rt.Name, True)
            rt.Name = Replace(rt.Name, "<BR>", " ")
            rt.Name = Replace(rt.Name, ";", " ")
            rt.Count = xn.ChildNodes(2).InnerText
            rt.MaxCount = xn.ChildNodes(3).InnerText

            lst.Add(rt)
        Next

    End Sub
    Private Sub BuildList()
        If frmTpApp Is Nothing Then
            frmTpApp = New FormTopAppAutoClass()
        End If

        ' A form the user has closed is disposed and cannot be shown again, so a fresh one
        ' replaces it.
        If frmTpApp.IsDisposed = True Then
            frmTpApp = New FormTopAppAutoClass()
        End If

        ' The grid must be built on the thread that owns the form, so the build is marshalled
        ' there when Start runs on another thread.
        If frmTpApp.lstTopApp.InvokeRequired = True Then
            frmTpApp.Invoke(Sub() BuildTopApp(lst))
        Else
            BuildTopApp(lst)
        End If

        ' A hidden form is shown with the list; a visible one is handed the new list and brought
        ' to the front instead.
        If frmTpApp.Visible = False Then
            frmTpApp.Show(lst)
        ElseIf frmTpApp.InvokeRequired = True Then
            frmTpApp.Invoke(Sub() frmTpApp.BringToFront(lst))
        Else
            frmTpApp.BringToFront(lst)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds all columns and rows from the lst field, so repeated runs never pile up old
    ''' columns.
    ''' </summary>
    Private Sub BuildTopApp(ByVal appLst As List(Of AnalyseEntry))
        frmTpApp.lstTopApp.Rows.Clear()
        frmTpApp.lstTopApp.Columns.Clear()

        Dim clmCheck As New DataGridViewCheckBoxColumn
        clmCheck.SortMode = DataGridViewColumnSortMode.NotSortable
        clmCheck.Width = 75
        clmCheck.HeaderText = LocalisationDb.GetLng(2778)
        clmCheck.Name = "clmCheck"

        Dim clmRank As New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmRank.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmRank.Width = 50
        clmRank.SortMode = DataGridViewColumnSortMode.Automatic
        clmRank.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmRank.HeaderText = LocalisationDb.GetLng(1021)
        clmRank.Name = "clmRank"

        Dim clmApp As New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmApp.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmApp.SortMode = DataGridViewColumnSortMode.Automatic
        clmApp.HeaderText = LocalisationDb.GetLng(78)
        clmApp.Width = 210
        clmApp.Name = "clmApp"

        Dim clmCount As New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmCount.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmCount.Width = 60
        clmCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmCount.SortMode = DataGridViewColumnSortMode.Automatic
        clmCount.HeaderText = LocalisationDb.GetLng(1050)
        clmCount.Name = "clmCount"

        Dim clmGraph As New Common.Controls.SipProgressColumn
        clmGraph.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmGraph.Width = 110
        clmGraph.SortMode = DataGridViewColumnSortMode.Automatic
        clmGraph.HeaderText = LocalisationDb.GetLng(2654)
        clmGraph.Name = "clmPrgr"

        frmTpApp.lstTopApp.Columns.Add(clmCheck)
        frmTpApp.lstTopApp.Columns.Add(clmRank)
        frmTpApp.lstTopApp.Columns.Add(clmApp)
        frmTpApp.lstTopApp.Columns.Add(clmCount)
        frmTpApp.lstTopApp.Columns.Add(clmGraph)

        For i As Integer = 0 To lst.Count - 1
            Dim newRow As New Common.Controls.SipViewRow
            Dim btnCheck As New DataGridViewCheckBoxCell
            btnCheck.Value = False
            newRow.Cells.Add(btnCheck)

            Dim celRank As New DataGridViewTextBoxCell
            ' Rank is the position in server order and is set before the count sort, so after
            ' sorting it keeps that original order.
            celRank.Value = i + 1
            newRow.Cells.Add(celRank)

            Dim celName As New DataGridViewTextBoxCell
            celName.Value = (lst(i).Name)
            newRow.Cells.Add(celName)

            Dim celCount As New DataGridViewTextBoxCell
            celCount.Value = lst(i).Count
            newRow.Cells.Add(celCount)


            Dim celPrgr As New Common.Controls.SipProgressCellSimple
            celPrgr.TextAlignment = ContentAlignment.MiddleRight

            ' Percentage of MaxCount: e.g. Count 25, MaxCount 200 gives 200/100 = 2, then 25/2 =
            ' 12.5, rounded and shown as "12.50".
            Dim Count As Double = lst(i).MaxCount / 100

            Count = lst(i).Count / Count

            Count = Math.Round(Count, 2)

            Dim sCnt As String
            Dim sPerc As String
            ' Values below 10 get two leading spaces so one-digit percentages line up with
            ' two-digit ones.
            If Count < 10 Then
                sPerc = "  " & Format(Count, "n")
            Else
                sPerc = Format(Count, "n")
            End If

            ' MaxCount is left-padded by digit count so the labels right-align, e.g. 200 gives six
            ' spaces then "200 (12.50%)".
            If lst(i).MaxCount < 10 Then
                sCnt = "          " & lst(i).MaxCount
            ElseIf lst(i).MaxCount < 100 Then
                sCnt = "        " & lst(i).MaxCount
            ElseIf lst(i).MaxCount < 1000 Then
                sCnt = "      " & lst(i).MaxCount
            ElseIf lst(i).MaxCount < 10000 Then
                sCnt = "    " & lst(i).MaxCount
            ElseIf lst(i).MaxCount < 100000 Then
                sCnt = "  " & lst(i).MaxCount
            Else
                sCnt = lst(i).MaxCount
            End If

            celPrgr.Text = sCnt & " (" & sPerc & "%)"

            newRow.Cells.Add(celPrgr)
            frmTpApp.lstTopApp.Rows.Add(CLng(i), newRow)
        Next

        ' Stores the unrounded percentage as the progress cell value; rowx.Index matches the lst
        ' index only because rows were added in list order and the sort runs afterwards.
        For Each rowx As Common.Controls.SipViewRow In frmTpApp.lstTopApp.Rows
            Dim tmpL As Double = lst(rowx.Index).MaxCount / 100
            tmpL = lst(rowx.Index).Count / tmpL

            rowx.Cells(4).Value = tmpL
        Next

        frmTpApp.lstTopApp.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Sorting by count descending is the last grid step, after every value is in place.
        frmTpApp.lstTopApp.Sort(frmTpApp.lstTopApp.Columns("clmCount"), System.ComponentModel.ListSortDirection.Descending)

        ' The text box suggestions follow lst order, not the sorted grid order.
        Dim itmLst As New List(Of BaseSmartTextBox.ItemTemplate)
        For Each itm As AnalyseEntry In lst
            itmLst.Add(New BaseSmartTextBox.ItemTemplate(itm.Name))
        Next
        frmTpApp.smrtTxtBox.ItemList = itmLst
    End Sub

    Public ReadOnly Property isVisible() As Boolean
        Get
            ' False when no form was ever created or the form is hidden.
            If frmTpApp Is Nothing Then Return False
            If frmTpApp.Visible = False Then Return False

            Return True
        End Get
    End Property

    Private Sub addToSrch(ByVal lst As Dictionary(Of Integer, String)) Handles frmTpApp.AddToSearch
        RaiseEvent AddToSearch(lst)
    End Sub
    ''' <summary>
    ''' Reruns the full fetch with the remembered tab id and the count from the form as maxCnt.
    ''' </summary>
    Private Sub updateList(cnt As Integer) Handles frmTpApp.UpdateList
        Start(_svrTabId, cnt)
    End Sub
    ''' <summary>
    ''' Opens the classification dialog for the captured user and the last tab id.
    ''' </summary>
    Private Sub ShowApplicantClassification() Handles frmTpApp.OpenApplicantClassification
        Dim _frmAssignToGroup As ApplicantClass2.AssignApplicantToGroupDialog = ApplicantClass2.AssignApplicantToGroupDialog.OpenDialog(_user.Id, _svrTabId)
        _frmAssignToGroup.Show()
    End Sub

End Class
