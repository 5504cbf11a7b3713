''' <summary>
''' Adds a memlst brk and col with the ids comma-joined, so 10 and 11 become "10,11". The
''' constructor creates the list, so a search with no ids writes an empty memlst value.
''' </summary>
Public Class MemIdListSearch
    Inherits SearchBase

    Public memIds As List(Of Integer)

    Public Sub New()
        memIds = New List(Of Integer)
    End Sub

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("memlst")
        searchXml.AddCol("memlst", 0, 8)
        searchXml.AddColAttribute("memlst", memIds)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "MemIdListSearch"
        End Get
    End Property
End Class
