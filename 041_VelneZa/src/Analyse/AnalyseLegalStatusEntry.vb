Namespace Analyse
    ''' <summary>
    ''' Adds one counter per legal status to AnalyseEntry; the inherited Count is not derived from
    ''' them.
    ''' </summary>
    Public Class AnalyseLegalStatusEntry
        Inherits AnalyseEntry

        Public Property DeadCount As Long
        Public Property GrantedCount As Long
        Public Property PublishedCount As Long
        Public Property UtilityModelCount As Long
    End Class
End Namespace
