' Holds the search area's process-wide state: GlobalDeclarations bundles the current user, paths,
' result set, search object and helper lists, and the MeGlob module hands out one lazily created
' instance through Glob, so every reader and writer works on the same fields. GlobalMethods adds a
' helper that only reports success for a query that returns rows, and SearchBlockType numbers the
' kinds of search blocks.
Imports Common.Data.FileIO

Public Class GlobalDeclarations

   Enum AreaLocation
      glob = 2
   End Enum

   'blocks must start with 1
   Enum SearchBlockType
      ''' <summary>
      ''' Phrase is 1 and the unnumbered members count on from it, so IPC is 2 and PublicSegment is
      ''' 10; 11, 13 and 14 are skipped, and SavedSearch stands apart at 4096.
      ''' </summary>
      Phrase = 1
      IPC
      Period
      Applicant
      Inventor
      CountryCode
      KindOfDoc
      LegalStat
      ResultSet
      PublicSegment
      LegalStatEval = 12
      Container = 15
      FamComment = 16
      DocComment = 17
      AddFldPub = 18
      Patentunit = 19
      SimplePhrase = 20
      SimpleIPC = 21
      SimplePeriod = 22
      SimpleApplicant = 23
      SimpleCountryCode = 24
      SimplePublicSegment = 25
      SimpleInventor = 26

      SavedSearch = 4096
   End Enum

   Public ResultSet As VelneZa.ResultSet.ResultSetList
   Public User As IxsaLix.Types.User
   Public SearchHistory
   Public SearchList As SavedSearchList
   Public SearchConverter As cSearchConverter.Itf = Nothing
   Public ServerTreeList As SIPServerTreeWPF.ServerTree_Itf
   Public FullTextTerms As String = ""
   Public SearchObject As IxsaLix.Types.Search.Object
   Public XMLCondition As String
   Public SearchDbPath As String = ""
   ''' <summary>The local INav database of the old evaluation and field blocks.</summary>
   Public INavOpenPath As String = ""

   Public SvrDocCmt As New ServerDocComment
   Public SvrAddFld As New ServerAdditionalField
   Public KindOfDoc As New KindOfDocumentList
   Public AddFldAutoCompl As New AddFldAutoComplete
   ' The word list window (WPF); untyped, so this class also loads where WPF does not run.
   Public FrmWrdLst As Object

   ''' <summary>
   ''' Default property, so code can write Glob(id) to get the localised text for a language id.
   ''' </summary>
   Default Public ReadOnly Property Language(ByVal inLgId As Long) As String
      Get
         Return LngSelect.LocalisationDb.GetLng(inLgId)
      End Get
   End Property

End Class


Public Class GlobalMethods
   ''' <summary>
   ''' Returns True and sets outRecordset only when the query yields a non-null recordset with at
   ''' least one row; on an empty result or a thrown error the out value keeps what the caller
   ''' passed in, and an error is reported, not rethrown.
   ''' </summary>
   Public Function GetRecordset(ByVal inConnector As Common.Data.Database.Connector, _
            ByVal inSQLQuery As String, _
            ByRef outRecordset As Common.Data.Database.RecordSet) As Boolean
      Dim success As Boolean = False
      Try
         Dim lclRecordSet As Common.Data.Database.RecordSet = inConnector.GetRecordSet(inSQLQuery)
         If lclRecordSet IsNot Nothing Then
            If lclRecordSet.HasRows Then
               success = True
               outRecordset = lclRecordSet
            End If
         End If

      Catch ex As Exception
         Common.Diagnostics.ErrorReporting.ReportError(ex)
         success = False
      End Try

      Return success
   End Function
End Class

Module MeGlob
   Public Methods As New GlobalMethods()

   Private m_glob As GlobalDeclarations
   ''' <summary>
   ''' Creates the instance on first access and returns the same one on every later access.
   ''' </summary>
   Public ReadOnly Property Glob() As GlobalDeclarations
      Get
         If m_glob Is Nothing Then
            m_glob = New GlobalDeclarations
         End If
         Return m_glob
      End Get
   End Property


End Module
