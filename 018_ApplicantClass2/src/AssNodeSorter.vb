' Orders TreeNodeExt nodes whose Tag holds a SipStdTerm, following the public mode field, which
' callers set before a sort runs. Top-level nodes are ranked by the term's result family count and
' then by FamCnt, or by the term's Name. Any pair that involves a child node is ranked by its
' displayed Text instead.
Imports VelneZa.UserAss
Imports RentaRia


Public Class AssNodeSorter
    Implements IComparer

    Enum ESortMode
        eSortTerms_ByName_Asc
        eSortTerms_ByName_Desc
        eSortTerms_ByFamRes_Asc
        eSortTerms_ByFamRes_Desc
    End Enum

    ''' <summary>
    ''' By default, top-level terms are ranked by family results, largest first.
    ''' </summary>
    Public m_eSortMode As ESortMode = ESortMode.eSortTerms_ByFamRes_Desc

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim tx As TreeNodeExt = TryCast(x, TreeNodeExt)
        Dim ty As TreeNodeExt = TryCast(y, TreeNodeExt)
        ' Objects that are not TreeNodeExt compare as equal, so they get no defined order.
        If tx Is Nothing Or ty Is Nothing Then Return 0
        
        Dim term_tx As SipStdTerm = TryCast(tx.Tag, SipStdTerm)
        Dim term_ty As SipStdTerm = TryCast(ty.Tag, SipStdTerm)
        If term_tx Is Nothing Or term_ty Is Nothing Then Return 0

        If m_eSortMode = ESortMode.eSortTerms_ByFamRes_Desc Then
            ' Both nodes must be roots; a root compared with a child falls through to the Text
            ' comparison.
            If tx.Parent Is Nothing And ty.Parent Is Nothing Then
                If term_tx.GetResultFamCnt() <> term_ty.GetResultFamCnt() Then
                    ' Subtraction puts the larger count first: counts 5 and 3 give 3 - 5 = -2, so
                    ' x comes before y.
                    Return term_ty.GetResultFamCnt() - term_tx.GetResultFamCnt()
                Else
                    Return term_ty.FamCnt - term_tx.FamCnt
                End If
            Else
                ' In this mode children sort by Text ascending; the ascending family mode reverses
                ' them.
                Return String.Compare(tx.Text, ty.Text)
            End If
        ElseIf m_eSortMode = ESortMode.eSortTerms_ByFamRes_Asc Then
            If tx.Parent Is Nothing And ty.Parent Is Nothing Then
                If term_tx.GetResultFamCnt() <> term_ty.GetResultFamCnt() Then
                    Return term_tx.GetResultFamCnt() - term_ty.GetResultFamCnt()
                Else
                    Return term_tx.FamCnt - term_ty.FamCnt
                End If
            Else
                Return -String.Compare(tx.Text, ty.Text)
            End If
        ElseIf m_eSortMode = ESortMode.eSortTerms_ByName_Asc Then
            If tx.Parent Is Nothing And ty.Parent Is Nothing Then
                Return String.Compare(term_tx.Name, term_ty.Name)
            Else
                Return String.Compare(tx.Text, ty.Text)
            End If
        ElseIf m_eSortMode = ESortMode.eSortTerms_ByName_Desc Then
            If tx.Parent Is Nothing And ty.Parent Is Nothing Then
                Return -String.Compare(term_tx.Name, term_ty.Name)
            Else
                Return -String.Compare(tx.Text, ty.Text)
            End If
        Else
            ' This is reached only by a mode value outside the four members, and it leaves all
            ' nodes equal.
            Return 0
        End If
    End Function

End Class
