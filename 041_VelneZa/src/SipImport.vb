' Converts between patent-number lists and the XML used by the server: one method parses a
' "Result" table into two lookups keyed by member id and document id, and the other writes a list
' of patent numbers and search options into a request.
Imports System.Xml
Imports Common
Imports Common.Data.Extensions.Patent

Public Class SipImport

  Public Function GetMemIdDocIds(ByRef memids As Dictionary(Of Long, String), ByRef docids As Dictionary(Of Long, String), ByVal res As String) As Boolean
    Dim x As New Data.XML.Manager(res)
    Dim retValue As Boolean = False

    ' True means the reply was valid and had a "Result" table, even with zero rows. Dictionary.Add
    ' throws on a key already present, so a repeated memId or docId ends the loop with the earlier
    ' rows already added.
    If x.IsValid AndAlso x.SetTable("Result") Then
      Do While x.Next()
        memids.Add(Convert.ToInt64(x.ValStr("memId")), x.ValStr("cc") & " " & x.ValStr("docno") & " " & x.ValStr("kd"))
        docids.Add(Convert.ToInt64(x.ValStr("docId")), x.ValStr("cc") & " " & x.ValStr("docno") & " " & x.ValStr("kd"))
      Loop
      retValue = True
    End If

    Return retValue
  End Function

  Public Function CreatePatNoCondition(inPatNoList As ArrayList, searchOptions As Integer) As String
    Dim x As New Data.XML.Manager

    x.AddTable("patSearchinfo")
    x.AddNew()
    x.ValNum("searchOptions") = searchOptions

    x.AddTable("patlist")
    ' Items are read late-bound and must expose cc, docno and kd; docno is written under the
    ' column name "dn".
    For Each patNo In inPatNoList
      x.AddNew()
      x.ValStr("cc") = patNo.cc
      x.ValStr("dn") = patNo.docno
      x.ValStr("kd") = patNo.kd
    Next patNo

    Return x.Source
  End Function

End Class
