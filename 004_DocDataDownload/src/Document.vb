' Holds one requested document and the data downloaded for it. Parameter carries the requested
' download flags, which the parsers test bit by bit, and Values keeps one DownloadValue per
' parameter. The CC, DocNo and KD properties and GetDocNo look up the document's own entry in its
' Family value. They return an empty string until that value exists and contains DocId. Each value
' class sets its Parameter key in its constructor, and that key decides where it is stored.
Imports System.Drawing
Public Class Document
    Public DocId As Long = 0
    Public MemId As Long = 0
    ''' <summary>
    ''' May combine several flags; a document is picked for a parameter only if all of that
    ''' parameter's bits are set here.
    ''' </summary>
    Public Parameter As DownloadParameter = DownloadParameter.None
    ''' <summary>
    ''' The parsers may store one value instance on several documents at once.
    ''' </summary>
    Public Values As New Dictionary(Of DownloadParameter, DownloadValue)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' MemId stays 0 with this overload.
    ''' </summary>
    Public Sub New(ByVal inDocId As Long, ByVal inPar As DownloadParameter)
        SubNew(inDocId, 0, inPar)
    End Sub
    Public Sub New(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inPar As DownloadParameter)
        SubNew(inDocId, inMemId, inPar)
    End Sub
    Private Sub SubNew(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inPar As DownloadParameter)
        DocId = inDocId
        MemId = inMemId
        Parameter = inPar
    End Sub
    Public Function GetDocNo() As String
        If Values.ContainsKey(DownloadParameter.Family) Then
            Dim family As FamilyValue = Values(DownloadParameter.Family)
            If family.List.ContainsKey(DocId) Then
                Return family.List(DocId).FullName
            End If
        End If
        Return ""
    End Function
    Public ReadOnly Property CC As String
        Get
            If Values.ContainsKey(DownloadParameter.Family) Then
                Dim family As FamilyValue = Values(DownloadParameter.Family)
                If family.List.ContainsKey(DocId) Then
                    Return family.List(DocId).CC
                End If
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property DocNo As String
        Get
            If Values.ContainsKey(DownloadParameter.Family) Then
                Dim family As FamilyValue = Values(DownloadParameter.Family)
                If family.List.ContainsKey(DocId) Then
                    Return family.List(DocId).DocNo
                End If
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property KD As String
        Get
            If Values.ContainsKey(DownloadParameter.Family) Then
                Dim family As FamilyValue = Values(DownloadParameter.Family)
                If family.List.ContainsKey(DocId) Then
                    Return family.List(DocId).KD
                End If
            End If
            Return ""
        End Get
    End Property

End Class

#Region "Value classes"
Public Class DownloadValue
    ''' <summary>
    ''' Key under which SetDownloadValue stores the value; a value left at None is stored under
    ''' None.
    ''' </summary>
    Public Parameter As DownloadParameter = DownloadParameter.None
End Class

Public Class ImageValue
    Inherits DownloadValue
    Public Image As System.Drawing.Image = Nothing
    Public Sub New(ByVal img As System.Drawing.Image)
        Image = img
        Parameter = DownloadParameter.Image
    End Sub
End Class

Public Class FullTextValue
    Inherits DownloadValue
    Public Text As String = ""
    Public OrgCC As String = ""
    Public OrgDocNO As String = ""
    Public OrgKD As String = ""
    Public OrgLg As String = ""
    Public Lg As String = ""
    Public IsMt As Boolean = False
    Public Sub New(ByVal inText As String, ByVal p As DownloadParameter)
        Text = inText
        Parameter = p
    End Sub

End Class

Public Class FullTextLGValue
    Inherits DownloadValue
    Public LgList As New Dictionary(Of TextType, List(Of String))
    Public Sub New()
        Parameter = DownloadParameter.FullTextLG
    End Sub
    ''' <summary>
    ''' Creates the list for a text type on first use and skips a language already listed. The
    ''' string comparison is case-sensitive, so "DE" and "de" both stay.
    ''' </summary>
    Public Sub SetLg(ByVal p As TextType, ByVal lg As String)
        If Not LgList.ContainsKey(p) Then
            LgList.Add(p, New List(Of String))
        End If
        If Not LgList(p).Contains(lg) Then
            LgList(p).Add(lg)
        End If

    End Sub
End Class
#End Region ' Value classes
