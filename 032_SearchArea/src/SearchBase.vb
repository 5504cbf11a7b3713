''' <summary>
''' Base for every search node. Each leaf writes its own brk and col into a shared InavXMLCreator
''' through GetInavXML, while IsOperator and IsFunction default to False.
''' </summary>
Public MustInherit Class SearchBase

    Public Property FullFamily As Boolean
    Public MustOverride ReadOnly Property SearchName As String
    Public MustOverride Sub GetInavXML(searchXml As InavXMLCreator)
    Protected Sub New()
    End Sub
    Public Overridable Function IsFunction() As Boolean
        Return False
    End Function

    Public Overridable Function IsOperator() As Boolean
        Return False
    End Function
End Class
