Imports System.Xml

''' <summary>
''' The constant lists of the program, read from an XML file (const.xml beside the program):
''' countries (CountryCode; Stat 1 = offered for selection), kinds of documents (FkdMat; Type 0
''' application, 1 utility model, 2 grant) and legal-status codes (FprsMat). Each row is an element
''' whose attributes are the fields.
''' </summary>
Public Class SIPConst

    ''' <summary>
    ''' One row of the CountryCode list. CcId and Stat go through CLng and CInt, so a missing
    ''' attribute (read as "") or a non-numeric one makes the constructor throw.
    ''' </summary>
    Public Class CountryCode
        Public CcId As Long
        Public Cc As String = ""
        Public Text As String = ""
        Public Stat As Integer
    End Class

    ''' <summary>
    ''' One kind of document of a country; FkdMatCcKdComparer orders rows by Cc and then Kd.
    ''' </summary>
    Public Class FkdMat
        Public KdId As Long
        Public Cc As String = ""
        Public Kd As String = ""
        Public Txt As String = ""
        Public Type As Integer
    End Class

    ''' <summary>
    ''' One legal-status code of a country; Kd is kept as read, but FprsCcPrsComparer orders only by
    ''' Cc and Prs.
    ''' </summary>
    Public Class FprsMat
        Public PrsId As Long
        Public Cc As String = ""
        Public Prs As String = ""
        Public Kd As String = ""
        Public Txt As String = ""
    End Class

    ''' <summary>
    ''' Orders countries by code, ignoring case, so "de" and "DE" compare equal.
    ''' </summary>
    Public Class CountryCcComparer
        Implements IComparer(Of CountryCode)
        Public Function Compare(ByVal x As CountryCode, ByVal y As CountryCode) As Integer Implements IComparer(Of CountryCode).Compare
            Return String.Compare(x.Cc, y.Cc, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' Compares kinds by country only, so List.Sort leaves the kinds of one country in no set order
    ''' among themselves.
    ''' </summary>
    Public Class FkdMatCcComparer
        Implements IComparer(Of FkdMat)
        Public Function Compare(ByVal x As FkdMat, ByVal y As FkdMat) As Integer Implements IComparer(Of FkdMat).Compare
            Return String.Compare(x.Cc, y.Cc, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' Country first, kind second, e.g. ("AT","U") before ("DE","A") before ("DE","B1").
    ''' </summary>
    Public Class FkdMatCcKdComparer
        Implements IComparer(Of FkdMat)
        Public Function Compare(ByVal x As FkdMat, ByVal y As FkdMat) As Integer Implements IComparer(Of FkdMat).Compare
            Dim res As Integer = String.Compare(x.Cc, y.Cc, StringComparison.OrdinalIgnoreCase)
            If res = 0 Then res = String.Compare(x.Kd, y.Kd, StringComparison.OrdinalIgnoreCase)
            Return res
        End Function
    End Class

    ''' <summary>
    ''' Same two-level order for legal-status codes: country, then status code.
    ''' </summary>
    Public Class FprsCcPrsComparer
        Implements IComparer(Of FprsMat)
        Public Function Compare(ByVal x As FprsMat, ByVal y As FprsMat) As Integer Implements IComparer(Of FprsMat).Compare
            Dim res As Integer = String.Compare(x.Cc, y.Cc, StringComparison.OrdinalIgnoreCase)
            If res = 0 Then res = String.Compare(x.Prs, y.Prs, StringComparison.OrdinalIgnoreCase)
            Return res
        End Function
    End Class

    ''' <summary>
    ''' Filled once by the constructor, in document order; ReadOnly fixes only the references, so
    ''' callers can still sort or change the lists.
    ''' </summary>
    Public ReadOnly CountryCodeList As New List(Of CountryCode)
    Public ReadOnly FkdMatList As New List(Of FkdMat)
    Public ReadOnly FprsMatList As New List(Of FprsMat)

    Public Sub New(ByVal fileName As String)
        Dim doc As New XmlDocument()
        ' Without a resolver, external DTDs or entities named in the file are not fetched.
        doc.XmlResolver = Nothing
        doc.Load(fileName)
        ' Only Row elements directly under each section are read; a missing section leaves its
        ' list empty.
        For Each r As XmlElement In doc.SelectNodes("/SIPConst/CountryCode/Row")
            CountryCodeList.Add(New CountryCode With {.CcId = CLng(r.GetAttribute("CcId")), .Cc = r.GetAttribute("Cc"),
                                .Text = r.GetAttribute("Text"), .Stat = CInt(r.GetAttribute("Stat"))})
        Next
        For Each r As XmlElement In doc.SelectNodes("/SIPConst/FkdMat/Row")
            FkdMatList.Add(New FkdMat With {.KdId = CLng(r.GetAttribute("KdId")), .Cc = r.GetAttribute("Cc"), .Kd = r.GetAttribute("Kd"),
                           .Txt = r.GetAttribute("Txt"), .Type = CInt(r.GetAttribute("Type"))})
        Next
        ' Here only PrsId is numeric, so it is the one attribute that must parse.
        For Each r As XmlElement In doc.SelectNodes("/SIPConst/FprsMat/Row")
            FprsMatList.Add(New FprsMat With {.PrsId = CLng(r.GetAttribute("PrsId")), .Cc = r.GetAttribute("Cc"), .Prs = r.GetAttribute("Prs"),
                            .Kd = r.GetAttribute("Kd"), .Txt = r.GetAttribute("Txt")})
        Next
    End Sub

End Class
