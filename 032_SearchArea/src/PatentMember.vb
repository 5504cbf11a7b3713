''' <summary>
''' One member of a search result: VelneZa's member record with what the result list shows
''' beside it (grant and priority date, forward citations, task item and comment status).
''' </summary>
Public Class PatentMember
    Inherits VelneZa.SipPatentMember

    Public Granted As Date
    Public Prio As Date
    Public CitFrwCnt As Integer
    Public TaskItem As VelneZa.Tasks.Items.Model
    Public DocStatus As VelneZa.Evaluation.Status.Model

    Public ReadOnly Property IsNotRelevant As Boolean
        Get
            Return IsNotRel
        End Get
    End Property
End Class

''' <summary>
''' A family of a search result: its loaded members by member id.
''' </summary>
Public Class PatentFamily
    Inherits Dictionary(Of Integer, PatentMember)

    Public FamId As Integer
    Public FamMaxDocStatus As VelneZa.Evaluation.Status.Model

    Public ReadOnly Property PatentMembers As Dictionary(Of Integer, PatentMember)
        Get
            Return Me
        End Get
    End Property

    Public Function Member(ByVal memId As Integer) As PatentMember
        Return Me(memId)
    End Function
End Class
