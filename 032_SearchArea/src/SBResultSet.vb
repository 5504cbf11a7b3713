' Lets the user build a search condition from a list of stored result sets, each row pairing a
' result set with a "whole aggregate" checkbox. Rows are keyed by result set id, and one
' placeholder row with a negative key always sits at the bottom for picking the next entry. Rows
' arrive by drop-down choice, by the select dialog, by drag and drop or by reopening saved search
' XML. Every change to the rows is followed by SetDropDownItems, so each drop-down offers only
' result sets not yet listed. MakeGlobXML and GetSearch turn the positive-keyed rows into XML or a
' ResultSetMultiSearch, and OpenSearch reads that XML back.
Imports System.ComponentModel
Imports Common.Controls
Imports LngSelect
Imports IxsaLix.Types
Imports IxsaLix.Types.Search
Imports IxsaLix.Tools
Imports Common.Tools.Text
Imports IxsaLix
Imports Common.Diagnostics
Imports SearchArea.Common

Public Class SBResultSet
  Inherits BaseSearchBlock

  Private WithEvents lstResList As SipExtendedView
  Private WithEvents btnSelect As SipSimpleButton
  Private lblCount As Label
  ''' <summary>
  ''' Key of the current placeholder row; AddEmptyRow decrements it before use, so the first
  ''' placeholder gets -100, and placeholder keys never collide with real ids, which are positive.
  ''' </summary>
  Private newRowId As Long = -99
  Private countTextDeEn As String = "" ' text for count label

  Sub New()
    MyBase.New(False)

  End Sub


  Public Overrides Sub InitBlock()
    MyBase.InitBlock()

    meTitleExpand = LocalisationDb.GetLng(1774)
    meTitleCollapsed = meTitleExpand
    Title = meTitleExpand
    meHelpLinkKey = "G_Lnk_Help_SBResultSet"

  End Sub

  ''' <summary>
  ''' The base receives a fixed 160 for the expanded height, so the requested big height is ignored.
  ''' </summary>
  Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
    MyBase.SetSize(inSmallHeight, 160)
  End Sub

  ''' <summary>
  ''' Left empty, so this block shows no whole-family button of its own; the per-row checkbox and
  ''' the whole-family value read in OpenSearch carry that choice instead.
  ''' </summary>
  Protected Overrides Sub AddWholeFamButton()
    ' nothing should be done here
  End Sub

  Protected Overrides Sub CreateControls()
    Dim resColumn As New SipDropDownColumn
    Dim allMemColumn As New DataGridViewCheckBoxColumn
    btnSelect = MakeCtrl(New SipSimpleButton, "btnSelect", New Size(145, 20), New Point(7, 5), 1883)
    lstResList = MakeCtrl(New SipExtendedView, "lstRes", New Size(450, 130), New Point(155, 4))
    lblCount = MakeCtrl(New Label, "lstCount", New Size(50, 12), New Point(75, 122))

    lblCount.Text = "0"
    lblCount.TextAlign = ContentAlignment.BottomRight
    lblCount.AutoSize = True
    lblCount.Visible = False
    btnSelect.Font = New Font(btnSelect.Font.Name, 8.5)

    resColumn.Width = 300
    resColumn.Name = "resSet"
    resColumn.HeaderText = LngSelect.LocalisationDb.GetLng(1774) '"resultset"

    lstResList.Columns.Add(resColumn)

    allMemColumn.Width = 150
    allMemColumn.Name = "allMem"
    allMemColumn.HeaderText = LngSelect.LocalisationDb.GetLng(40) '"whole aggregate"

    lstResList.Columns.Add(allMemColumn)

    ' listView 
    lstResList.Init()
    lstResList.ScrollBars = ScrollBars.Vertical
    lstResList.ResizeColumn = 0
    lstResList.RowHeight = 25
    lstResList.AllowDrop = True
    countTextDeEn = LngSelect.LocalisationDb.GetLng(1050) & ": "
    ' The handlers are attached only after the placeholder row exists.
    AddEmptyRow()
    AddHandler lstResList.KeyDown, AddressOf List_KeyDown
    AddHandler lstResList.DragEnter, AddressOf List_DragEnter
    AddHandler lstResList.DragDrop, AddressOf List_DragDrop
    ' Every add or remove of rows refreshes the count label through List_Changed.
    AddHandler lstResList.RowsOrg.CollectionChanged, AddressOf List_Changed

    ' The shared result set list is started only if it is neither loading nor loaded, so it is
    ' never initialised twice.
    If Not (MeGlob.Glob.ResultSet.IsLoading Or MeGlob.Glob.ResultSet.IsLoaded) Then
      MeGlob.Glob.ResultSet.Init()
    End If

    ' Polls every 50 ms and blocks the calling thread until loading finishes, because AddItems and
    ' OpenFromId read the list.
    Do While MeGlob.Glob.ResultSet.IsLoading : Threading.Thread.Sleep(50) : Loop
  End Sub

  Protected Overrides Sub AddControls()
    AddControl(lstResList)
    AddControl(btnSelect)
    AddControl(lblCount)
  End Sub

#Region "list handling"
  Private Sub List_Changed(sender As Object, e As System.ComponentModel.CollectionChangeEventArgs)
    lblCount.Visible = True
    ' One is subtracted so the placeholder row is not counted; for example two result sets plus
    ' the placeholder show ": 2" after the localised text.
    lblCount.Text = countTextDeEn & (lstResList.Rows.Count - 1).ToString
    ' Places the label to the left of the list with a gap of lblCountSpace, aligned to the list's
    ' bottom edge.
    lblCount.Left = (lstResList.Left - lblCount.Width) - lblCountSpace
    lblCount.Top = lstResList.Bottom - lblCount.Height
  End Sub

  Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    ' if delete was pressed, remove the selected rows
    If e.KeyData = Keys.Delete Then
      Dim rowList As New ArrayList
      For Each row As Common.Controls.SipViewRow In lstResList.Rows
        ' Only rows with positive keys are collected, so the Delete key never removes the
        ' placeholder row.
        If row.Selected AndAlso row.Key > 0 Then
          rowList.Add(row.Key)
        End If
      Next

      RemoveRows(rowList)

    End If
  End Sub

  Sub List_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    ' A dropped search object contributes each of its result set fields, while a dropped server
    ' table id adds a single row.
    If (e.Data.GetDataPresent("searchObject")) Then
      OpenFromSearchObject(CType(e.Data.GetData("searchObject"), IxsaLix.Types.Search.Object))
    ElseIf (e.Data.GetDataPresent("serverTabId")) Then
      Dim serverTabId As Long = CLng(e.Data.GetData("serverTabId"))
      OpenFromId(serverTabId)
    End If
  End Sub

  Public Sub OpenFromSearchObject(sObj As IxsaLix.Types.Search.Object)
    Dim sgtFields As FieldList = GetSgtFields(sObj)
    ' Each matching field's condition XML goes through OpenSearch, which also adds a fresh
    ' placeholder after each one.
    If sgtFields.Count > 0 Then
      For Each field As Field In sgtFields.Values
        OpenSearch(field.xmlCond)
      Next
    End If
  End Sub

  Public Sub OpenFromId(inSvrTabId As Long)
    ' If the id is unknown to the shared list, no row is added, but the drop-downs and the
    ' placeholder are still refreshed.
    Dim serverTabIdEty As KeyNameType = MeGlob.Glob.ResultSet(inSvrTabId)

    If Not serverTabIdEty Is Nothing Then
      AddRow(New Object() {serverTabIdEty.Name, False}, serverTabIdEty.Id)
    End If

    ' update drop down menu
    SetDropDownItems()
    AddEmptyRow()
  End Sub

  Private Function GetSgtFields(sObj As IxsaLix.Types.Search.Object) As FieldList
    Dim sgtFields As New FieldList
    If Not sObj Is Nothing Then
      For Each field As Field In sObj.fields.Values
        ' A field counts when the "val" attribute of its XML's first node is "resSet", matching
        ' the break name that CreateXml writes.
        If GetTypeFromXML(field.xmlCond).Trim.Equals("resSet") Then
          sgtFields.Add(field.pos, field.Clone)
        End If
      Next
    End If

    Return sgtFields
  End Function

  Private Function GetTypeFromXML(inXML As String) As String
    Dim [type] As String = ""

    Try
      Dim xDoc As New Xml.XmlDocument
      xDoc.XmlResolver = Nothing
      xDoc.LoadXml(inXML)
      ' Any load or attribute failure is reported and yields "", so that field is simply not
      ' matched.
      [type] = xDoc.FirstChild.Attributes("val").Value
    Catch e As Exception
      ErrorReporting.ReportError(e)
      [type] = ""
    End Try

    Return [type]
  End Function

  Sub List_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    ' Only the two data formats handled in List_DragDrop are accepted; other drags get no effect.
    If (e.Data.GetDataPresent("searchObject") Or e.Data.GetDataPresent("serverTabId")) Then
      e.Effect = DragDropEffects.All
    End If
  End Sub

  Private Sub RemoveRows(inRowList As ArrayList)
    ' Remove rows
    For Each rowId As Long In inRowList
      lstResList.Rows.Remove(rowId)
    Next

    ' set dropdown items
    SetDropDownItems()
  End Sub

  Private Sub AddRow(row() As Object, key As Long)
    ' A key already in the list is ignored, so the same result set cannot appear twice.
    If Not lstResList.Rows.ContainsKey(key) Then
      lstResList.Rows.Add(key, row)
      Dim cell As SipDropDownCell = lstResList.Rows(key).Cells.Item("resSet")
      ' Rows built here need their own handler because only AddEmptyRow wires the placeholder's
      ' cell.
      AddHandler cell.ItemSelected, AddressOf DropDownCell_ItemSelected
    End If
  End Sub

  Private Sub orgResList_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstResList.CellClick
    ' see if on empty row
    If e.RowIndex > -1 Then
      Dim allMemCell As DataGridViewCell = lstResList.Rows.ItemByIndex(e.RowIndex).Cells("allMem")
      If allMemCell.ColumnIndex = e.ColumnIndex Then
        Dim key As Long = lstResList.Rows.ItemByIndex(e.RowIndex).Key
        ' if empty row then check cell
        If key < 0 Then
          lstResList.Rows(key).Cells("allMem").Value = True
        End If
      End If
    End If

  End Sub

  Private Sub RemoveEmptyRow()
    lstResList.Rows.Remove(newRowId)
  End Sub

  Private Sub AddEmptyRow()
    ' remove potential old empty row
    RemoveEmptyRow()

    ' create new empty row at the bottom
    newRowId -= 1
    lstResList.Rows.Add(newRowId, New Object() {"", False})
    Dim cell As SipDropDownCell = lstResList.Rows(newRowId).Cells.Item("resSet")
    Dim chkCell As DataGridViewCheckBoxCell = lstResList.Rows(newRowId).Cells.Item("allMem")

    ' The placeholder shows a localised prompt in angle brackets until a result set is chosen.
    cell.Value = "<" & LngSelect.LocalisationDb.GetLng(2337) & ">"

    ' set drop down menu items
    AddItems(cell)
    AddHandler cell.ItemSelected, AddressOf DropDownCell_ItemSelected

  End Sub

  Private Sub AddRemoveItem(inCell As SipDropDownCell)
    ' The item named "-1" is added only once; DropDownCell_ItemSelected treats key -1 as a remove
    ' request.
    If inCell.Items("-1") Is Nothing Then
      Dim newMenuItem As New ToolStripMenuItem
      newMenuItem.Text = "<Remove>"
      newMenuItem.Name = "-1"
      inCell.Items.Add(newMenuItem)
    End If
  End Sub


  Public Sub SetDropDownItems()
    For Each row As Common.Controls.SipViewRow In lstResList.Rows
      ' get cell
      Dim cell As SipDropDownCell = row.Cells.Item("resSet")

      ' clear drop down list
      cell.Items.Clear()

      ' insert items in drop down list
      AddItems(cell)

      ' The placeholder never offers the remove entry.
      If row.Key > 0 Then
        AddRemoveItem(cell)
      End If
    Next
  End Sub

  Private Sub AddItems(inCell As SipDropDownCell)
    ' sort all available searchs after name 
    Dim names(-1) As String

    ' add all searchs names
    For Each res In MeGlob.Glob.ResultSet.List
      ' only save searchs
      If ((Not lstResList.Rows.ContainsKey(res.key)) And res.pms > -1) Then
        ReDim Preserve names(names.Length)
        names(names.Length - 1) = res.name
      End If
    Next

    ' max 50 items should be shown 
    If names.Length > 50 Then
      Exit Sub
    End If

    ' sort name list
    Sorter.SortStringList(names)

    ' loop through all names
    For Each name As String In names
      ' find id to name
      For Each res In MeGlob.Glob.ResultSet.List
        ' Each sorted name is mapped back to the first unlisted entry with the same name, compared
        ' trimmed and case-insensitive, so the menu item's Name carries that id as text.
        If (Not (lstResList.Rows.ContainsKey(res.key))) AndAlso res.name.tolower.trim.Equals(name.Trim.ToLower) Then
          ' add search to combobox
          Dim newMenuItem As New ToolStripMenuItem
          newMenuItem.Text = res.name
          newMenuItem.Name = res.key.tostring
          inCell.Items.Add(newMenuItem)
          Exit For
        End If
      Next
    Next
  End Sub

  Private Sub DropDownCell_ItemSelected(sender As Object, key As Long)
    ' The row is found through the cell's owning row index; sender is late-bound.
    Dim row As Common.Controls.SipViewRow = lstResList.Rows.ItemByIndex(sender.OwningRow.Index)
    Dim oldKey As Long = 0

    ' Remove the row if the remove entery wass selected
    If key = -1 Then
      lstResList.Rows.Remove(row)
    Else
      Dim allMemCell As DataGridViewCheckBoxCell = row.Cells("allMem")
      oldKey = row.Key
      ' Re-keying the row turns it into an entry for the chosen result set; if it was the
      ' placeholder (negative old key), a new placeholder is appended.
      lstResList.Rows.ItemByIndex(sender.OwningRow.Index).Key = key

      ' add a new empty row if the empty row was used
      If oldKey < 0 Then

        AddEmptyRow()


      End If
    End If

    ' remove potential items from all drop downs
    SetDropDownItems()
  End Sub

  Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
    Dim dlgSelectSearch As New FormResultSet
    Dim idsInUse As New ArrayList
    Dim selectedResultSetLst As ArrayList
    Dim resSet As Object

    ' ids in use
    For Each row As Common.Controls.SipViewRow In lstResList.Rows
      ' Negative placeholder keys are left out, so the dialog receives only real ids.
      If row.Key > -1 Then
        idsInUse.Add(row.Key)
      End If
    Next

    dlgSelectSearch.Show(idsInUse)

    ' open selected searchs
    If dlgSelectSearch.isOk Then
      ' clear all
      lstResList.Rows.Clear()
      selectedResultSetLst = dlgSelectSearch.outSelectedList

      If Not selectedResultSetLst Is Nothing Then
        For Each resId As Long In selectedResultSetLst
          resSet = MeGlob.Glob.ResultSet(resId)
          If Not resSet Is Nothing Then
            AddRow(New Object() {resSet.name, False}, resSet.key)
          End If
        Next
      End If

      ' update drop down menu
      SetDropDownItems()
      AddEmptyRow()
    End If
  End Sub
#End Region

#Region "make search methods"
  Protected Overrides Sub MakeGlobXML(prs As Parse, pos As Integer, makeShort As Boolean)
    MakeCondXML(prs, pos)
  End Sub

  Private Sub MakeCondXML(prs As Parse, pos As Integer)
    Dim resLstStr As String = ""
    Dim resNameLst As String = ""
    Dim allMemStr As String = ""

    MakeIdLists(resLstStr, allMemStr, resNameLst)

    ' create XML
    CreateXml(prs, pos, IncludeWholeFamNum, resLstStr, resNameLst, allMemStr)
  End Sub

  Public Overrides Function GetSearch() As SearchBase
    Dim res As New ResultSetMultiSearch

    ' create search id list
    For Each row As Common.Controls.SipViewRow In lstResList.Rows
      ' Only real result set rows become search entries; the placeholder is skipped.
      If row.Key > 0 Then
        Dim res2Search As New ResultSetMultiSearch.ResultSetFam
        res2Search.ResultSetId = row.Key
        res2Search.WholeFam = row.Cells("allMem").Value = True
        res.ResLst.Add(res2Search)
      End If
    Next

    res.FullFamily = IncludeWholeFam

    Return res
  End Function

  ''' <summary>
  ''' Writes one "resSet" break with an "in" comparison on column "resultset", carrying the id list,
  ''' the per-id whole-aggregate flags, the id/name list and the whole-family flag as attributes
  ''' that OpenSearch reads back.
  ''' </summary>
  Private Shared Sub CreateXml(prs As Parse, pos As Long, withFam As Long, resLstStr As String, resNameLst As String, allMemStr As String)
    prs.xmlSrch.AddBrk(pos, "resSet")
    prs.xmlSrch.AddCol("resultset", 0, xmlSearch.compareType.xsIn)
    prs.xmlSrch.AddMoreAttribute("rstsetlst", resLstStr)
    prs.xmlSrch.AddMoreAttribute("rstsetfamlst", allMemStr)
    prs.xmlSrch.AddMoreAttribute("resnamelist", resNameLst)
    prs.xmlSrch.AddMoreAttribute("wholefam", withFam.ToString)
    prs.xmlSrch.CloseCol()
    prs.xmlSrch.CloseBrk()
  End Sub

  Public Shared Function CreateResultXml(rstId As Long, rstName As String) As String
    ' creates a resultset condition with one result set
    Dim prs As New Parse
    prs.CreateXmlEty("Cnd") ' create root element
    ' For id 7 named "X" this yields rstsetlst "7", rstsetfamlst "0", resnamelist "7#X##" and
    ' wholefam "0".
    CreateXml(prs, 0, 0, rstId.ToString, rstId.ToString & "#" & rstName & "##", "0")
    Return prs.GetSource
  End Function

  ''' <summary>
  ''' For rows 12 "A" checked and 40 "B" unchecked this produces "12,40", "1,0" and "12#A##40#B##";
  ''' the two comma lists stay aligned by position.
  ''' </summary>
  Private Sub MakeIdLists(ByRef outResLst As String, ByRef outAllMem As String, ByRef outResName As String)
    ' generates ID list of the result set list and String acording to feature whole member true/false
    outResLst = ""
    outAllMem = ""
    outResName = ""

    For Each row As Common.Controls.SipViewRow In lstResList.Rows
      If row.Key > 0 Then
        ' id list ----
        outResLst &= "," & row.Key.ToString
        ' all mem ----
        If row.Cells("allMem").Value = True Then
          outAllMem &= ",1"
        Else
          outAllMem &= ",0"
        End If
        ' all result set names
        outResName = outResName + (row.Key.ToString + "#" + row.Cells("resSet").Value + "##")
      End If
    Next

    ' trim lists
    outResLst = outResLst.Trim
    outAllMem = outAllMem.Trim

    ' delete leading ","
    If Not outResLst.Length = 0 Then
      outResLst = outResLst.Substring(1)
    End If

    If Not outAllMem.Length = 0 Then
      outAllMem = outAllMem.Substring(1)
    End If
  End Sub

#End Region

#Region "open search methods"
  Protected Overrides Sub OpenGlobal(xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
    OpenSearch(xDoc)
  End Sub

  Private Sub OpenSearch(xmlStr As String)
    Dim xDoc As New Xml.XmlDocument
    xDoc.XmlResolver = Nothing
    xDoc.LoadXml(xmlStr)
    OpenSearch(xDoc)
  End Sub

  Private Sub OpenSearch(xDoc As System.Xml.XmlDocument)
    Try
      ' Expects the condition element as the first child of the root, as CreateXml writes it under
      ' the root created by CreateResultXml.
      Dim resSetNode As Xml.XmlNode = xDoc.FirstChild.FirstChild
      If Not resSetNode.Attributes.GetNamedItem("wholefam") Is Nothing Then
        If (resSetNode.Attributes.GetNamedItem("wholefam").Value.Equals("1")) Then
          IncludeWholeFam = True
        Else
          IncludeWholeFam = False
        End If
      End If

      Dim resLstStr As String = resSetNode.Attributes("rstsetlst").Value
      Dim allMemStr As String = resSetNode.Attributes("rstsetfamlst").Value
      Dim resNameLst As String = ""
      ' if the old search names should be shown again
      If Not resSetNode.Attributes("resnamelist") Is Nothing Then
        resNameLst = resSetNode.Attributes("resnamelist").Value
      End If

      ' create idList of search
      Dim resIdMemList As Hashtable = MakeIdAllMemList(resLstStr, allMemStr)

      ' get the resultset list from the resultset name list
      Dim nameResHashtable As Hashtable = GetResListFromString(resNameLst)

      ' If the shared list does not know an id, the saved name is used so the row still shows; ids
      ' found in neither are dropped.
      For Each resId As Long In resIdMemList.Keys
        Dim res As KeyNameType = MeGlob.Glob.ResultSet(resId)

        ' if the searchId is not known take the search name from the search name list
        If res Is Nothing AndAlso nameResHashtable.Contains(resId) Then
          res = nameResHashtable(resId)
        End If

        ' add search to the list
        If Not res Is Nothing Then
          AddRow(New Object() {res.Name, Convert.ToBoolean(resIdMemList(res.Id))}, res.Id)
        End If
      Next

    Catch e As Exception
      ErrorReporting.ReportError(e)
    End Try

    ' update drop down menu
    SetDropDownItems()
    AddEmptyRow()
  End Sub

  Private Function MakeIdAllMemList(inIdLst As String, inAllMemLst As String) As Hashtable
    ' fill allMemCheckState with false as default, loop through all groups, if allMemId found take its state and move on to next allmem id 
    Dim outIdAllMem As New Hashtable
    Dim idList() As String = inIdLst.Split(",")
    Dim allMemList() As String = inAllMemLst.Split(",")
    Dim i As Integer
    Dim allMemState As Long = 0

    ' Flags are matched to ids by position: a missing or non-numeric flag becomes 0, and a
    ' non-numeric id is skipped; a repeated id makes Hashtable.Add throw, which OpenSearch
    ' reports.
    For i = 0 To idList.Length - 1

      ' all member state
      allMemState = 0

      ' get all mem state
      If i <= allMemList.Length - 1 AndAlso IsNumeric(allMemList(i)) Then
        allMemState = CLng(allMemList(i))
      End If

      If IsNumeric(idList(i)) Then
        outIdAllMem.Add(CLng(idList(i)), allMemState)
      End If

    Next

    Return outIdAllMem
  End Function

  ' returns a hashtable with the resultset id, resultset name from a string that 
  ' looks like this: resId#resName##resId#resName##...##
  Private Function GetResListFromString(inStr As String) As Hashtable
    Dim pos As Integer = 0
    Dim last As Integer = 0
    Dim resultList As New Hashtable
    Dim rsId As Long
    Dim rsName As String = ""
    Dim tmpRes As KeyNameType

    If Not inStr Is Nothing AndAlso inStr.Length <> 0 Then

      While pos > -1
        pos = inStr.IndexOf("#", last)

        If Not pos = -1 Then

          ' A non-numeric id throws here, and the exception reaches OpenSearch's handler.
          rsId = Long.Parse(inStr.Substring(last, pos - last))

          ' The name runs to the first "##" after the id's "#"; without one the rest of the string
          ' is ignored.
          last = inStr.IndexOf("##", pos + 1)

          If Not last = -1 Then
            pos += 1
            rsName = inStr.Substring(pos, last - pos)
            last += 2

            tmpRes = New KeyNameType
            tmpRes.Id = rsId
            tmpRes.Name = rsName

            resultList.Add(rsId, tmpRes)
          Else
            Exit While
          End If
        End If

      End While
    Else
      resultList = New Hashtable
    End If

    Return resultList
  End Function

#End Region

#Region "layout"
  Protected Overrides Sub OnLayoutPerformed()
    MyBase.OnLayoutPerformed()

    If Not lstResList Is Nothing Then
      ' The list starts at x 155, so subtracting 161 leaves a 6-pixel margin on the right.
      lstResList.Width = Me.Width - 161
    End If

  End Sub
#End Region

#Region "check inputs"
  Protected Overrides Sub CheckIsValid()
    ' at least one file must be defined
    If lstResList.Rows.Count < 2 Then
      Throw New Exception(LngSelect.LocalisationDb.GetLng(2352)) 'no resultset defined
    End If
  End Sub

  Overrides Function CheckIsEmpty() As Boolean
    ' The block never reports itself as empty; emptiness is caught by CheckIsValid instead.
    Return False
  End Function

  Public Overrides Sub ClearBlock()
    lstResList.Rows.Clear()
    ' Clearing always restores a placeholder so the user can pick again.
    AddEmptyRow()
  End Sub
#End Region


End Class
