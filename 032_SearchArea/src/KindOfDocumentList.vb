' Maps kind-of-document codes to their ids, keyed as lower-case text of a country code, a space
' and the kind, and fills itself from the option list on the first lookup. GetKdIds turns a user
' expression into every matching id, with or without a country and with a trailing asterisk acting
' as a prefix wildcard.
Imports LngSelect
Imports IxsaLix.Types.Search
Imports cSearchConverter
Imports SBC = SearchArea.GlobalDeclarations.SearchBlockType

Public Class KindOfDocumentList
   Inherits Dictionary(Of String, Int64)

#Region "Private variables"
   Dim mInitDone As Boolean = False
#End Region
#Region "Initialisation"
   ''' <summary>
   ''' Clears before refilling, so a repeated call rebuilds the map; Add throws if two entries give
   ''' the same key after lower-casing and trimming.
   ''' </summary>
   Public Sub Init()
      Dim KindOfDoc As List(Of INavOptions.SIPConst.FkdMat) = INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList

      Clear()
      For Each k As INavOptions.SIPConst.FkdMat In KindOfDoc
         Dim kd As String = k.Cc & " " & k.Kd
         Add(kd.ToLower.Trim, k.KdId)
      Next
      mInitDone = True
   End Sub
#End Region

#Region "Properties"
   Public ReadOnly Property InitDone() As Boolean
      Get
         Return mInitDone
      End Get
   End Property
#End Region

#Region "Public methods"
   Public Function ContainsKD(ByVal inKD As String) As Boolean
      If Not mInitDone Then
         Init()
      End If
      Return ContainsKey(inKD)
   End Function

   ''' <summary>
   ''' The key must already be lower-case and trimmed; a missing key throws, which is why GetKdIds
   ''' checks ContainsKD first.
   ''' </summary>
   Public Function GetKdId(ByVal inKD As String) As Int64
      If Not mInitDone Then
         Init()
      End If
      Return Item(inKD)
   End Function

   Public Function GetKdIds(ByVal inExpression As String) As Int64()
      If Not mInitDone Then
         Init()
      End If

      Dim termToSearch As String = inExpression.ToLower.Trim
      Dim kdIds As New List(Of Int64)
      Dim hasCc As Boolean = False
      Dim hasWildcard As Boolean = False
      ' A space at index 2 means a two-letter country prefix, so "EP A*" becomes "ep a" and
      ' matches keys such as "ep a1" as a prefix; without a country, "A1" is compared with every
      ' key minus its first two characters, matching that kind in all countries.
      If termToSearch.IndexOf(" ") = 2 Then
         hasCc = True
      End If
      If termToSearch.EndsWith("*") Then
         hasWildcard = True
      End If

      termToSearch = termToSearch.Trim().Trim("*"c)

      If hasCc Then
         If hasWildcard Then
            For Each entry As KeyValuePair(Of String, Int64) In Me
               If entry.Key.StartsWith(termToSearch) Then
                  kdIds.Add(entry.Value)
               End If
            Next
         Else
            If ContainsKD(termToSearch) Then
               kdIds.Add(GetKdId(termToSearch))
            End If
         End If
      Else
         For Each entry As KeyValuePair(Of String, Int64) In Me
            Dim shortTerm As String = entry.Key.Substring(2).Trim
            If hasWildcard Then
               If shortTerm.StartsWith(termToSearch) Then
                  kdIds.Add(entry.Value)
               End If
            Else
               If shortTerm = termToSearch Then
                  kdIds.Add(entry.Value)
               End If

            End If
         Next
      End If

      Return kdIds.ToArray
   End Function
#End Region

End Class
