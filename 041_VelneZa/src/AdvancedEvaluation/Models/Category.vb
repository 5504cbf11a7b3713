' Keeps one category of an evaluation form and keeps its field map in step with the server. Each
' change method first sends a request built by Xml.Creator through ExecuteProcess. It touches the
' local Fields map only when that call returns True, so a failed call leaves the object unchanged.
' Fields is keyed by field id and sorted, which sets the order in which later save requests visit
' a category's fields.
Namespace AdvancedEvaluation.Models
    Public Class Category

        Private _id As Long
        Private _name As String
        Private _creationUser As Long
        Private _creationTime As Date
        Private _lastModifiedUser As Long
        Private _lastModifiedTime As Date
        ''' <summary>
        ''' Keyed by field id. SortedDictionary enumerates in ascending key order, so ids added as
        ''' 7, 3, 12 come out as 3, 7, 12.
        ''' </summary>
        Private _fields As SortedDictionary(Of Long, FieldBase)

        Public Sub New(inId As Long, inName As String, inCreationUser As Long, inCreationTime As Date, inLastModifiedUser As Long, inLastModifiedTime As Date)
            _id = inId
            _name = inName
            _creationUser = inCreationUser
            _creationTime = inCreationTime
            _lastModifiedUser = inLastModifiedUser
            _lastModifiedTime = inLastModifiedTime

            _fields = New SortedDictionary(Of Long, FieldBase)()
        End Sub

        ReadOnly Property Id() As Long
            Get
                Return _id
            End Get
        End Property

        Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        ReadOnly Property CreationUser() As Long
            Get
                Return _creationUser
            End Get
        End Property

        ReadOnly Property CreationTime() As Date
            Get
                Return _creationTime
            End Get
        End Property

        ReadOnly Property LastModifiedUser() As Long
            Get
                Return _lastModifiedUser
            End Get
        End Property

        ReadOnly Property LastModifiedTime() As Date
            Get
                Return _lastModifiedTime
            End Get
        End Property

        ''' <summary>
        ''' Returns the internal dictionary itself, so entries added or removed by callers change
        ''' this category directly and no server call is made.
        ''' </summary>
        ReadOnly Property Fields() As SortedDictionary(Of Long, FieldBase)
            Get
                Return _fields
            End Get
        End Property

        ''' <summary>
        ''' The reply is parsed into a field, which is stored under its own Id. If the parser
        ''' returns Nothing, that Nothing is returned and nothing is stored. A failed server call
        ''' also yields Nothing. Add throws if the Id is already a key.
        ''' </summary>
        Public Function CreateNewField(inType As FieldTypes, inName As String, inIsTemplate As Boolean) As FieldBase
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.NewField(Id, inName, inType, inIsTemplate), result, 0, False, False) Then
                Dim newField As FieldBase = Xml.Parser.ParseNewFieldXml(result)
                If newField IsNot Nothing Then
                    Me.Fields.Add(newField.Id, newField)
                End If
                Return newField
            End If

            Return Nothing
        End Function

        Public Function Delete() As Boolean
            ' Only sends the delete request and reports whether it succeeded; no local collection
            ' is changed here.
            Return ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.Delete(Id, AdvancedEvaluationType.Category), "", 0, False, False)
        End Function

        ''' <summary>
        ''' Links an existing template field to this category on the server, then stores f under
        ''' f.Id; Add throws if f.Id is already a key.
        ''' </summary>
        Public Function AddFieldTemplate(f As Models.FieldBase) As Boolean
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.AddFieldTemplateToCategory(Id, f.Id), result, 0, False, False) Then
                Me._fields.Add(f.Id, f)
                Return True
            End If

            Return False
        End Function

        Public Function RemoveFieldTemplate(f As Models.FieldBase) As Boolean
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.RemoveFieldTemplateFromCategory(Id, f.Id), result, 0, False, False) Then
                ' Remove returns False without error when the id is absent, and the method still
                ' reports True.
                Me._fields.Remove(f.Id)
                Return True
            End If

            Return False
        End Function

    End Class
End Namespace
