' Represents one evaluation form on the client: creation and modification metadata, plus live
' collections of categories, flags and history entries. Every server operation follows the same
' path. Xml.Creator builds a request, SimpleInterface.ExecuteProcess sends it as an AdvEvaluation
' command, and on success Xml.Parser turns the reply into objects written into this instance. Load
' fills the object from the server, the create methods add single items keyed by the id the server
' assigns, and SaveAll and SaveValues send the in-memory state back.
Namespace AdvancedEvaluation.Models
    Public Class Evaluation
        Private _id As Long
        Private _name As String
        Private _creationUser As Long
        Private _creationTime As DateTime
        Private _lastModifiedUser As Long
        Private _lastModifiedTime As DateTime

        Private _categories As New SortedDictionary(Of Long, Category)
        Private _historyEntries As New List(Of HistoryEntry)
        Private _flags As New SortedDictionary(Of Long, Flag)

        ''' <summary>
        ''' The metadata fields are written only here; no other member of the class changes them
        ''' later.
        ''' </summary>
        Public Sub New(inId As Long, inName As String,
                       inCreationUser As Long, inCreationTime As DateTime,
                       inLastModifiedUser As Long, inLastModifiedTime As DateTime)
            _id = inId
            _name = inName
            _creationUser = inCreationUser
            _creationTime = inCreationTime
            _lastModifiedUser = inLastModifiedUser
            _lastModifiedTime = inLastModifiedTime
        End Sub

        Public ReadOnly Property Id As Long
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property CreationUser As Long
            Get
                Return _creationUser
            End Get
        End Property

        Public ReadOnly Property CreationTime As DateTime
            Get
                Return _creationTime
            End Get
        End Property

        Public ReadOnly Property LastModifiedUser As Long
            Get
                Return _lastModifiedUser
            End Get
        End Property

        Public ReadOnly Property LastModifiedTime As DateTime
            Get
                Return _lastModifiedTime
            End Get
        End Property

        Public ReadOnly Property Categories As SortedDictionary(Of Long, Category)
            Get
                Return _categories
            End Get
        End Property

        Public ReadOnly Property Flags As SortedDictionary(Of Long, Flag)
            Get
                Return _flags
            End Get
        End Property

        Public ReadOnly Property HistoryEntries As List(Of HistoryEntry)
            Get
                Return _historyEntries
            End Get
        End Property

        Private _hasTemporaryEval As Boolean = False
        Public Property HasTemporaryEval As Boolean
            Get
                Return _hasTemporaryEval
            End Get
            Set(value As Boolean)
                _hasTemporaryEval = value
            End Set
        End Property

        ''' <summary>
        ''' Asks the server to delete this evaluation by Id and leaves the local object and its
        ''' collections untouched. True only means the message client produced a response.
        ''' </summary>
        Public Function Delete() As Boolean
            Dim inputxml As String = Xml.Creator.Delete(Id, AdvancedEvaluationType.EvalFormular)
            Dim rc As String = ""
            Dim retId As Integer = 0
            Return SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, rc, retId)
        End Function

        ''' <summary>
        ''' The request is built from Me, and the reply is parsed back into this same instance only
        ''' when ExecuteProcess returns True. On False nothing is parsed and the collections keep
        ''' their previous contents.
        ''' </summary>
        Public Function Load() As Boolean
            Dim outputxml As String = ""
            Dim inputxml As String = Xml.Creator.GetWholeEvaluationFormular(Me)
            Dim retId As Integer = 0
            If SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, outputxml, retId) Then
                Xml.Parser.ParseGetWholeEvaluationForm(Me, outputxml)
                Return True
            Else
                Return False
            End If
        End Function

        Public Function CreateNewCategory(inName As String) As Category
            Dim outputXml As String = ""
            Dim inputxml As String = Xml.Creator.NewCategory(Id, inName)
            Dim retId As Integer = 0
            If SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, outputXml, retId) Then
                Dim result As Category = Xml.Parser.ParseNewCategoryXml(outputXml)
                ' The category is stored under the id from the reply, so an id already present
                ' makes Dictionary.Add throw. A failed call adds nothing and returns Nothing.
                Categories.Add(result.Id, result)
                Return result
            Else
                Return Nothing
            End If
        End Function

        Public Function AddNewFlag() As Flag
            Dim outputXml As String = ""
            Dim inputxml As String = Xml.Creator.NewFlag(Id)
            Dim retId As Integer = 0
            If SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, outputXml, retId) Then
                Dim result As Flag = Xml.Parser.ParseAddNewFlagXml(outputXml)
                ' Same pattern as CreateNewCategory: stored under the server-assigned id, and a
                ' repeated id makes Add throw.
                _flags.Add(result.Id, result)
                Return result
            Else
                Return Nothing
            End If
        End Function

        Public Sub SaveAll(templates As List(Of FieldBase))
            Dim outputXml As String = ""
            Dim inputxml As String = Xml.Creator.SaveWholeEvaluation(Me, templates)
            Dim retId As Integer = 0
            ' The Boolean result of the call is discarded, so SaveAll gives the caller no sign of
            ' whether the save reached the server.
            SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, outputXml, retId)

        End Sub

        ''' <summary>
        ''' Sends this evaluation's current values for the given document, pId and task, and passes
        ''' temporary straight to the request builder. The result only reports whether the server
        ''' answered.
        ''' </summary>
        Public Function SaveValues(docId As Long, pId As Long, taskId As Long, temporary As Boolean) As Boolean
            Dim outputXml As String = ""
            Dim inputxml As String = Xml.Creator.SaveValues(docId, Me, pId, taskId, temporary)
            Dim retId As Integer = 0
            Return SimpleInterface.ExecuteProcess(ServerObject.Type.AdvEvaluation, inputxml, outputXml, retId)
        End Function
    End Class

End Namespace
