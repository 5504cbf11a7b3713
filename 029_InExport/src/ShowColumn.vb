''' <summary>
''' The columns chosen for the Excel export. The export dialog sets them before the download, and
''' ResultListData, CreateRowsAndHeader and ExcelExport_v2 read them.
''' </summary>
Public Module ShowColumn

    Public showCol As New ColumnSelection

    Public Class ColumnSelection
        Public ImgCol As Boolean
        Public TitleCol As Boolean
        Public AbstCol As Boolean
        Public FiledCol As Boolean
        Public AppCol As Boolean
        Public InvCol As Boolean
        Public LegalStatCol As Boolean
        Public PubCol As Boolean
        Public CorpAbstCol As Boolean
        Public IpcCol As Boolean
        Public CpcCol As Boolean
        Public SgtCol As Boolean
        Public FamIdCol As Boolean
        Public FamCol As Boolean
        ''' <summary>
        ''' Family members listed in the family column; 0 lists all.
        ''' </summary>
        Public MaxPatFamCnt As Integer
        Public FamLegalStatCol As Boolean
        Public ShowDocNoLink As Boolean
        Public OppCol As Boolean
        Public PdfDocLink As Boolean
        Public TemplatePath As String = ""
        Public useAsDef As Boolean
        Public PrioDate As Boolean
        Public Citation As Boolean
        Public Granted As Boolean
        Public AppYearNumber As Boolean
        Public Prio As Boolean
        Public CmtFamCol As Boolean
        Public CmtDocCol As Boolean
        Public CmtValCol As Boolean
    End Class

End Module
