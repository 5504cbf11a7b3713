' Builds the search condition for evaluation attributes. The block has three status check boxes
' and a grid loaded from the database with one row per attribute, and each row holds seven value
' check boxes and a comment. GetEvVal and GetEvList turn the current control state into a status
' list and per-row TypeEval items. MakeCondXML writes these as an "ev" bracket in the search XML,
' and GetSearch packs the same data into an EvaluationSearch. OpenSearch does the reverse: it
' reads a saved XML node and sets the check boxes and grid cells again, so the reader has to
' follow the bracket nesting that SetEvIds writes.
Imports LngSelect
Imports SearchArea.Common
Imports Common.Data.Database
Imports Common.Controls
Imports System.Xml

Public Class SBEvaluation
    Inherits BaseSearchBlock

    Private WithEvents ctrlEvalList As SipExtendedView
    Private chkToEval As CheckBox
    Private chkNotRel As CheckBox
    Private chkEvalComplete As CheckBox

    Public sub New
        MyBase.New(false)
    End Sub

    Public Overrides Sub InitBlock
        MyBase.InitBlock
        meTitleExpand = LocalisationDb.GetLng(138)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand
        InitList
    End Sub

    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The expanded height is always 150, whatever inBigHeight the caller passes.
        MyBase.SetSize(inSmallHeight, 150)
    End Sub

    Protected Overrides Sub CreateControls()
        ctrlEvalList = MakeCtrl(new SipExtendedView, "evalList", new Size(500,120), new Point(105,4), 0)
        chkToEval = MakeCtrl(new CheckBox, "chkToEval", new Size(95,15), new Point(7, 4), "to evaluate")
        chkNotRel = MakeCtrl(new CheckBox, "chkNotRel", new Size(95,15), new Point(7, 22), "not relevant")
        chkEvalComplete = MakeCtrl(new CheckBox, "chkEvalComplete", new Size(101,40), new Point(7, 40), "evaluation completed")

        Dim xCol As DataGridViewCheckBoxColumn

        ' Column order matters elsewhere: Name is index 0, col0..col6 are indexes 1 to 7 (read by
        ' GetEvList), and Comment is index 8 (used by ResizeColumn and the CellClick handler).
        ctrlEvalList.Columns(ctrlEvalList.Columns.Add("colName", "Name")).Width = 100
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "Ø"
        xCol.Width = 20
        xCol.Name = "col0"
        ctrlEvalList.Columns.Add(xCol)
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "1"
        xCol.Width = 20
        xCol.Name = "col1"
        ctrlEvalList.Columns.Add(xCol)
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "2"
        xCol.Width = 20
        xCol.Name = "col2"
        ctrlEvalList.Columns.Add(xCol)
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "3"
        xCol.Width = 20
        xCol.Name = "col3"
        ctrlEvalList.Columns.Add(xCol)
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "4"
        xCol.Width = 20
        xCol.Name = "col4"
        ctrlEvalList.Columns.Add(xCol)
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "5"
        xCol.Width = 20
        xCol.Name = "col5"
        ctrlEvalList.Columns.Add(xCol)
        xCol = New DataGridViewCheckBoxColumn
        xCol.HeaderText = "6"
        xCol.Width = 20
        xCol.Name = "col6"
        ctrlEvalList.Columns.Add(xCol)
        ' The Comment column at index 8 is the one named as ResizeColumn below.
        ctrlEvalList.Columns(ctrlEvalList.Columns.Add("colCmt", "Comment")).Width = 200
        ctrlEvalList.ResizeColumn = 8
        ctrlEvalList.ScrollBars = ScrollBars.Vertical
    End Sub

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If (ctrlEvalList IsNot Nothing)
            ' The grid starts at x=105, so subtracting 112 leaves a 7-pixel right margin. The null
            ' check skips resizing while the grid has not been created yet.
            ctrlEvalList.Width = Width - 112
        End If
    End Sub

    Protected Overrides Sub AddControls()
        AddControl(ctrlEvalList)
        AddControl(chkToEval)
        AddControl(chkNotRel)
        AddControl(chkEvalComplete)
    End Sub

    Private Sub InitList()
        Dim evId As Int64
        Dim evTerm As String
        Dim xCn As New Connector
        Dim xRs As RecordSet = Nothing
        Dim xSql As String

        ' The LEFT JOIN keeps attributes with no group row or a group other than 1, so only
        ' attributes tied to group 1 alone are dropped. DISTINCT stops an attribute that belongs
        ' to several such groups from appearing more than once.
        xSql = "SELECT distinct EvlAtb.* FROM EvlAtb LEFT JOIN evlAtbGrp ON EvlAtb.EvId = evlAtbGrp.evId WHERE evlAtbGrp.evGrpId Is Null Or evlAtbGrp.evGrpId<>1 order by evTerm"

        If (xCn.Connect(MeGlob.Glob.INavOpenPath)) Then
            If (MeGlob.Methods.GetRecordset(xCn, xSql, xRs)) Then
                Do While (xRs.ReadNext)
                    evId = xRs.ValNum("EvId")
                    evTerm = xRs.ValStr("EvTerm")
                    ' The id is passed as the row key, which GetEvList reads back as xDR.Key and
                    ' SetListEvVal uses to find the row. The nine values fill Name, the seven
                    ' unchecked value boxes and an empty comment.
                    ctrlEvalList.Rows.Add(evId, New Object() {evTerm,false,false,false,false,false,false,false,""})
                Loop
            End If
            ' The recordset is closed only if GetRecordset assigned one. If the connection fails,
            ' the grid stays empty.
            If (xRs IsNot Nothing) Then
                xRs.Close
            End If
            xCn.Close
        End If
    End Sub

    Private Sub orgEvalList_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlEvalList.CellClick
        ' Only clicks on a data cell in the Comment column count; RowIndex is -1 for the header.
        ' Deselecting the row and calling BeginEdit lets a single click start editing the comment.
        If (e.ColumnIndex = 8 And e.RowIndex >= 0)
            ctrlEvalList.Rows.ItemByIndex(e.RowIndex).Selected = false
            ctrlEvalList.BeginEdit(false)
        End If
    End Sub

    Protected Overrides Sub MakeGlobXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        ' makeShort has no effect here; the same condition is always written.
        MakeCondXML(prs, pos)
    End Sub

    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

    Private Sub MakeCondXML(ByVal prs As Parse, ByVal pos As Integer)
        ' Produces roughly: (notrel=1 or evstat in list) and (per-attribute brackets). Each part
        ' is left out when it is empty.
        prs.xmlSrch.AddBrk(pos, "ev")
        SetEvVal(prs)
        SetEvIds(prs)
        prs.xmlSrch.CloseBrk
    End Sub

    Private Sub SetEvVal(prs As Parse)
        if (chkNotRel.Checked)
            prs.xmlSrch.AddCol("notrel", 0)
            prs.xmlSrch.AddVal("1", 0)
            prs.xmlSrch.CloseCol
        End If
        ' GetEvVal is recomputed on each call from the status check boxes.
        If (GetEvVal.Length > 0) Then
            if (chkNotRel.Checked)
                prs.xmlSrch.AddOp("or", 0)
            End If
            prs.xmlSrch.AddCol("evstat", 0)
            ' Status 0 selects the "in-or-is" comparison, while a lone "16" uses a plain "is". For
            ' example, both boxes checked gives "0,16" and so xsInIs.
            if (GetEvVal.IndexOf("0")>-1)
                prs.xmlSrch.AddVal(GetEvVal, 0, xmlSearch.compareType.xsInIs)
            Else
                prs.xmlSrch.AddVal(GetEvVal, 0, xmlSearch.compareType.xsIs)
            End If
            prs.xmlSrch.CloseCol
        End If
    End Sub

    Private Sub SetEvIds(prs As Parse)
        dim xList as new ArrayList
        ' Only rows with at least one value box checked or a non-empty comment become conditions.
        For Each xEv as object In GetEvList
            if (Len(xEv.val)>0 or Len(xEv.cmt)>0)
                xList.Add(xEv)
            End If
        Next

        ' The "and" is written only when there is both a status part before it and at least one
        ' row condition after it.
        if (chkNotRel.Checked or GetEvVal.Length>0)
            if (xList.Count > 0)
                prs.xmlSrch.AddOp("and", 0)
            End If
        End If

        if (xList.Count > 0)
            prs.xmlSrch.AddBrk(0)
            For Each xEval as object In xList
                if (Len(xEval.val)>0 or Len(xEval.cmt)>0)
                    prs.xmlSrch.AddBrk(0)
                    prs.xmlSrch.AddBrk(0)
                    ' Each item is an outer bracket around an inner bracket (evid, plus evval
                    ' and/or evcmt). GetEvListFromXmlNode depends on this two-level nesting when
                    ' reading it back.
                    prs.xmlSrch.AddCol("evid", 0,xmlSearch.compareType.xsMultiTab)
                    prs.xmlSrch.AddVal(CStr(xEval.id), 0)
                    prs.xmlSrch.CloseCol
                    if (xEval.val.Length>0)
                        prs.xmlSrch.AddOp("and", 0)
                        prs.xmlSrch.AddCol("evval", 0,xmlSearch.compareType.xsNoTab)
                        prs.xmlSrch.AddVal(xEval.val, 0, xmlSearch.compareType.xsIn)
                        prs.xmlSrch.CloseCol
                    End If
                    if (xEval.cmt.Length>0)
                        prs.xmlSrch.AddOp("and", 0)
                        prs.xmlSrch.AddCol("evcmt", 0,xmlSearch.compareType.xsNoTab)
                        prs.xmlSrch.AddVal(xEval.cmt, 0, xmlSearch.compareType.xsLike)
                        prs.xmlSrch.CloseCol
                    End If
                    prs.xmlSrch.CloseBrk()
                    ' When the "Ø" value (0) is checked, the item also matches records whose id
                    ' has no entry in the evaluation table.
                    if (xEval.val.IndexOf("0")>-1)
                        prs.xmlSrch.AddOp("or", 0)
                        prs.xmlSrch.AddCol("evid", 0,xmlSearch.compareType.xsMultiTab)
                        prs.xmlSrch.AddVal("null", 0, xmlSearch.compareType.xsIs) ' id that is not in eval table
                        prs.xmlSrch.CloseCol
                    End If
                    prs.xmlSrch.CloseBrk()
                End If
            Next
            prs.xmlSrch.closeBrk()
        End If
    End Sub

    Private Function GetEvList() As ArrayList
        dim xList as new ArrayList
        dim xEC as TypeEval
        dim i as integer

        For Each xDR as SipViewRow In ctrlEvalList.Rows
            xEC = new TypeEval
            xEC.id = xDR.Key
            ' Cells 1 to 7 map to values 0 to 6. For example, checking col0 and col3 gives ",0,3",
            ' which becomes "0,3" after the leading comma is removed.
            for i= 1 to 7
                if (xDR.Cells(i).Value = true)
                    xEC.val = xEC.val & "," & CStr(i-1)
                end if
            Next
            if (xDR.Cells("colCmt").Value is nothing)
                xEC.cmt = ""
            else
                xEC.cmt = xDR.Cells("colCmt").Value
            end if
            if (xEC.val.Length>0)
                xEC.val = xEC.val.Substring(1)
            End If
            ' Every grid row is added, including blank ones. Callers filter out rows with no
            ' values and no comment.
            xList.Add(xEc)
        Next

        return xList
    End Function

    Private Function GetEvVal as string
        dim xS as string = ""

        if (chkToEval.Checked)
            ' The "to evaluate" box maps to status 0 and "evaluation completed" to 16. With only
            ' the second box checked, the result is "16".
            xS = xS & ",0"
        end If
        if (chkEvalComplete.Checked)
            xS = xS & ",16"
        end If
        if (xS.Length>0)
            xS = xS.Substring(1)
        end if
        return xS
    End Function

    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument)
        Dim xParent As XmlNode = xDoc.FirstChild

        dim xNde
        For Each xNde in xParent.ChildNodes
            ' Top-level col nodes hold the notrel/evstat status conditions, and a brk node holds
            ' the per-attribute list.
            if (xNde.Name.Trim.ToLower = "col")
                SetCtrlEvVal(xNde)
            Elseif (xNde.Name.Trim.ToLower = "brk")
                SetListEvVal(GetEvListFromXmlNode(xNde))
            End If
        Next
    End Sub

    Private Sub SetListEvVal(inEvList as arraylist)
        dim xRow as SipViewRow
        dim xArChg as string()
        dim xEval as TypeEval
        dim valChg as string

        For Each xEval in inEvList
            if (Len(xEval.val)>0)
                xArChg = xEval.val.split(",")
            else
                xArChg = new string() {}
            End If
            ' The row is looked up by its key (the attribute id). Saved ids that no longer have a
            ' row are skipped.
            xRow = ctrlEvalList.Rows.Item(xEval.id)
            if (xRow isnot nothing)
                xRow.Cells("colCmt").Value = xEval.cmt
                For Each valChg in xArChg
                    ' Each saved value v sets the cell named "col" & v. For example, "0,3" ticks
                    ' col0 and col3. Cells are only set, never cleared, so any existing ticks
                    ' stay.
                    xRow.Cells("col"&valChg).Value = true
                Next
            End If
        Next

    End Sub

    Private Function GetEvListFromXmlNode(ByVal xNde As XmlNode) As Object
        dim xList as new ArrayList
        Dim xParent As XmlNode

        Dim TxChild As XmlNode
        Dim xChild  As XmlNode
        dim valStr as String
        dim xEval as TypeEval
        ' Reads two levels below the list bracket. Each node with children at that level becomes
        ' one TypeEval. Its child col nodes are told apart by their "val" attribute, and the value
        ' comes from each col's first child.
        For Each xParent In xNde.ChildNodes
        For Each TxChild In xParent.ChildNodes
            xEval = nothing
            if (TxChild.ChildNodes.Count>0)
                xEval = new TypeEval
            End if
            For Each xChild In TxChild.ChildNodes
                Select Case xChild.Attributes.GetNamedItem("val").Value.ToLower
                    Case "evid"
                        ' A non-numeric id is ignored, which leaves the item's id at its default
                        ' value.
                        if (IsNumeric(xChild.FirstChild.Attributes.GetNamedItem("val").Value))
                            xEval.id = Convert.ToInt32(xChild.FirstChild.Attributes.GetNamedItem("val").Value)
                        end if
                    Case "evval"
                        valStr = xChild.FirstChild.Attributes.GetNamedItem("val").Value
                        xEval.val = valStr
                    case "evcmt"
                        valStr = xChild.FirstChild.Attributes.GetNamedItem("val").Value
                        xEval.cmt = valStr
                End Select
            Next
            if (xEval isnot Nothing)
                xList.Add(xEval)
            end if
        Next
        Next
        Return xList
    End Function

    Private Sub SetCtrlEvVal(ByVal xNde As XmlNode)
        dim xArChg as string()
        dim valChg as string
        Dim xChild As XmlNode = xNde.FirstChild
        dim valStr as string = xChild.Attributes.GetNamedItem("val").Value

        ' The comparison trims and lower-cases the name for "evstat", but only lower-cases it for
        ' "notrel".
        If (xNde.Attributes.GetNamedItem("val").Value.ToLower = "notrel") Then
            if (valStr="1")
                chkNotRel.Checked = true
            end if
        ElseIf (xNde.Attributes.GetNamedItem("val").Value.Trim.ToLower = "evstat") Then
            xArChg = valStr.split(",")
            For Each valChg in xArChg
                ' Status values other than 0 and 16 are ignored. The boxes are only checked, never
                ' unchecked.
                if (convert.ToInt32(valChg)=0)
                    chkToEval.Checked = true
                elseif (convert.ToInt32(valChg)=16)
                    chkEvalComplete.Checked = true
                End If
            Next
        End If

    End Sub

    Protected Overrides Sub CheckIsValid()
        ' GetEvList returns one item per grid row, so this fails only when the grid has no rows at
        ' all (for example, when loading it from the database failed).
        if (GetEvList.count = 0)
            Throw new Exception(LocalisationDb.GetLng(2342))
        end if
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        ' The block never reports itself as empty.
        CheckIsEmpty = False
    End Function

    Public Overrides Sub ClearBlock()
    End Sub


    Public Overrides Function GetSearch() As SearchBase
        Dim srch As New EvaluationSearch()
        srch.NotRelevant = chkNotRel.Checked
        srch.Status = GetEvVal()
        For Each ev As TypeEval In GetEvList()
            ' Blank rows are dropped with the same test SetEvIds uses for the XML, so both outputs
            ' list the same items.
            If ev.Val.Length > 0 Or ev.Cmt.Length > 0 Then srch.Items.Add(ev)
        Next
        ' IncludeWholeFam is inherited from BaseSearchBlock.
        srch.FullFamily = IncludeWholeFam
        Return srch
    End Function
End Class
