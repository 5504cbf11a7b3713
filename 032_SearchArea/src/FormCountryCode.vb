' Lists the country codes whose Stat is 1 in the lstCC grid, ordered by the country comparer, with
' a localised title and header; double-clicking a row hands that row's code to whichever of the
' two public country objects the caller has set.
Imports LngSelect

Public Class FormCountryCode
    Public ccCls As SBCountry
    Public ccClsS As SSBCountry

    Sub New()
        Application.EnableVisualStyles()
        InitializeComponent()
        cty.HeaderText = LocalisationDb.GetLng(1544)
    End Sub

    Private Sub frmCC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intKey As Long
        Dim aryTemp(1) As Object

        intKey = 0
        Dim lstCodes = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
        lstCodes.Sort(New INavOptions.SIPConst.CountryCcComparer)
        For Each CCode In lstCodes
            If CCode.Stat = 1 Then
                aryTemp(0) = CCode.cc
                aryTemp(1) = CCode.text
                ' The key counts only the rows that are added, so keys run 1, 2, 3 with no gaps
                ' for skipped entries.
                intKey = intKey + 1
                lstCC.Rows.Add(intKey, aryTemp)
            End If
        Next

        Icon = Icon.FromHandle(My.Resources.globe_green.GetHicon)
        text = LocalisationDb.GetLng(1544)
    End Sub

    Private Sub lstCC_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles lstCC.CellDoubleClick
        ' A double-click on the header reports row index -1, so it is ignored.
        If e.RowIndex < 0 Then Exit Sub
        If ccCls IsNot Nothing Then
            ccCls.AddCountry(lstCC.Rows.ItemByIndex(e.RowIndex).Cells(0).Value)
        End If
        ' If both targets are set, each receives the same code.
        If ccClsS IsNot Nothing Then
            ccClsS.AddCountry(lstCC.Rows.ItemByIndex(e.RowIndex).Cells(0).Value)
        End If
    End Sub
End Class
