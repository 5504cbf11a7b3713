''' <summary>
''' Holds state shared across the library: the user, member ids and document ids, all set by the Itf
''' constructor, so code reading them sees values only after an Itf has been built. GetRecordset
''' returns True and fills its out parameter only for a non-null recordset with rows; on an
''' exception it reports the error and returns False. Itf.GetDocids delegates to a new FamVwMngr.
''' </summary>
Module Glob
  Public User As IxsaLix.Types.User
  Public MemIdLst() As Long
  Public DocIdsLst() As Integer


#Region "Functions"

  Public Function GetRecordset(ByVal inConnector As Common.Data.Database.Connector, _
                               ByVal inSQLQuery As String, _
                               ByRef outRecordset As Common.Data.Database.RecordSet) As Boolean
    GetRecordset = False
    Try
      Dim tmpRecordset As Common.Data.Database.RecordSet = inConnector.GetRecordSet(inSQLQuery)
      If (tmpRecordset IsNot Nothing) AndAlso (tmpRecordset.HasRows) Then
        GetRecordset = True
        outRecordset = tmpRecordset
      End If
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      GetRecordset = False
    End Try
  End Function

#End Region

End Module


Public Class Itf
  Public Sub New(ByVal usr As IxsaLix.Types.User, ByVal memLst() As Long, ByVal docIds() As Integer)
    Glob.User = usr
    Glob.MemIdLst = memLst
    Glob.DocIdsLst = docIds
  End Sub

  Public Function GetDocids() As Integer()
    Dim mngr As New FamVwMngr()
    Return mngr.GetDocIds()
  End Function


End Class
