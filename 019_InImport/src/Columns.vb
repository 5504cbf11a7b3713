''' <summary>
''' The columns of an evaluation sheet, found by their headers in row 1: those that 029's Excel
''' export writes for the document number and the last document comment with its status, so an
''' exported result list can be edited and read back. Indices count from 1, as Excel's Cells do.
''' </summary>
Public Class Columns
    Public idxDocNo As Integer
    Public idxCmt As Integer
    Public idxStat As Integer

    ''' <summary>
    ''' Reads the header row up to its first empty cell (case and blanks around a header do not
    ''' matter). True when all three columns are there.
    ''' </summary>
    Public Function SetColIdx(ByVal excelApp As Object) As Boolean
        idxDocNo = 0 : idxCmt = 0 : idxStat = 0
        Dim col As Integer = 1
        Dim header As Object = excelApp.Cells(1, col).Value
        While header IsNot Nothing AndAlso header.ToString.Trim <> ""
            Select Case header.ToString.Trim.ToLower
                Case "docno" : idxDocNo = col
                Case "last document comment" : idxCmt = col
                Case "last document comment status" : idxStat = col
            End Select
            col += 1
            header = excelApp.Cells(1, col).Value
        End While
        Return idxDocNo > 0 AndAlso idxCmt > 0 AndAlso idxStat > 0
    End Function
End Class
