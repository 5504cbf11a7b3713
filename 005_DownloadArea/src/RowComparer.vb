Imports System.Windows.Forms
Imports System.Collections.Generic
Imports RentaRia
Imports System.Reflection
Imports Common
Imports VelneZa
Imports SearchArea

''' <summary>
''' Orders result-list rows by the columns and directions held in a RowSorter, looking up each row's
''' patent member through its key.
''' </summary>
Public Class RowComparer
    Implements System.Collections.IComparer
    Private mSorter As RowSorter = Nothing
    Private m_resultList As SipResultList = Nothing

    Public Sub New(ByVal inRowSorter As RowSorter, resultList As SipResultList)
        mSorter = inRowSorter
        m_resultList = resultList
    End Sub

    Public Function Compare(xObj As Object, yObj As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim x1 As SipResultListRow = DirectCast(xObj, SipResultListRow)
        Dim y1 As SipResultListRow = DirectCast(yObj, SipResultListRow)
        Dim pat1 As SearchArea.PatentMember = Nothing
        Dim pat2 As SearchArea.PatentMember = Nothing
        Dim iRet As Integer = 0

        ' If either key does not resolve to a member, the rows count as equal. And evaluates both
        ' lookups.
        If MeGlob.Glob1.FormOverView.GetMember(x1.Key, pat1) And _
            MeGlob.Glob1.FormOverView.GetMember(y1.Key, pat2) Then
            Dim colOrder() As Integer = mSorter.GetColOrder
            ' Walks the column order from the end, so the most recently added column is the
            ' primary key and earlier ones break ties. Example: order {Title, Filed} sorts by
            ' Filed first, then by Title.
            For li As Integer = colOrder.Length - 1 To 0 Step -1
                If mSorter.GetSortOrder(colOrder(li)) = Windows.Forms.SortOrder.Ascending Then
                    iRet = SortColumn(x1, y1, pat1, pat2, colOrder(li))
                Else
                    ' Descending order is produced by swapping both the rows and the members, not
                    ' by negating the result.
                    iRet = SortColumn(y1, x1, pat2, pat1, colOrder(li))
                End If
                If iRet <> 0 Then
                    Exit For
                End If
            Next
        End If

        Return iRet
    End Function

    Private Function SortColumn(row1 As SipResultListRow, row2 As SipResultListRow, pat1 As SearchArea.PatentMember, pat2 As SearchArea.PatentMember, colKey As Integer) As Integer
        Dim iRet As Integer

        Try
            Dim colIdx As Integer = m_resultList.GetSortColumnIdx(colKey)
            Select Case colIdx
                Case m_resultList.idxRank
                    iRet = pat1.Rank.CompareTo(pat2.Rank)
                Case m_resultList.idxReadStat
                    iRet = pat1.ReadStat.CompareTo(pat2.ReadStat)
                ' This case matches only comment columns: for any other index the case value is
                ' Not colIdx, which never equals colIdx (Not 5 is -6). Earlier cases are still
                ' tested first.
                Case If(m_resultList.IsDocCmtColumn(colIdx), colIdx, Not colIdx)
                    iRet = CompareDocCmt(colIdx, row1, row2)
                Case m_resultList.idxFiled
                    iRet = pat1.Filed.CompareTo(pat2.Filed)
                Case m_resultList.idxPublished
                    iRet = pat1.Published.CompareTo(pat2.Published)
                Case m_resultList.idxGranted
                    iRet = pat1.Granted.CompareTo(pat2.Granted)
                Case m_resultList.idxPrio
                    iRet = pat1.Prio.CompareTo(pat2.Prio)
                Case m_resultList.idxCitationFrw
                    iRet = pat1.CitFrwCnt.CompareTo(pat2.CitFrwCnt)
                Case m_resultList.idxLs
                    ' Legal status is compared by its underlying integer value.
                    iRet = CType(pat1.LegalStatus, Integer).CompareTo(CType(pat2.LegalStatus, Integer))
                Case m_resultList.idxDocLnk
                    iRet = pat1.HasDocLinks.CompareTo(pat2.HasDocLinks)
                Case m_resultList.idxTitle
                    iRet = pat1.Title.CompareTo(pat2.Title)
                Case m_resultList.idxPdf
                    ' The PDF column never changes the row order.
                    iRet = 0
                ' Any other column is compared by cell text, with an empty or missing cell treated
                ' as an empty string.
                Case Else
                    Dim s1 As String = ""
                    Dim s2 As String = ""
                    If row1.Cells(colIdx) IsNot Nothing AndAlso _
                        row1.Cells(colIdx).Value IsNot Nothing Then
                        s1 = row1.Cells(colIdx).Value.ToString
                    End If
                    If row2.Cells(colIdx) IsNot Nothing AndAlso _
                        row2.Cells(colIdx).Value IsNot Nothing Then
                        s2 = row2.Cells(colIdx).Value.ToString
                    End If
                    iRet = s1.CompareTo(s2)
            End Select

        Catch ex As Exception
            ' Any exception, such as a Nothing title, makes the pair count as equal instead of
            ' stopping the sort.
            iRet = 0
        End Try

        Return iRet
    End Function

    Private Function CompareDocCmt(colIdx As Integer, x As SipResultListRow, y As SipResultListRow) As Integer
        Return GetDocCmtVal(x, colIdx).CompareTo(GetDocCmtVal(y, colIdx))
    End Function

    Private Function GetDocCmtVal(r As SipResultListRow, colIdx As Integer) As Integer
        Dim dcStat As VelneZa.Evaluation.Status.Model = Nothing

        ' A row with no comment status gets 0, so it sorts with status value 0.
        If MeGlob.Glob1.FormOverView.GetDocCmtStat(r.Key, True, dcStat) Then
            Return Convert.ToInt32(dcStat.Value)
        Else
            Return 0
        End If

    End Function

End Class
