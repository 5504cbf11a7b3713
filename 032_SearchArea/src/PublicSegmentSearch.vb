''' <summary>
''' Adds an sgt brk whose insgt col carries SgtLst comma-joined in sgtlst, together with the
''' wholefam flag.
''' </summary>
Public Class PublicSegmentSearch
    Inherits SearchBase

    Public SgtLst As New List(Of Integer)

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("sgt")
        searchXml.AddCol("insgt", 0, 8)
        searchXml.AddColAttribute("sgtlst", SgtLst)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "PublicSegmentSearch"
        End Get
    End Property

End Class
