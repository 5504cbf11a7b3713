''' <summary>
''' Adds an fterms brk with one col that carries the family flag and the text. An empty Text adds
''' nothing to the creator, and Text must not be Nothing because its Length is read first.
''' </summary>
Public Class FTermSearch
    Inherits SearchBase

    Public Text As String

    Public Sub New()
    End Sub

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        If Text.Length = 0 Then
            Return
        End If

        searchXml.AddBrk("fterms")
        searchXml.AddCol("fterms", 0, 1)
        searchXml.AddColAttribute("wholefam", FullFamily)
        searchXml.AddColAttribute("txt", Text)
    End Sub

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "FTermSearch"
        End Get
    End Property
End Class
