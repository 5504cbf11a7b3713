' Fetches a ranked list of entries for a server tab as XML, turns it into AnalyseEntry objects and
' shows them in a four-column grid on FormTopAppUserClass. Start clears the shared list, requests
' the XML for the tab, parses it in CreateLst and hands off to BuildAssClassList.
' BuildAssClassList creates or reuses the form, fills the grid on the UI thread and then shows the
' form or brings it to the front. Events from the form are relayed to the owner or open the
' classification dialog; no event here reruns the fetch.
Imports IxsaLix
Imports Common.Controls
Imports VelneZa.Types.Data
Imports IxsaLix.Types.Data
Imports VelneZa.Analyse
Imports LngSelect

Partial Public Class TopAppBuilderUserClass
    ''' <summary>
    ''' Captured once in the constructor, so a later change of the active user is not seen by this
    ''' instance.
    ''' </summary>
    Private ReadOnly _user As VelneZa.User.Model
    ''' <summary>
    ''' Cleared and refilled by each Start, then read by the grid build and handed to the form.
    ''' </summary>
    Private lst As List(Of AnalyseEntry) = New List(Of AnalyseEntry)
    Private WithEvents frmTpApp As FormTopAppUserClass

    Public Event AddToSearch(ByVal lst As Dictionary(Of Integer, String))
    ''' <summary>
    ''' Kept for the classification dialog opened from the form.
    ''' </summary>
    Private _serverTabId As Long

    Public Sub New()
        _user = VelneZa.User.Login.ActiveUser
    End Sub
    Public Sub Start(svrTabId As Long)
        _serverTabId = svrTabId
        Dim retXML As String = ""

        lst.Clear()

        ' An empty XML string is treated as failure too; the error box is shown and the previous
        ' grid is left unchanged.
        If GetAnlFromServer(retXML, svrTabId) = False Or retXML = "" Then
            Dim d As New Common.Forms.DialogBox
            d.ShowError("Server Error in Analyse")
            Exit Sub
        End If

        CreateLst(retXML)
        BuildAssClassList()
    End Sub

    Private Sub CreateLst(ByVal xml As String)
        Dim xmlDoc As New Xml.XmlDocument
        ' Not wrapped in a handler, so malformed XML propagates as the parser's own exception.
        xmlDoc.LoadXml(xml)
        Dim elmRoot As Xml.XmlElement = xmlDoc.SelectSingleNode("RN/topapp")
        Dim xn As Xml.XmlNode
        ' Children are read by position: 0 id, 1 name, 2 count; CLng throws if id or count is not
        ' numeric.
        For Each xn In elmRoot
            Dim rt As New AnalyseEntry

            rt.Id = CLng(xn.ChildNodes(0).InnerText)
            rt.Name = xn.ChildNodes(1).InnerText
            ' Entities are converted first, then "<BR>" and ";" become spaces so each name fits on
            ' one grid line.
            rt.Name = Common.Data.XML.EntityConverter.Convert(rt.Name, True)
            rt.Name = Replace(rt.Name, "<BR>", " ")
            rt.Name = Replace(rt.Name, ";", " ")
            rt.Count = CLng(xn.ChildNodes(2).InnerText)
            ' No maximum is read from the XML; every entry gets the fixed value 10000.
            rt.MaxCount = 10000

            lst.Add(rt)
        Next
    End Sub
    Private Sub BuildAssClassList()
        If frmTpApp Is Nothing Then
            frmTpApp = New FormTopAppUserClass()
        End If

        ' A closed form is disposed and cannot be shown again, so a fresh one replaces it.
        If frmTpApp.IsDisposed = True Then
            frmTpApp = New FormTopAppUserClass()
        End If

        ' The grid must be built on the thread that owns the form, so the build is marshalled
        ' there when needed.
        If frmTpApp.lstTopApp.InvokeRequired = True Then
            frmTpApp.Invoke(Sub() BuildTopAppAssClass())
        Else
            BuildTopAppAssClass()
        End If

        ' A hidden form is shown with the list; a visible one receives the new list and is brought
        ' to the front.
        If frmTpApp.Visible = False Then
            frmTpApp.Show(lst)
        ElseIf frmTpApp.InvokeRequired = True Then
            frmTpApp.Invoke(Sub() frmTpApp.BringToFront(lst))
        Else
            frmTpApp.BringToFront(lst)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every column and row from the lst field, so repeated runs do not add duplicate
    ''' columns.
    ''' </summary>
    Private Sub BuildTopAppAssClass()
        frmTpApp.lstTopApp.Rows.Clear()
        frmTpApp.lstTopApp.Columns.Clear()

        Dim clmCheck As New DataGridViewCheckBoxColumn
        clmCheck.SortMode = DataGridViewColumnSortMode.NotSortable
        clmCheck.Width = 75
        clmCheck.HeaderText = LocalisationDb.GetLng(2778)
        clmCheck.Name = "clmCheck"


        Dim clmRank As New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmRank.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmRank.Width = 55
        clmRank.SortMode = DataGridViewColumnSortMode.Automatic
        clmRank.HeaderText = LocalisationDb.GetLng(1021)
        clmRank.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmRank.Name = "clmRank"


        Dim clmApp As New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmApp.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmApp.SortMode = DataGridViewColumnSortMode.Automatic
        clmApp.HeaderText = LocalisationDb.GetLng(78)
        clmApp.Name = "clmApp"
        clmApp.Width = 200


        Dim clmCount As New DataGridViewColumn(New DataGridViewTextBoxCell)
        clmCount.HeaderCell = New Common.Controls.SipSortArrowColumnHeaderCell
        clmCount.Width = 80
        clmCount.SortMode = DataGridViewColumnSortMode.Automatic
        clmCount.HeaderText = LocalisationDb.GetLng(1050)
        clmCount.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        clmCount.Name = "clmCount"

        frmTpApp.lstTopApp.Columns.Add(clmCheck)
        frmTpApp.lstTopApp.Columns.Add(clmRank)
        frmTpApp.lstTopApp.Columns.Add(clmApp)
        frmTpApp.lstTopApp.Columns.Add(clmCount)

        For i As Integer = 0 To lst.Count - 1
            Dim newRow As New Common.Controls.SipViewRow
            Dim btnCheck As New DataGridViewCheckBoxCell
            btnCheck.Value = False
            newRow.Cells.Add(btnCheck)

            Dim celRank As New DataGridViewTextBoxCell
            ' Rank follows server order and is set before the count sort, so it is not recomputed
            ' from the counts.
            celRank.Value = i + 1
            newRow.Cells.Add(celRank)

            Dim celName As New DataGridViewTextBoxCell
            celName.Value = (lst(i).Name)
            newRow.Cells.Add(celName)

            Dim celCount As New DataGridViewTextBoxCell
            celCount.Value = lst(i).Count
            newRow.Cells.Add(celCount)

            frmTpApp.lstTopApp.Rows.Add(CLng(i), newRow)
        Next

        ' With no progress column here, the name column takes the remaining width.
        frmTpApp.lstTopApp.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Sorting by count descending runs only after every row has been added.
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

    Private Sub AddToSrch(ByVal lst As Dictionary(Of Integer, String)) Handles frmTpApp.AddToSearch
        ' Raised unchanged so the owner receives the form's selection.
        RaiseEvent AddToSearch(lst)
    End Sub
    Private Sub OpenApplicantClassification() Handles frmTpApp.OpenApplicantClassification
        ' Uses the captured user and the tab id of the last Start.
        Dim _frmAssignToGroup As ApplicantClass2.AssignApplicantToGroupDialog = ApplicantClass2.AssignApplicantToGroupDialog.OpenDialog(_user.Id, _serverTabId)
        _frmAssignToGroup.Show()

    End Sub
End Class
