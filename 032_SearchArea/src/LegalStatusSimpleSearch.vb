Public Class LegalStatusSimpleSearch
    Inherits SearchBase

    Public List As New List(Of Integer)

    ''' <summary>
    ''' The legal states of the rslst list (bits as in VelneZa.LSType); pending (no state yet) is 0.
    ''' </summary>
    Public Enum LegalStatusType
        statusPending = 0
        statusNotSpecified = 1
        statusPublic = 2
        statusGranted = 4
        statusDead = 8
        statusUtilityModel = 16
    End Enum

    ''' <summary>
    ''' Same "ls" bracket as LegalStatusSearch, but the "rs" column holds only the id list, with no
    ''' text.
    ''' </summary>
    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("ls")
        searchXml.AddCol("rs", 0, 8)
        searchXml.AddColAttribute("rslst", List)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "LegalStatusSimpleSearch"
        End Get
    End Property
End Class
