' Base for every evaluation field kind. Type, id and template flag are fixed at construction,
' while Points, Name and Required stay writable. Each subclass decides through ValueChanged
' whether its current value differs from the one loaded, and through OpenTemporary how a stored
' temporary value replaces the current one.
Namespace AdvancedEvaluation.Models
    Public MustInherit Class FieldBase

        Protected ReadOnly _type As FieldTypes
        Public ReadOnly Property Type As FieldTypes
            Get
                Return _type
            End Get
        End Property

        Protected ReadOnly _id As Long
        Public ReadOnly Property Id As Long
            Get
                Return _id
            End Get
        End Property

        Protected ReadOnly _isTemplate As Boolean = False
        Public ReadOnly Property IsTemplate As Boolean
            Get
                Return _isTemplate
            End Get
        End Property

        Public Property Points As Long
        Public Property Name As String
        Public Property Required As Boolean

        Public Sub New(inType As FieldTypes, inId As Long, inName As String, inIsTemplate As Boolean, inRequired As Boolean)
            _type = inType
            _id = inId
            Name = inName
            _isTemplate = inIsTemplate
            Required = inRequired
        End Sub

        Public MustOverride ReadOnly Property ValueChanged As Boolean

        Public MustOverride Sub OpenTemporary()

        ''' <summary>
        ''' Deletes the field on the server as kind Field using only Id; the object is not removed
        ''' from any local collection.
        ''' </summary>
        Public Function Delete() As Boolean
            Dim inputxml As String = Xml.Creator.Delete(Id, AdvancedEvaluationType.Field)
            Dim rc As String = ""
            Dim retId As Integer = 0
            Return SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, rc, retId)
        End Function
    End Class
End Namespace
