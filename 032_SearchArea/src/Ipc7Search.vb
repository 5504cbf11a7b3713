''' <summary>
''' Adds an ipc7 brk and col with the family flag and the text. When Text is empty nothing is added,
''' so the caller gets no brk from this search.
''' </summary>
Public Class Ipc7Search
    Inherits SearchBase

    Public Text As String

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        If Text.Length = 0 Then
            Return
        End If

        searchXml.AddBrk("ipc7")
        searchXml.AddCol("ipc7", 0, 1)
        searchXml.AddColAttribute("wholefam", FullFamily)
        searchXml.AddColAttribute("txt", Text)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "Ipc7Search"
        End Get
    End Property
End Class
