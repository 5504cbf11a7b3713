''' <summary>
''' Adds an Inventor brk whose invlst col carries the integer list comma-joined, for example "4,9",
''' plus the family flag. Pos 0 and cmp 8 are passed through.
''' </summary>
Public Class InventorSearch
    Inherits SearchBase

    Public List As New List(Of Integer)

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("Inventor")
        searchXml.AddCol("invlst", 0, 8)
        searchXml.AddColAttribute("invlst", List)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "InventorSearch"
        End Get
    End Property
End Class
