' Holds one evaluation's id, template flag, title and description, and sends it to the server.
' Save has Xml.Creator turn the object plus a project id into a request string, then passes that
' string to ExecuteProcess under the AdvancedEvaluation server-object type. The id and template
' flag are fixed when the object is built, while the title and description may change before
' saving.
Imports VelneZa.AdvancedEvaluation.Xml


Namespace AdvancedEvaluation.Models

Public Class ProjectEvaluation
    Private ReadOnly _evalId As long
    Public ReadOnly Property EvalId() As Long
        Get
            Return _evalId
        End Get
    End Property

    Private ReadOnly _isTemplate As Boolean
    Public ReadOnly Property IsTemplate() As Boolean
        Get
            Return _isTemplate
        End Get
    End Property

    Private _Title As String
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' The read-only id and template fields can only be set here, and the title and description go
    ''' through their property setters.
    ''' </summary>
    Public Sub New(inEvalId As Long, inTitle As String, inDescription As String, inIsTemplate As Boolean)
        _evalId = inEvalId
        Title = inTitle
        Description = inDescription
        _isTemplate = inIsTemplate
    End Sub

    ''' <summary>
    ''' pId goes only into the request XML. Nothing from the server reply in xmlResult is read back
    ''' into this object.
    ''' </summary>
    Public Sub Save(pId As Long)
        Dim prType As Integer = ServerObject.Type.AdvancedEvaluation 'Server-object to call...
        Dim prString As String = Xml.Creator.SaveProjectEvaluation(Me, pId)
        Dim xmlResult As String = "" 'result
        ExecuteProcess(prType, prString, xmlResult)
    End Sub
End Class
End Namespace
