Option Strict Off

Public Class ExportPath

    ''' <summary>
    ''' Reads and writes go straight to the shared user-settings instance, so the value persists
    ''' wherever that object stores it.
    ''' </summary>
    Public Shared Function ReadPDFExportPath() As String
        Return INavOptions.InavUserIni.Instance.PDFExportPath
    End Function

    Public Shared Sub SavePDFExportPath(exportpath As String)
        INavOptions.InavUserIni.Instance.PDFExportPath = exportpath
    End Sub

    ''' <summary>
    ''' Shared and writable, so any code can change this limit for the whole application; it starts
    ''' at 50.
    ''' </summary>
    Public Shared MaxPDFExportsAtOnce As Integer = 50
End Class
