''' <summary>
''' Adds one document-comment condition to an InavXMLCreator: a fresh brk and col, then optional
''' date, text, status and user attributes, each written only when its Search flag is set. The col
''' must exist before any attribute call, so the order AddBrk, AddCol, AddColAttribute is required.
''' </summary>
Public Class DocCommentSearch
    Inherits SearchBase

    Public SearchDate As Boolean
    Public Date1 As Date
    Public Date2 As Date
    Public DateSearchType As DateRangeSearch.DateRangeSearchRangeType

    Public SearchUser As Boolean
    Public User As New List(Of Integer)

    Public SearchStatus As Boolean
    Public Status As New List(Of Integer)

    Public SearchText As Boolean
    Public Text As String

    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("doccmt")
        searchXml.AddCol("doccmt", 0, 1)
        searchXml.AddColAttribute("wholefam", FullFamily)

        If SearchDate Then
            ' Both dates become OLE Automation serial numbers, and Date2 only matters for between.
            ' With serials 45000 and 45010, between yields "45000+45010" and afterDate1 yields
            ' ">45000"; any other type leaves the dte attribute empty.
            Dim tmpd1 As Double = Date1.ToOADate()
            Dim tmpd2 As Double = Date2.ToOADate()
            Dim tmpStr As String = ""
            If DateSearchType = DateRangeSearch.DateRangeSearchRangeType.equalDate1 Then
                tmpStr = tmpd1.ToString()
            ElseIf DateSearchType = DateRangeSearch.DateRangeSearchRangeType.afterDate1 Then
                tmpStr = ">" & tmpd1.ToString()
            ElseIf DateSearchType = DateRangeSearch.DateRangeSearchRangeType.beforeDate1 Then
                tmpStr = "<" & tmpd1.ToString()
            ElseIf DateSearchType = DateRangeSearch.DateRangeSearchRangeType.between Then
                tmpStr = tmpd1.ToString() & "+" & tmpd2.ToString()
            End If
            searchXml.AddColAttribute("dte", tmpStr)
        End If
        If SearchText Then
            searchXml.AddColAttribute("txt", Text)
        End If

        If SearchStatus Then
            ' The status and user lists are written comma-joined, for example "1,4".
            searchXml.AddColAttribute("stat", Status)
        End If

        If SearchUser Then
            searchXml.AddColAttribute("usr", User)
        End If
    End Sub

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "DocCommentDateSearch"
        End Get
    End Property
End Class
