''' <summary>
''' Table and field names of server requests, as the request builders name them.
''' </summary>
Public NotInheritable Class TableNames
    Public Const XMLTBL_Info As String = "info"
End Class

Public NotInheritable Class FieldNames
    Public NotInheritable Class Info
        Public Const UsrId As String = "usrid"
        Public Const SessnStr As String = "sessnStr"
    End Class
End Class

''' <summary>
''' The date-type table of the analysis requests (Analyse.AnalyseTools.SetXmlDate).
''' </summary>
Public NotInheritable Class SqlBuilder
    Public NotInheritable Class DbTable
        Public Const DateType As String = "DateType"
    End Class

    Public NotInheritable Class Field
        Public NotInheritable Class DateType
            Public Const IsFiled As String = "isFiled"
            Public Const IsPubDat As String = "isPubDat"
            Public Const IsGranted As String = "isGranted"
            Public Const IsPrio As String = "isPrio"
            Public Const IsFirstPubdat As String = "isFirstPubdat"
        End Class
    End Class
End Class
