' Facade through which the host drives the patent view forms held in Glob. Init stores the user
' and server options in Glob, creates the document link browser, and subscribes to FormView's
' events. Each private handler re-raises the matching Itf event with unchanged arguments, so
' callers only listen to Itf. Most other members delegate to Glob.FormView or Glob.FormBigFig, and
' the Update methods do nothing while FormView is hidden.
Imports VelneZa
Imports IxsaLix.Types
Imports GlobMain
Imports System.Windows.Forms
Imports IxsaLix.Forms

Public Class Itf
    Public Event DocCmtChanged(ByVal docId As Long, ByVal memId As Long, ByVal docCmt As DocumentComment, ByVal statList As DocCmtStatusList)
    Public Event ButtonClick(ByVal t As ButtonClickType, ByVal actPat As SipPatentMember)
    Public Event SearchButtonClick(ByVal t As ButtonClickType, ByVal lst As Dictionary(Of Integer, String))
    Public Event PatentChange(ByVal p As SipPatentMember)
    Public Event StartCleverSearch(ByVal docId As Long, ByVal memId As Long)
    Public Event MemStatChanged(ByVal memId As Long, ByVal stat As Long)

    ''' <summary>
    ''' Always reads as an empty string, and assignments are discarded.
    ''' </summary>
    Public Property Caption() As String
        Get
            Return "" 'Keine Caption de FomView
        End Get
        Set(ByVal value As String)
            'nop
        End Set
    End Property

    ''' <summary>
    ''' Glob.FormView must already exist when this runs. Calling Init a second time adds a second
    ''' set of handlers, so every forwarded event would then be raised twice.
    ''' </summary>
    Public Sub Init(ByVal inUser As User, ByVal inSvrOpt As ServerUserOptions)
        Glob.User = inUser
        Glob.ServerOptions = inSvrOpt

        ' GetInstance receives the user's Id, read through the KeyNameType view of Glob.User, plus
        ' the server options, so the two assignments above must come first.
        Glob.DocLinkBrowser = DocumentLinkBrowser.FormDocumentLinkBrowser.GetInstance(CInt(CType(Glob.User, KeyNameType).Id), Glob.ServerOptions)

        'Events aus FormView verbinden
        AddHandler Glob.FormView.DocCmtChanged, AddressOf Form_DocCmtChanged
        AddHandler Glob.FormView.ButtonClick, AddressOf Form_ButtonClick
        AddHandler Glob.FormView.SearchButtonClick, AddressOf Form_SearchButtonClick
        AddHandler Glob.FormView.PatentChange, AddressOf Form_PatentChange
        AddHandler Glob.FormView.StartCleverSearch, AddressOf Form_StartCleverSearch
        AddHandler Glob.FormView.MemStatChanged, AddressOf Form_MemStatChanged
    End Sub

    Public ReadOnly Property Form() As Form
        Get
            Return Glob.FormView
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when no FormView exists yet, instead of throwing.
    ''' </summary>
    Public ReadOnly Property SelectedMemId() As Long
        Get
            If Glob.FormView Is Nothing Then
                Return 0
            Else
                Return Glob.FormView.MemId
            End If
        End Get
    End Property

    Public Sub ShowBigFig()
        Glob.ShowBigFig()
    End Sub

    Public Sub ShowPatView()
        Glob.ShowPatView()
    End Sub

    Public Sub UpdateView(ByVal vp As ViewParameter)
        Glob.UpdateView(vp)
    End Sub

    Public Sub UpdateFamilyTable(ByVal loadFromServer As Boolean)
        ' When the form is hidden, the call is simply skipped and nothing records it, so the
        ' caller must trigger the update again after showing the form.
        If Glob.FormView.Visible Then Glob.FormView.UpdateFamilyTable(loadFromServer)
    End Sub

    Public Sub UpdateDocCmtStat()
        If Glob.FormView.Visible Then Glob.FormView.UpdateDocCmtStat()
    End Sub

    Public Sub UpdateNetComment(ByVal newCmt As String)
        If Glob.FormView.Visible Then Glob.FormView.UpdateComment(newCmt)
    End Sub

    Public Sub UpdateFullText()
        If Glob.FormView.Visible Then Glob.FormView.ReShowFullText()
    End Sub

    ''' <summary>
    ''' Both forms share the same key input object, so keys behave alike in the patent view and the
    ''' big figure view.
    ''' </summary>
    Public Sub SetKeyInput(inKeyInput As SipFormKeyInput)
        Glob.FormView.KeyInput = inKeyInput
        Glob.FormBigFig.KeyInput = inKeyInput
    End Sub

    Public Sub SetReadNotRel(ByVal memId As Long, ByVal isRead As Boolean, ByVal isNotRel As Boolean)
        Glob.FormView.SetReadNotRel(memId, isRead, isNotRel)
    End Sub

    ''' <summary>
    ''' Both ByRef flags are filled by FormView with the current patent's read and not-relevant
    ''' state.
    ''' </summary>
    Public Sub GetStat(ByRef isRead As Boolean, ByRef isNotRel As Boolean)
        Glob.FormView.GetStat(isRead, isNotRel)
    End Sub

    Private Sub Form_DocCmtChanged(ByVal docId As Long, ByVal memId As Long, ByVal docCmt As DocumentComment, ByVal statList As DocCmtStatusList)
        RaiseEvent DocCmtChanged(docId, memId, docCmt, statList)
    End Sub

    Private Sub Form_ButtonClick(ByVal t As ButtonClickType, ByVal actPat As SipPatentMember)
        RaiseEvent ButtonClick(t, actPat)
    End Sub

    Private Sub Form_SearchButtonClick(ByVal t As ButtonClickType, ByVal lst As Dictionary(Of Integer, String))
        RaiseEvent SearchButtonClick(t, lst)
    End Sub

    Private Sub Form_PatentChange(ByVal p As SipPatentMember)
        RaiseEvent PatentChange(p)
    End Sub

    Private Sub Form_StartCleverSearch(ByVal docId As Long, ByVal memId As Long)
        RaiseEvent StartCleverSearch(docId, memId)
    End Sub

    Private Sub Form_MemStatChanged(ByVal memId As Long, ByVal stat As Long)
        RaiseEvent MemStatChanged(memId, stat)
    End Sub

    ''' <summary>
    ''' Each visible form advances on its own, so when both are visible, both move one image.
    ''' </summary>
    Public Sub SelectNextImage()
        If Glob.FormBigFigVisible Then Glob.FormBigFig.SelectNextImage()
        If Glob.FormViewVisible Then Glob.FormView.SelectNextImage()
    End Sub

    Public Sub SelectPrevImage()
        If Glob.FormBigFigVisible Then Glob.FormBigFig.SelectPrevImage()
        If Glob.FormViewVisible Then Glob.FormView.SelectPrevImage()
    End Sub

    ''' <summary>
    ''' Reflects only FormView; the big figure form's visibility plays no part.
    ''' </summary>
    Public ReadOnly Property Visible As Boolean
        Get
            Return Glob.FormView.Visible
        End Get
    End Property

End Class
