''' <summary>
''' Stores the text and display state of one full-text section, with Type deciding its caption and
''' how it renders. Title is special: it has no caption, always reports expanded and is the only
''' bold type.
''' </summary>
Public Class FullTextSection
  Public Text As String = ""
  Public OrgDocNo As String = ""
  Public LG As String = ""
  Public Type As FullTextType = FullTextType.None
  Public MakeGray As Boolean = False
  Private meExpanded As Boolean = False

  Public Sub New(ByVal inText As String, ByVal inType As FullTextType)
    SubNew(inText, "", inType, False)
  End Sub

  Public Sub New(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType)
    SubNew(inText, inOrgDocNo, inType, False)
  End Sub
  Public Sub New(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType, ByVal inMakeGray As Boolean)
    SubNew(inText, inOrgDocNo, inType, inMakeGray)
  End Sub
  Private Sub SubNew(ByVal inText As String, ByVal inOrgDocNo As String, ByVal inType As FullTextType, ByVal inMakeGray As Boolean)
    Text = inText
    OrgDocNo = inOrgDocNo
    Type = inType
    MakeGray = inMakeGray
    ' Abstract starts expanded; every other type starts collapsed.
    meExpanded = (inType = FullTextType.Abstract)
  End Sub

  Public ReadOnly Property Caption() As String
    Get
      ' Title and types with no mapping have an empty caption.
      If Type = FullTextType.Title Then Return ""
      If Type = FullTextType.Abstract Then Return LngSelect.ExtendedInterface.Abstract
      If Type = FullTextType.Claims Then Return LngSelect.ExtendedInterface.Claims
      If Type = FullTextType.Description Then Return LngSelect.ExtendedInterface.Description
      If Type = FullTextType.Comment Then Return LngSelect.ExtendedInterface.CorporateAbstract
      If Type = FullTextType.Family Then Return LngSelect.ExtendedInterface.PatentFamily
      Return ""
    End Get
  End Property


  Public Property Expanded() As Boolean
    Get
      ' Title ignores the stored flag, so toggling it has no visible effect.
      If Type = FullTextType.Title Then Return True
      Return meExpanded
    End Get
    Set(ByVal value As Boolean)
      meExpanded = value
    End Set
  End Property

  Public ReadOnly Property ShowCaption() As Boolean
    Get
      Return Not (Type = FullTextType.Title)
    End Get
  End Property

  Public ReadOnly Property Bold() As Boolean
    Get
      Return (Type = FullTextType.Title)
    End Get
  End Property

End Class
