''' <summary>
''' Adds an Inventor brk with an inv col that holds the free text in its text attribute, plus the
''' family flag. The text is written even when empty.
''' </summary>
Public Class InventorTextSearch
    Inherits SearchBase

    Public Text As String

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("Inventor")
        searchXml.AddCol("inv", 0, 8)
        searchXml.AddColAttribute("text", Text)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "InventorTextSearch"
        End Get
    End Property
End Class
