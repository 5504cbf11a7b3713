Imports VelneZa
Imports IxsaLix.Controls
Imports System.Drawing

''' <summary>
''' Every subclass constructor runs this base constructor first. Control is therefore "" in any
''' message whose constructor does not set it, such as FullTextChangeValue and ImageChangeValue.
''' </summary>
Public Class EventValue
    ''' <summary>Unique name of the control that executed the event.</summary>
    Public Control As String

    ''' <summary>Sets an empty control name.</summary>
    Public Sub New()
        Control = ""
    End Sub
End Class

''' <summary>Change text of status bar.</summary>
Public Class TextChangeValue
    Inherits EventValue
    ''' <summary>New text.</summary>
    Public Text As String
    ''' <summary>New text color.</summary>
    Public Color As Color
    ''' <summary>New text links.</summary>
    Public Links As SipFlatTextBox.LinkList

    ''' <summary>Sets new text of the status bar. Sets black color.</summary>
    Public Sub New(inText As String, inCtrl As String)
        ' Links always starts as an empty list, so AddLink can be called straight away. Text ends
        ' as inText, which may be Nothing.
        Text = ""
        Color = color.Black
        Links = New SipFlatTextBox.LinkList
        Text = inText
        Control = inCtrl
    End Sub

    ''' <summary>Sets new text and color of the status bar.</summary>
    Public Sub New(inText As String, inCtrl As String, inColor As color)
        Text = ""
        Color = color.Black
        Links = New SipFlatTextBox.LinkList
        Text = inText
        Control = inCtrl
        ' The default black is overwritten here, so the caller's color wins.
        Color = inColor
    End Sub

    ''' <summary>
    ''' Links are appended in call order, and duplicate ids are not filtered.
    ''' </summary>
    Public Sub AddLink(id As Long, txt As String)
        Links.Add(New SipFlatTextBox.Link(id, txt))
    End Sub
End Class

''' <summary>Get and set list of documents.</summary>
Public Class ListAddValue
    Inherits EventValue
    ''' <summary>List of documents.</summary>
    Public List As New Dictionary(Of Long, String)
    ''' <summary>Id of the document to be selected.</summary>
    Public Selected As Long = -1

    ''' <summary>
    ''' Sets the name of control which invoked the event.
    ''' </summary>
    Public Sub New(inControl As String)
        ' List starts as a new empty dictionary, and Selected stays -1 when no document is to be
        ' selected.
        Control = inControl
    End Sub

    ''' <summary>
    ''' Sets the name of control which invoked the event.
    ''' </summary>
    Public Sub New(inControl As String, inList As Dictionary(Of Long, String))
        Control = inControl
        ' The caller's dictionary is stored by reference, so Add changes the caller's dictionary
        ' too. If inList is Nothing, Add throws.
        List = inList
    End Sub

    ''' <summary>
    ''' Sets the name of control which invoked the event.
    ''' </summary>
    Public Sub New(inControl As String, inList As Dictionary(Of Long, String), selItm As Long)
        Control = inControl
        List = inList
        Selected = selItm
    End Sub

    ''' <summary>
    ''' Adds a document to the list.
    ''' </summary>
    Public Sub Add(inId As Long, inVal As String)
        ' A duplicate id is ignored, so the first text given for an id is kept. Dictionary.Add
        ' alone would throw ArgumentException.
        If Not List.ContainsKey(inId) Then List.Add(inId, inVal)
    End Sub
End Class

''' <summary>[OBSOLETE] Document number and info.</summary>
Public Class DocNoValue
    Inherits EventValue
    ''' <summary>Document number.</summary>
    Public FullDocNo As String = ""
    ''' <summary>Legal Status text.</summary>
    Public LsText As String = ""
    ''' <summary>Legal Status color.</summary>
    Public LsColor As Color = Color.Black
    ''' <summary>Legal Status.</summary>
    Public Ls As LSType = LSType.NotSet
    ''' <summary>Document Id.</summary>
    Public DocId As Long = 0

    ''' <summary>
    ''' Document object.
    ''' </summary>
    Public Sub New(inControl As String, inDocNo As String, _
                   inLsText As String, inLsColor As Color, inLs As VelneZa.LSType, inDocId As Long)
        Control = inControl
        FullDocNo = inDocNo
        LsText = inLsText
        LsColor = inLsColor
        Ls = inLs
        DocId = inDocId
    End Sub
End Class

''' <summary>Full text info for full text popup.</summary>
Public Class FullTextChangeValue
    Inherits EventValue
    ''' <summary>Full text info.</summary>
    Public FullText As New FullTextInfo

    ''' <summary>
    ''' Sets full text.
    ''' </summary>
    Public Sub New(inFT As FullTextInfo)
        ' This replaces the default FullTextInfo, so FullText is Nothing if inFT is Nothing.
        FullText = inFT
    End Sub
End Class

''' <summary>Pages loaded.</summary>
Public Class PagesLoadedValue
    Inherits EventValue
    ''' <summary>Array of images (pages of a document).</summary>
    Public Pages As Byte()()
    ''' <summary>First loaded page.</summary>
    Public PageStart As Integer = 0
    ''' <summary>Last loaded page.</summary>
    Public PageEnd As Integer = 0

    ''' <summary>Sets pages loaded.</summary>
    Public Sub New(pgFrom As Integer, pgTo As Integer, img()() As Byte)
        ' The range and the array are stored as given, and the constructor does not compare
        ' PageEnd - PageStart + 1 with Pages.Length.
        PageStart = pgFrom
        PageEnd = pgTo
        Pages = img
    End Sub
End Class

''' <summary>Popup image of the opened document changed.</summary>
Public Class ImageChangeValue
    Inherits EventValue
    ''' <summary>Image to be opened.</summary>
    Public Image As Byte()
    ''' <summary>Image to be opened.</summary>
    Public ImageObject As Drawing.Image
    ''' <summary>Page number.</summary>
    Public Page As Long = -1
    ''' <summary>Total number of pages in the document.</summary>
    Public PageCount As Long = -1

    ''' <summary>Changes current page.</summary>
    Public Sub New(inPage As Long)
        ' Only Page is set. Image and ImageObject stay Nothing, and PageCount stays -1.
        Page = inPage
    End Sub

    ''' <summary>Changes current image.</summary>
    Public Sub New(inImage As Byte(), inPage As Long, inPageCount As Long)
        ' Each image constructor sets only one of Image and ImageObject, and the other stays
        ' Nothing.
        Image = inImage
        Page = inPage
        PageCount = inPageCount
    End Sub

    ''' <summary>Changes current image.</summary>
    Public Sub New(inImage As Image, inPage As Long, inPageCount As Long)
        ImageObject = inImage
        Page = inPage
        PageCount = inPageCount
    End Sub
End Class

''' <summary>Progress bar status.</summary>
Public Class ProgressValue
    Inherits EventValue
    ''' <summary>Current value.</summary>
    Public Value As Integer = 0
    ''' <summary>Max value.</summary>
    Public Max As Integer = 0
    ''' <summary>Downloading was failed or cancelled.</summary>
    Public IsFailedOrCancelled As Boolean = False

    ''' <summary>Current value.</summary>
    Public Sub New(inVal As Integer, inMax As Integer, inIsCancelled As Boolean)
        ' Value and Max are stored without range checks, so Value may exceed Max.
        Value = inVal
        Max = inMax
        IsFailedOrCancelled = inIsCancelled
    End Sub
End Class

''' <summary>Sets PDF document</summary>
Public Class SetPDFValue
    Inherits EventValue
    ''' <summary>Download or Length.</summary>
    Public Action As Integer = 0

    ''' <summary>Sets action.</summary>
    Public Sub New(inAct As Integer)
        Action = inAct
    End Sub
End Class

''' <summary>Checks if image is available on GPSS.</summary>
Public Class ImageAvailableValue
    Inherits EventValue
    ''' <summary>If image is available, the value is True.</summary>
    Public IsAvailable As Boolean = False

    Public Sub New(inIsAvailable As Boolean)
        IsAvailable = inIsAvailable
    End Sub
End Class

''' <summary>[OBSOLETE] Sets document id with appropriate icon and tool tip text.</summary>
Public Class DocNoIcoValue
    Inherits EventValue
    ''' <summary>Document id.</summary>
    Public Value As Long = -1
    ''' <summary>Icon.</summary>
    Public Icon As System.Drawing.Image = Nothing
    ''' <summary>tooltip text.</summary>
    Public Text As String = ""

    Public Sub New(inVal As Long, inIco As System.Drawing.Image, inText As String)
        Value = inVal
        Icon = inIco
        Text = inText
    End Sub
End Class

''' <summary>[OBSOLETE] Set image zoom mode enabled if Mosaic is enabled.</summary>
Public Class SetMosaicZoomEnabledValue
    Inherits EventValue
    ''' <summary>if True - the document is opened on GPSS.</summary>
    Public Enabled As Boolean = False

    Public Sub New(isEnabled As Boolean)
        Enabled = isEnabled
    End Sub
End Class

''' <summary>Format of the response on application request to get translation via translation server.</summary>
Public Class SetTransStatusValue
    Inherits EventValue
    ''' <summary>Translation status if it exists.</summary>
    Public Status As Boolean
    ''' <summary>Message text.</summary>
    Public ErrMsg As String
    ''' <summary>Document number the translation was got for.</summary>
    Public Doc As String

    ''' <summary>Sets translation status.</summary>
    ''' <param name="inErrMsg">[OPTIONAL] Message text. Can be NULL.</param>
    ''' <param name="inDoc">Document number the translation was got for.</param>
    Public Sub New(inStat As Boolean, inErrMsg As String, inDoc As String)
        ' ErrMsg may be Nothing, so receivers must allow for that.
        Status = inStat
        ErrMsg = inErrMsg
        Doc = inDoc
    End Sub
End Class

''' <summary>Set status of the all comments of the opened document.</summary>
Public Class SetDocCmtStatVal
    Inherits EventValue
    ''' <summary>List of document comment statuses: unresolved, reopend, resolly rejected (HOT).</summary>
    Public StatusList As New List(Of Long)
End Class

''' <summary>Document has a link.</summary>
Public Class SetHasLinkVal
    Inherits EventValue
    ''' <summary>If True, that means the document has at least one link.</summary>
    Public HasLink As Boolean = False

    ''' <summary>Sets HasLink.</summary>
    ''' <param name="inHasLink">If True, that means the document has at least one link.</param>
    Public Sub New(inHasLink As Boolean)
        HasLink = inHasLink
    End Sub
End Class

''' <summary>[OBSOLETE] Format of the memorization of the all unread to read and relevant documents.</summary>
Public Class MemStatValue
    Inherits EventValue
    ''' <summary>Is document read (True).</summary>
    Public IsRead As Boolean = False
    ''' <summary>Is document not relevant (True).</summary>
    Public IsNotRel As Boolean = False

    ''' <summary>
    ''' All fields keep their defaults, so IsRead and IsNotRel are both False.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
