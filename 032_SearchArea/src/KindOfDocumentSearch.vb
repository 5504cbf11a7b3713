''' <summary>
''' Adds a kd brk with a kd col made by the short AddCol overload, so no pos or cmp is written. The
''' list is comma-joined into kdlst.
''' </summary>
Public Class KindOfDocumentSearch
    Inherits SearchBase

    Public List As New List(Of Integer)

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("kd")
        searchXml.AddCol("kd")
        searchXml.AddColAttribute("kdlst", List)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "KindOfDocumentSearch"
        End Get
    End Property
End Class
