''' <summary>
''' Adds a helper that clears the current selection and then selects every visible row, leaving
''' hidden rows unselected.
''' </summary>
Public Class AssInvKdLsView
    Inherits Common.Controls.SipExtendedView

    ''' <summary>
    ''' Selected Visible Rows
    ''' </summary>
    ''' <remarks></remarks>
    Sub SelectVisibleRows()
        ClearSelection()
        For Each row As Common.Controls.SipViewRow In Rows
            If row.Visible Then
                row.Selected = True
            End If
        Next
    End Sub
End Class
