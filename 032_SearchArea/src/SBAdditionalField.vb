' Builds a search block where the user types values against a list of additional fields read from
' the docRelDataInfo table, and chooses between a like and an exact comparison. InitBlock fills
' the grid from the database at INavOpenPath, one row per field with an empty value cell. Filled
' rows become XML conditions in MakeCondXML or a SearchBase tree in GetSearch. A saved condition
' comes back through OpenSearch, which parses each brk element into a TypeAddFld and copies its
' value and compare type onto the grid and radio buttons.
Imports SearchArea.Common
Imports INavOptions

Public Class SBAdditionalField
    Inherits BaseSearchBlock

    Private optLike As RadioButton
    Private optExact As RadioButton

    Private WithEvents ctrlFldList As Common.Controls.SipExtendedView

    Public Sub New()
        MyBase.New(False)
    End Sub
    Public Overrides Sub InitBlock()
        MyBase.InitBlock()

        meTitleExpand = LngSelect.LocalisationDb.GetLng(1582)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

        InitList()
    End Sub

    Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
        ' The expanded height is fixed at 140 whatever big height is requested, which fits the
        ' 110-high grid placed at y 4.
        MyBase.SetSize(inSmallHeight, 140)
    End Sub
    Protected Overrides Sub CreateControls()
        optLike = MakeCtrl(New RadioButton, "optLike", New Size(95, 20), New Point(7, 3), 1814)
        optExact = MakeCtrl(New RadioButton, "optExact", New Size(95, 20), New Point(7, 26), 1815)

        ' The grid starts at x 105, to the right of the 95-wide radio buttons at x 7.
        ' OnLayoutPerformed later stretches it to the block width.
        ctrlFldList = MakeCtrl(New Common.Controls.SipExtendedView, "fldList", New Size(500, 110), New Point(105, 4), 0)
        ctrlFldList.Columns.Add("colName", "Addition Field")
        Dim cn As Integer = ctrlFldList.Columns.Add("colVal", "Value")
        ctrlFldList.Columns(cn).Width = 200

        ' Like is the default comparison until a loaded condition selects exact.
        optLike.Checked = True


    End Sub
    Protected Overrides Sub AddControls()
        AddControl(optLike)
        AddControl(optExact)
        AddControl(ctrlFldList)

    End Sub

    Private Sub InitList()
        Dim S As String
        Dim cn As New Common.Data.Database.Connector
        Dim rs As Common.Data.Database.RecordSet = Nothing

        ' If the connection fails nothing is loaded, and the empty grid then makes CheckIsValid
        ' throw.
        If cn.Connect(MeGlob.Glob.INavOpenPath) Then
            S = "select fldNo, fldHeader from docRelDataInfo order by fldno"
            If MeGlob.Methods.GetRecordset(cn, S, rs) Then
                Do While rs.ReadNext
                    ctrlFldList.Rows.Add(rs.ValNum("fldNo"), rs.ValStr("fldHeader"), "")
                Loop
            End If
            If rs IsNot Nothing Then rs.Close()
            cn.Close()
        End If
    End Sub

    Private Sub ctrlFldList_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ctrlFldList.CellClick
        ' A click on column index 1 of a data row starts editing at once, so a single click is
        ' enough to type a value. The header row has RowIndex -1 and is ignored.
        If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
            ctrlFldList.Rows(e.RowIndex).Selected = False
            ctrlFldList.BeginEdit(False)
        End If

    End Sub


#Region "Xml import/export"
    Protected Overrides Sub MakeGlobXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        MakeCondXML(prs, pos)
    End Sub
    Protected Overrides Sub OpenGlobal(xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

    Private Sub OpenSearch(ByVal xDoc As System.Xml.XmlDocument)
        Dim fieldLst As New ArrayList

        Dim xNod As System.Xml.XmlNode = xDoc.FirstChild

        fieldLst = GetFieldListFromXmlNode(xNod)

        SetCtrlFromFldList(fieldLst)
    End Sub

    Private Sub SetCtrlFromFldList(ByVal inFldLst As ArrayList)
        Dim row As Common.Controls.SipViewRow

        ' Each item sets the radio choice, so the last item with a like or equal compare type
        ' wins. Any other compare type leaves the choice as it is.
        For Each fldTyp As TypeAddFld In inFldLst
            ' The row is looked up by the item's Id. When no row comes back, the value is not
            ' written but the compare type still applies.
            row = ctrlFldList.Rows.Item(fldTyp.Id)

            If row IsNot Nothing Then row.Cells("colVal").Value = fldTyp.Val
            If fldTyp.CmpType = xmlSearch.compareType.xsLike Then
                optLike.Checked = True
            ElseIf fldTyp.CmpType = xmlSearch.compareType.xsEqual Then
                optExact.Checked = True
            End If
        Next

    End Sub

    Private Function GetFieldListFromXmlNode(ByVal parNode As System.Xml.XmlNode) As ArrayList
        Dim val As String

        Dim fieldList As New ArrayList
        Dim fldTyp As TypeAddFld = Nothing

        For Each a In parNode.ChildNodes
            If a.Name = "brk" Then
                ' A fresh TypeAddFld is created for every brk child, so one item is added per brk
                ' even when it holds no matching col.
                fldTyp = New TypeAddFld

                For Each b In a.ChildNodes
                    If b.Name = "col" Then
                        val = b.Attributes.GetNamedItem("val").Value

                        ' The name is compared trimmed and lower-cased, so "AddFld" as written by
                        ' MakeCondXML matches. The value and cmp are read from the col's first
                        ' child.
                        If val.Trim.ToLower.Equals("addfld") Then
                            fldTyp.Val = b.FirstChild.Attributes.GetNamedItem("val").Value
                            fldTyp.CmpType = b.FirstChild.Attributes.GetNamedItem("cmp").Value

                        ElseIf val.Trim.ToLower.Equals("addfldno") Then
                            ' A non-numeric field number is skipped, which leaves Id unset on the
                            ' item.
                            If IsNumeric(b.FirstChild.Attributes.GetNamedItem("val").Value) Then
                                fldTyp.Id = b.FirstChild.Attributes.GetNamedItem("val").Value
                            End If
                        End If

                    End If

                Next

                If fldTyp IsNot Nothing Then fieldList.Add(fldTyp)

            End If

        Next

        Return fieldList
    End Function

    Private Sub MakeCondXML(ByVal prs As SearchArea.DownLoadCommon.Parse, ByVal pos As Integer)
        Dim n As Long
        Dim sVal As String
        Dim cmp As xmlSearch.compareType

        ' The one radio choice applies to every value comparison, while the field number is always
        ' compared for equality.
        If optLike.Checked = True Then
            cmp = xmlSearch.compareType.xsLike
        Else
            cmp = xmlSearch.compareType.xsEqual
        End If

        ' The output is an outer addFld bracket holding one inner bracket per filled row, each
        ' (AddFld cmp value and AddFldNo = row key). With two rows filled, n goes 1 then 2, so one
        ' "or" is written between the two inner brackets.
        prs.xmlSrch.AddBrk(pos, "addFld")
        For Each row As Common.Controls.SipViewRow In ctrlFldList.Rows
            sVal = row.Cells("colVal").Value

            ' Rows with a null or empty value cell are left out and do not advance n.
            If sVal IsNot Nothing AndAlso sVal.Length > 0 Then
                n += 1
                If n > 1 Then prs.xmlSrch.AddOp("or", 0)

                prs.xmlSrch.AddBrk(0)
                prs.xmlSrch.AddCol("AddFld", 0, cmp)
                prs.xmlSrch.AddVal(sVal.Trim, 0, cmp)
                prs.xmlSrch.CloseCol()
                prs.xmlSrch.AddOp("and", 0)
                prs.xmlSrch.AddCol("AddFldNo", 0, cmp)
                prs.xmlSrch.AddVal(row.Key.ToString, 0, xmlSearch.compareType.xsEqual)
                prs.xmlSrch.CloseCol()
                prs.xmlSrch.CloseBrk()
            End If
        Next
        prs.xmlSrch.CloseBrk()
    End Sub

#End Region

    Protected Overrides Sub CheckIsValid()
        If ctrlFldList.Rows.Count = 0 Then Throw New Exception(LngSelect.LocalisationDb.GetLng(2328))

    End Sub
    Public Overrides Function CheckIsEmpty() As Boolean
        ' The block never reports itself as empty. Missing values show up instead as exceptions
        ' from CheckIsValid or GetSearch.
        Return False
    End Function

    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()

        If ctrlFldList IsNot Nothing Then
            ' Subtracting 112 covers the grid's 105-pixel left offset and leaves 7 pixels on the
            ' right.
            ctrlFldList.Width = Me.Width - 112
        End If

    End Sub

    Public Overrides Sub ClearBlock()

    End Sub

    ''' <summary>
    ''' Like the saved condition: each filled row is its own field search, joined with "or".
    ''' </summary>
    Public Overrides Function GetSearch() As SearchBase
        ' An empty grid throws here. A grid with rows but no filled values throws the same message
        ' at the end.
        CheckIsValid()
        Dim result As SearchBase = Nothing
        For Each row As Common.Controls.SipViewRow In ctrlFldList.Rows
            Dim sVal As String = row.Cells("colVal").Value
            If sVal IsNot Nothing AndAlso sVal.Trim.Length > 0 Then
                Dim fld As New AddFieldSearch()
                fld.selectedFieldLst.Add(CInt(row.Key))
                fld.Text = sVal.Trim
                fld.FullFamily = IncludeWholeFam
                ' The tree grows left-deep: for filled rows A, B and C the result is (A or B) or
                ' C.
                If result Is Nothing Then
                    result = fld
                Else
                    Dim op As New SearchOperator()
                    op.Type = SearchOperator.SearchOperatorType.oroperator
                    op.Search1 = result
                    op.Search2 = fld
                    result = op
                End If
            End If
        Next
        If result Is Nothing Then Throw New Exception(LngSelect.LocalisationDb.GetLng(2328))
        Return result
    End Function
End Class
