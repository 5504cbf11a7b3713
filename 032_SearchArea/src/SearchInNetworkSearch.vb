''' <summary>
''' Adds a SearchInNetworkSearch brk holding one InNetworkSearch col, made by the short AddCol
''' overload, with no attributes, not even wholefam.
''' </summary>
Public Class SearchInNetworkSearch
    Inherits SearchBase

    Public Sub New()
    End Sub

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("SearchInNetworkSearch")
        searchXml.AddCol("InNetworkSearch")
    End Sub

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "SearchInNetworkSearch"
        End Get
    End Property
End Class
