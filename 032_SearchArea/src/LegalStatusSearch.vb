''' <summary>
''' Adds an ls brk whose prs col carries the state list comma-joined in rslst, the free text in
''' rstxt, and the family flag.
''' </summary>
Public Class LegalStatusSearch
    Inherits SearchBase

    Public Text As String
    Public List As New List(Of Integer)

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("ls")
        searchXml.AddCol("prs", 0, 8)
        searchXml.AddColAttribute("rslst", List)
        searchXml.AddColAttribute("rstxt", Text)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "LegalStatusSearch"
        End Get
    End Property
End Class
