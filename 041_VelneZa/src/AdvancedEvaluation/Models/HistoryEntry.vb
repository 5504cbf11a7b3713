' Describes one history record of a document: its id, modification time, user, document number and
' mapped status id, all read-only and fixed by the constructor. It can also fetch from the server
' the evaluation stored for that record.
Namespace AdvancedEvaluation.Models
    Public Class HistoryEntry
        Private ReadOnly _id As Long
        Private ReadOnly _lModTime As Date
        Private ReadOnly _user As String
        Private ReadOnly _documentNumber As String
        Private ReadOnly _mappedStatusId As Integer

        Public ReadOnly Property Id() As Long
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property LModTime() As Date
            Get
                Return _lModTime
            End Get
        End Property

        Public ReadOnly Property User() As String
            Get
                Return _user
            End Get
        End Property

        Public ReadOnly Property DocumentNumber() As String
            Get
                Return _documentNumber
            End Get
        End Property

        Public ReadOnly Property MappedStatusId() As Integer
            Get
                Return _mappedStatusId
            End Get
        End Property

        Public Sub New(inId As Long, inLModTime As Date, inUser As String, inDocumentNumber As String, inMappedStatusId As Integer)
            _id = inId
            _lModTime = inLModTime
            _user = inUser
            _documentNumber = inDocumentNumber
            _mappedStatusId = inMappedStatusId
        End Sub

        ''' <summary>
        ''' Sends docId together with this entry's Id as hisId. The reply goes through the same
        ''' parser Server.GetEvaluation uses, so the result is a full Evaluation; a failed call
        ''' returns Nothing.
        ''' </summary>
        Public Function GetCompleteHistory(docId As Long) As Models.Evaluation
            Dim result As String = ""

            If ExecuteProcess(ServerObject.Type.subServer, Xml.Creator.ShowCompleteHistory(docId, Me.Id), result, 0, False, False) Then
                Return Xml.Parser.ParseGetEvaluation(result)
            Else
                Return Nothing
            End If
        End Function
    End Class
End Namespace
