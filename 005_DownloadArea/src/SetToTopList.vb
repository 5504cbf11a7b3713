''' <summary>
''' Maps trimmed, lowercased country codes to a priority number taken from the "SetToTopList" server
''' user options, then uses that map to pick one patent member. Init runs from the constructor: for
''' each known country code, it stores Val2 of the first option whose Val1 equals the code's id.
''' Member returns the member whose country has the lowest priority. If no member's country is in
''' the map, it falls back to the first member enumerated.
''' </summary>
Public Class SetToTopList
  Inherits Dictionary(Of String, Integer)

#Region "Definitions"

#End Region 'Definitions

#Region "Constructors"

  Public Sub New()
    Init()
  End Sub

#End Region 'Constructors

#Region "Public Functions"

  Public Sub Init()
    Dim opt As VelneZa.ServerOptionList.SvrOpt() = (New VelneZa.ServerOptionList(VelneZa.ServerUserOptions.UserOptions, "SetToTopList")).GetOptionList
    Dim ccList As List(Of INavOptions.SIPConst.CountryCode) = INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
    For Each ccodeX As INavOptions.SIPConst.CountryCode In ccList
      For Each val As VelneZa.ServerOptionList.SvrOpt In opt
        If val.Val1 = ccodeX.CcId Then
          ' Dictionary.Add throws if two codes reduce to the same key, or if Init runs a second
          ' time on the same instance.
          Me.Add(ccodeX.Cc.Trim.ToLower, val.Val2)
          Exit For
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' returns that member which contains a country code of toplist with least index
  ''' </summary>
  ''' <param name="memList"></param>
  Public Function Member(ByVal memList As Dictionary(Of Integer, SearchArea.PatentMember)) As SearchArea.PatentMember
    Dim retMem As SearchArea.PatentMember = Nothing
    Dim lastOrdr As Long = Long.MaxValue
    Dim ordr As Integer = 0
    Dim eum As System.Collections.IEnumerator = memList.Values.GetEnumerator
    Dim locMember As SearchArea.PatentMember
    ' memList must hold at least one member; on an empty dictionary, reading Current after a False
    ' MoveNext throws.
    eum.MoveNext()
    retMem = eum.Current


    For Each locMember In memList.Values
      If Me.ContainsKey(locMember.CC.Trim.ToLower) Then
        ordr = Me(locMember.CC.Trim.ToLower)
        ' The strict comparison keeps the earlier member on ties. For example, if de and us both
        ' map to 1, the first one enumerated wins.
        If ordr < lastOrdr Then
          lastOrdr = ordr
          retMem = locMember
        End If
      End If
    Next

    Return retMem
  End Function

#End Region 'Public Functions

End Class
