Namespace Evaluation.Status
    ''' <summary>
    ''' One permission entry tying status StatId to a user or a group, which GrpId decides.
    ''' </summary>
    Public Class DocCmtStatPms
        Public Property PID As Int64 = 0
        Public Property GrpId As Int64 = 0    'if it isn't 0 then access IsOUID = 1, if it is 0 then access IsUserID = 1
        Public Property StatId As Int64 = 0
        ''' <summary>
        ''' Stays none unless set through the constructor or the property.
        ''' </summary>
        Public Property Pms As DocCmtStatPmsType = DocCmtStatPmsType.none

        Public Sub New()
        End Sub
        Public Sub New(ByVal inPID As Int64, ByVal inGrpId As Int64, ByVal inStatId As Int64, ByVal inPms As DocCmtStatPmsType)
            PID = inPID
            GrpId = inGrpId
            StatId = inStatId
            Pms = inPms
        End Sub
    End Class
End Namespace
