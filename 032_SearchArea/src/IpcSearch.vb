''' <summary>
''' Adds one ipc brk whose single col holds four classification lists, each comma-joined into its
''' own attribute, plus the smartsel and wholefam flags as lower-case true or false.
''' </summary>
Public Class IpcSearch
    Inherits SearchBase

    Public IpcList As New List(Of Integer)
    Public EclaList As New List(Of Integer)
    Public IcoList As New List(Of Integer)
    Public CpcList As New List(Of Integer)
    Public smartSel As Boolean

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("ipc")
        searchXml.AddCol("ipc", 0, 8)
        ' All four lists are always written; an empty list yields an empty attribute rather than
        ' being left out.
        searchXml.AddColAttribute("ipclsta", IpcList)
        searchXml.AddColAttribute("eclalst", EclaList)
        searchXml.AddColAttribute("icolst", IcoList)
        searchXml.AddColAttribute("cpclst", CpcList)
        searchXml.AddColAttribute("smartsel", smartSel)
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub
    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "IpcSearch"
        End Get
    End Property
End Class
