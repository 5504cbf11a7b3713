' Imports comment evaluations from an Excel sheet the user picks. ImportEval opens the workbook
' read-only through late-bound COM and reads the header row to find the columns. It then turns
' each data row into an EvaluationComment, keyed by its data-row number. The document numbers are
' resolved to member and document ids in one server request, and status texts are matched against
' a status list loaded once per instance. The rows fill the import form's grid, with unresolved
' documents or statuses marked red, and Excel is quit and its COM references released in a Finally
' block.
Imports System.Windows.Forms
Imports IxsaLix.Forms
Imports IxsaLix.Controls
Imports VelneZa
Imports IxsaLix
Public Class ExcelEvalImport
    ''' <summary>
    ''' Filled by InitCmtStatusList on the first status lookup; AddData2ImpLst reads it by status id
    ''' to pick the flag icon.
    ''' </summary>
    Private cmtStatList As New DocCmtStatusList
    ''' <summary>
    ''' Column indexes found in the header row by SetColIdx; GetEvalDataFromExcl depends on them, so
    ''' row 1 must be handled before any data row.
    ''' </summary>
    Private clmn As New Columns
    Private initCmtStatListDone As Boolean
    Private usrId As Long

    ''' <summary>
    ''' patNos gains one line per row whose document and member were both resolved. Returns False
    ''' when no file is picked, the file is missing, there are no data rows, the header check fails
    ''' or the server lookup fails; otherwise it returns what the modal import form reports.
    ''' </summary>
    Public Function ImportEval(ByVal usr As Types.User, ByRef patNos As String) As Boolean

        usrId = usr.Id
        Dim path As String = GetPath()
        Dim formLoading As New FormLoading()
        Dim frmImport As New FormExcelEvalImport
        Dim box As New DialogBox
        Dim lstEval As New Dictionary(Of Long, EvaluationComment)

        frmImport.usr = usr

        If IO.File.Exists(path) = False Then
            ' A cancelled dialog gives an empty path, which exits quietly instead of showing an
            ' error.
            If path <> "" Then
                box.ShowDialog("file not found: " & path, "Excel Import failed", New Control() {box.Buttons.OK}, box.Images.Critical)
            End If
            Exit Function
        End If

        Dim excel As Object = CreateObject("Excel.Application")
        Dim workBooks As Object = excel.Workbooks
        Dim bRck As Boolean
        Try

            workBooks.Open(path, Type.Missing, True)

            Dim evalCnt As Long = GetTotalEvalCnt(excel)
            Dim curCmt As New EvaluationComment
            Dim i As Long
            Dim bAllDocValid As Boolean

            If evalCnt > 0 Then
                formLoading.lblPath.Text = path
                formLoading.Show()


                ' Row 1 is the header, so data rows run from 2 to evalCnt + 1; with evalCnt = 3
                ' the loop reads rows 2, 3 and 4.
                For i = 1 To evalCnt + 1
                    ' Small sheets update the progress bar on every row; larger ones only on rows
                    ' 1, 11, 21 and so on.
                    If evalCnt < 20 Then
                        formLoading.SetProgBarVal(i - 1, evalCnt)
                    Else
                        If (i Mod 10) = 1 Then formLoading.SetProgBarVal(i - 1, evalCnt)
                    End If

                    If i = 1 Then 'check col names
                        If clmn.SetColIdx(excel) = False Then
                            box.ShowDialog("no evaluations in excel file found! " & vbNewLine & path, "Excel Import failed", New Control() {box.Buttons.OK}, box.Images.Critical)
                            workBooks.Close()
                            formLoading.Hide()
                            Exit Function
                        Else
                            Continue For
                        End If

                    End If

                    curCmt = New EvaluationComment
                    If GetEvalDataFromExcl(excel, i, curCmt.cmtTxt, curCmt.statId, curCmt.memId, curCmt.docId, curCmt.docNo, curCmt.statTxt) Then
                        ' Keys are data-row numbers, so skipped rows leave gaps in the key
                        ' sequence.
                        lstEval.Add(i - 1, curCmt)
                    End If
                Next

                formLoading.SetProgBarVal(0, evalCnt)
                ' Only a failed server call makes this False; documents that are not found keep
                ' ids of 0 and are still shown, marked red.
                bAllDocValid = GetMemIdDocIds(lstEval)
                If bAllDocValid Then
                    bRck = True
                    AddData2ImpLst(lstEval, frmImport, formLoading)
                Else
                    bRck = False
                End If

                For Each eval As EvaluationComment In lstEval.Values
                    If eval.docId <> 0 And eval.memId <> 0 Then
                        patNos &= vbNewLine & eval.docNo
                    End If
                Next

                formLoading.Hide()
            End If

        Finally
            ' Releasing both COM references lets the Excel process end after Quit, also after an
            ' early exit or an error.
            workBooks.Close()
            NAR(workBooks)
            excel.Quit()
            NAR(excel)
        End Try

        If bRck Then
            frmImport.ShowDialog()
            Return frmImport.showImport
        Else
            Return (False)
        End If

    End Function
    Private Function GetPath() As String

        Dim dlgImport As New OpenFileDialog
        dlgImport.Filter = "Excel File| *.xls*"
        dlgImport.Title = "Open Excel File"

        dlgImport.ShowDialog()
        Return dlgImport.FileName
    End Function

    Private Function GetTotalEvalCnt(ByVal excelApp As Object) As Long

        Dim cnt As Long = 1

        ' Counting stops at the first empty cell in column A of the active sheet, so a blank cell
        ' ends the import there even if rows follow.
        While excelApp.Range("A" & cnt.ToString).value IsNot Nothing AndAlso Not excelApp.Range("A" & cnt.ToString).value = ""
            cnt += 1
        End While
        ' cnt ends one past the last filled row, and the header is excluded: with A1 to A4 filled
        ' the loop stops at 5 and 3 is returned; an empty A1 gives -1.
        Return cnt - 2
    End Function
    Private Sub AddData2ImpLst(ByVal evalCmtLst As Dictionary(Of Long, EvaluationComment), ByRef frmImp As FormExcelEvalImport, ByVal frmLoadng As FormLoading)

        Dim i As Long

        For Each eval In evalCmtLst.Values
            If evalCmtLst.Count < 20 Then
                frmLoadng.SetProgBarVal(i, evalCmtLst.Count)
            Else
                If (i Mod 10) = 1 Then frmLoadng.SetProgBarVal(i, evalCmtLst.Count)
            End If
            ' i counts the rows added here, so Rows(i) below addresses the row just added as long
            ' as the grid starts empty.
            frmImp.lstEvalImport.Rows.Add(i, New Object() {eval.docNo, eval.cmtTxt, Nothing, eval.statTxt, eval.statId, eval.memId, eval.docId})

            If eval.docId = 0 Then
                CType(frmImp.lstEvalImport.Rows(i), DataGridViewRow).Cells("clmnDocNo").Style.ForeColor = Drawing.Color.Red
                CType(frmImp.lstEvalImport.Rows(i), DataGridViewRow).Cells("clmnDocNo").ToolTipText = "Document not found!"
            End If
            If eval.statId = 0 Then
                CType(frmImp.lstEvalImport.Rows(i), DataGridViewRow).Cells("clmnStat").Style.ForeColor = Drawing.Color.Red
                CType(frmImp.lstEvalImport.Rows(i), DataGridViewRow).Cells("clmnStat").ToolTipText = "Comment status not found!"

            Else
                ' Only rows with a matched status get an icon, looked up in the status list by the
                ' stored id.
                CType(CType(frmImp.lstEvalImport.Rows(i), DataGridViewRow).Cells("clmnFlagIco"), SipImageCell).Image = CommentHistory.frmCmt.GetStatImage(cmtStatList(eval.statId))
            End If
            i += 1
        Next

    End Sub
    Private Function GetEvalDataFromExcl(ByVal excelApp As Object, ByVal cnt As Long, ByRef cmt As String, ByRef statId As Long, ByRef memId As Long, ByRef docid As Long, ByRef docNo As String, ByRef statTxt As String) As Boolean

        ' A missing cell leaves the matching field at its previous value, which is the fresh
        ' EvaluationComment's default.
        If excelApp.cells(cnt, clmn.idxDocNo).value IsNot Nothing Then docNo = excelApp.cells(cnt, clmn.idxDocNo).value.ToString.Trim
        If excelApp.cells(cnt, clmn.idxCmt).value IsNot Nothing Then cmt = excelApp.cells(cnt, clmn.idxCmt).value.ToString.Trim
        If excelApp.cells(cnt, clmn.idxStat).value IsNot Nothing Then statTxt = excelApp.cells(cnt, clmn.idxStat).value.ToString.Trim

        ' Rows without a document number, or with neither comment nor status, are skipped; Nothing
        ' compares equal to an empty string here, so missing cells count as empty.
        If (docNo = "" Or (cmt = "" And statTxt = "")) Then Return (False)
        ' An unknown status text gives 0, which the grid later marks red.
        statId = GetCmtStatId(statTxt)
        Return (True)

    End Function
    Private Function GetMemIdDocIds(ByRef evalCmtLst As Dictionary(Of Long, EvaluationComment)) As Boolean
        Dim xpd As New SipImport()
        Dim procData As String = ""
        Dim patNos As New ArrayList
        Dim bRck As Boolean = True
        Dim cntPatNos As Long
        Dim allPatNos As String = ""
        Dim docIds As New Dictionary(Of Long, String)
        Dim memIds As New Dictionary(Of Long, String)

        For Each eval As EvaluationComment In evalCmtLst.Values
            ' All numbers go into one newline-separated text so the server is queried once for the
            ' whole sheet.
            allPatNos &= vbNewLine & eval.docNo
        Next

        patNos = New ArrayList(SearchArea.PatentNumberParser.GetPatNoList(allPatNos))
        Dim sql As String = xpd.CreatePatNoCondition(patNos, 0)
        cntPatNos = 1

        If SimpleInterface.ExecuteProcess(cntPatNos, sql, procData) = True Then
            xpd.GetMemIdDocIds(memIds, docIds, procData)

            ' Ids are paired by position: the i-th key of memIds goes with the i-th key of docIds,
            ' so both dictionaries must be filled in the same order.
            For i = 0 To docIds.Count - 1
                For Each eval As EvaluationComment In evalCmtLst.Values

                    ' The match ignores case, and every row with the same document number receives
                    ' the same ids.
                    If eval.docNo.ToLower = docIds.Values(i).ToLower Then
                        eval.memId = memIds.Keys(i)
                        eval.docId = docIds.Keys(i)

                    End If
                Next
            Next
        Else
            bRck = False
        End If

        Return bRck

    End Function
    Private Function GetCmtStatId(ByVal statNme As String) As Long

        If initCmtStatListDone = False Then InitCmtStatusList()
        For Each stat As KeyValuePair(Of Long, DocCmtStatus) In cmtStatList
            ' Exact text match; when nothing matches, the function ends without a Return and
            ' yields 0.
            If stat.Value.Text = statNme Then Return stat.Value.Id
        Next


    End Function
    Private Sub InitCmtStatusList()

        Dim stuffXML As String

        stuffXML = ServerDocComment.GetCmtStatListXML()
        Dim aditionalData As String = ""

        ' The status query runs as DoSql, and its result XML comes back in aditionalData, which is
        ' then parsed into the list.
        SimpleInterface.ExecuteProcess(ServerObject.Type.DoSql, stuffXML, aditionalData)
        cmtStatList = ServerDocComment.CreateCmtStatusListFromXML(New Common.Data.XML.Manager(aditionalData))
        initCmtStatListDone = True

    End Sub
    ''' <summary>
    ''' Reports whether the document already has a comment from that member with the same text and
    ''' status id; a failed fetch counts as no match.
    ''' </summary>
    Private Function CmtExists(ByVal cmt As String, ByVal statId As Long, ByVal docid As Long, ByVal memid As Long) As Boolean

        Dim cmtLst As New DocCommentList
        cmtLst = GetCmtLst(docid, memid)
        If cmtLst Is Nothing Then
            Return (False)
        End If

        For Each cmtTmp In cmtLst

            If cmtTmp.Value.Comment = cmt And cmtTmp.Value.StatId = statId Then
                Return (True)
            End If
        Next
        Return (False)
    End Function
    Private Function GetCmtLst(ByVal docId As Long, ByVal memId As Long) As DocCommentList

        Dim sql As String = ServerDocComment.GetCommentListXML(docId, memId)
        Dim addData As String = ""

        ' Nothing tells the caller that the server call failed.
        If SimpleInterface.ExecuteProcess(ServerObject.Type.DoSql, sql, addData) Then
            Return ServerDocComment.CreateCommentListFromXML(New Common.Data.XML.Manager(addData))
        Else
            Return Nothing
        End If

    End Function
    Private Sub NAR(ByVal o As Object)
        Try
            ' ReleaseComObject returns the remaining reference count, so the loop keeps releasing
            ' until it reaches 0; errors, such as one raised for a non-COM object, are ignored.
            While System.Runtime.InteropServices.Marshal.ReleaseComObject(o) > 0
            End While
        Catch
        Finally
            o = Nothing
        End Try
    End Sub

End Class
