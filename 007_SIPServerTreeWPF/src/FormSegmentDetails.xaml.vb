' Shows the saved searches in a modal picker dialog and records which one the user confirmed. The
' view model builds its list from the search objects passed in. It pre-selects the entry whose id
' matches the given id, then sorts the list for display. The owner sets CloseAction before showing
' the window. After the dialog closes, the owner reads meIsOK and ActualSearch.
Imports System.ComponentModel
Imports System.Windows.Input
Imports WPFCommon
Imports System.Collections.Generic
Imports SIPServerTreeWPF.SearchModule
Imports IxsaLix.Types.Search


Public Class FormSegmentSearch
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponents() call.

    End Sub
End Class

Public Class FormSegmentSearchModelView
    Inherits BaseViewModel

    ''' <summary>
    ''' Set to True only by the OK command, so a dialog closed any other way leaves it False for the
    ''' caller to check.
    ''' </summary>
    Public meIsOK As Boolean = False
    Private meSelectedId As Int64 = 0

    Private m_title As String = ""
    Public Property Title() As String
        Get
            Return m_title
        End Get
        Set(ByVal value As String)
            m_title = value
            OnPropertyChanged("Title")
        End Set
    End Property

    Private meActualSearch As Search
    Private meSrchLst As New List(Of Search)

    Public Property SearchList() As List(Of Search)
        Get
            Return meSrchLst
        End Get
        Set(ByVal value As List(Of Search))
            meSrchLst = value
            OnPropertyChanged("SearchList")
        End Set
    End Property

    Public Property ActualSearch() As Search
        Get
            Return meActualSearch
        End Get
        Set(ByVal value As Search)
            meActualSearch = value
            OnPropertyChanged("ActualSearch")
        End Set
    End Property

    Private meOkCommand As ICommand
    Public ReadOnly Property OkCommand() As ICommand
        Get
            If meOkCommand Is Nothing Then
                meOkCommand = New RelayCommand(AddressOf OK)
            End If
            Return meOkCommand
        End Get
    End Property


    Private meClose As Action
    Public Property CloseAction() As Action
        Get
            Return meClose
        End Get
        Set(ByVal value As Action)
            meClose = value
        End Set
    End Property

    Public Sub New(ByVal inSrchLst As Dictionary(Of Int32, IxsaLix.Types.Search.Object), ByVal selId As Int64)
        m_title = Glob4.Language(113)
        meSelectedId = selId
        InitSearchList(inSrchLst)
    End Sub

    ''' <summary>
    ''' Selection is found by id before sorting. If several entries share the id, the last one wins.
    ''' If none matches, ActualSearch stays Nothing.
    ''' </summary>
    Private Sub InitSearchList(ByVal srchLst As Dictionary(Of Int32, IxsaLix.Types.Search.Object))
        For Each srch In srchLst.Values
            AddSearch(srch)
        Next

        For Each sea In meSrchLst
            If sea.SearchId = meSelectedId Then
                meActualSearch = sea
            End If
        Next

        ' Sorting happens after selection, so it only changes display order, not which object is
        ' selected.
        meSrchLst.Sort(New SearchComparer)
    End Sub

    Private Sub AddSearch(ByVal sObj As IxsaLix.Types.Search.Object)

        Dim srchItem = New Search
        ' An entry with id 0 gets Date.MinValue as its last-modified time instead of the object's
        ' own value. Id and name are copied the same way in both branches.
        If sObj.id = 0 Then
            srchItem.SearchId = sObj.id
            srchItem.SearchName = sObj.name
            srchItem.LModTme = Date.MinValue
        Else
            srchItem.SearchId = sObj.id
            srchItem.SearchName = sObj.name
            srchItem.LModTme = sObj.lModTme
        End If
        meSrchLst.Add(srchItem)

    End Sub

    ''' <summary>
    ''' CloseAction must be assigned before this runs. The flag is set first so it is already True
    ''' when the window closes.
    ''' </summary>
    Private Sub OK()
        meIsOK = True
        meClose.Invoke()
    End Sub

End Class
