''' <summary>
''' Emits a date-range criterion. Type picks the break and column name. RangeType picks the column's
''' third argument and decides how the two dates fill d1 and d2, each written as an OLE Automation
''' date string.
''' </summary>
Public Class DateRangeSearch
  Inherits SearchBase

  Public Type As DateRangeSearchType
  Public RangeType As DateRangeSearchRangeType
  Public Date1 As Date
  Public Date2 As Date

  Public Overrides Sub GetInavXML(ByVal searchXml As InavXMLCreator)
    ' A Type outside the five enum members leaves t empty, which gives a break and a column with
    ' an empty name.
    Dim t As String = ""
    If Type = DateRangeSearchType.pubdat Then
      t = "pubdat"
    ElseIf Type = DateRangeSearchType.filed Then
      t = "filed"
    ElseIf Type = DateRangeSearchType.first Then
      t = "first"
    ElseIf Type = DateRangeSearchType.fstgrantdat Then
      t = "fstgrantdat"
    ElseIf Type = DateRangeSearchType.priodat Then
      t = "priodat"
    End If

    Dim d1 As Double = Date1.ToOADate
    Dim d2 As Double = Date2.ToOADate
    ' The dates are ordered only when both convert to nonzero values. This runs before RangeType
    ' is read, so the single-date modes then use the earlier date: with Date1 at 45000 and Date2
    ' at 44000, afterDate1 writes d1 = 44000.
    If d1 <> 0 And d2 <> 0 Then
      If d1 > d2 Then
        Dim dtemp As Double = d1
        d1 = d2
        d2 = dtemp
      End If
    End If

    searchXml.AddBrk(t)
    If RangeType = DateRangeSearchRangeType.between Then
      searchXml.AddCol(t, 0, 6)
      searchXml.AddColAttribute("d1", CStr(Math.Min(d1, d2)))
      searchXml.AddColAttribute("d2", CStr(Math.Max(d1, d2)))
    ElseIf RangeType = DateRangeSearchRangeType.beforeDate1 Then
      searchXml.AddCol(t, 0, 2)
      searchXml.AddColAttribute("d1", "0")
      searchXml.AddColAttribute("d2", CStr(d1))
    ElseIf RangeType = DateRangeSearchRangeType.afterDate1 Then
      searchXml.AddCol(t, 0, 3)
      searchXml.AddColAttribute("d1", CStr(d1))
      searchXml.AddColAttribute("d2", "0")
    ElseIf RangeType = DateRangeSearchRangeType.equalDate1 Then
      searchXml.AddCol(t, 0, 1)
      searchXml.AddColAttribute("d1", CStr(d1))
      searchXml.AddColAttribute("d2", CStr(d1))
    Else
      ' Any RangeType value outside the enum falls back to argument 0, with the dates ordered by
      ' Min and Max.
      searchXml.AddCol(t, 0, 0)
      searchXml.AddColAttribute("d1", CStr(Math.Min(d1, d2)))
      searchXml.AddColAttribute("d2", CStr(Math.Max(d1, d2)))
    End If
    searchXml.AddColAttribute("wholefam", FullFamily)
  End Sub

  Public Overrides ReadOnly Property SearchName() As String
    Get
      Return "DateRangeSearch"
    End Get
  End Property

  Public Enum DateRangeSearchType
    pubdat
    filed
    first
    fstgrantdat
    priodat
  End Enum

  Public Enum DateRangeSearchRangeType
    between
    afterDate1
    beforeDate1
    equalDate1
  End Enum
End Class
