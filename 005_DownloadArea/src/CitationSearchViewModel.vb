' Holds the options of a citation search dialog for WPF binding: which citation directions to
' fetch, how many levels of each, whether to add the patent family, whether to work on the
' complete result or only marked entries, and which twelve citation sources to include. Each
' settable option is a field plus a property whose setter raises a change notification under the
' property's own name, so bound controls refresh. OnlySel and SelMask are computed views over
' other properties and keep no state of their own, so reading them after any flag change gives the
' current value.
Imports System.Collections.Generic
Imports System.Linq
Imports WPFCommon

Public Class CitationSearchViewModel
    Inherits BaseViewModel
    ''' <summary>
    ''' All options start True except GetPatentFamily, so a fresh instance asks for every citation
    ''' direction and every source.
    ''' </summary>
    Private _getCitations As Boolean = True
    Public Property GetCitations() As Boolean
        Get
            Return _getCitations
        End Get
        Set(ByVal value As Boolean)
            _getCitations = value
            ' The string passed must match the property name exactly; a different name leaves
            ' bound controls showing the old value.
            OnPropertyChanged("GetCitations")
        End Set
    End Property

    Private _getCitatedBy As Boolean = True
    Public Property GetCitatedBy() As Boolean
        Get
            Return _getCitatedBy
        End Get
        Set(ByVal value As Boolean)
            _getCitatedBy = value
            OnPropertyChanged("GetCitatedBy")
        End Set
    End Property

    ''' <summary>
    ''' Builds a new list of the texts "1" to "5" on every read, so each caller gets its own list
    ''' and changes to it have no effect here.
    ''' </summary>
    Public ReadOnly Property CitationLevels() As List(Of String)
        Get
            Dim list As New List(Of String)
            For i As Integer = 1 To 5
                list.Add(i.ToString())
            Next
            Return list
        End Get

    End Property

    ''' <summary>
    ''' Starts at 0, the first position; the setter stores any value given, with no check against
    ''' the five entries of CitationLevels.
    ''' </summary>
    Private _citationsSelectedIndex As Long = 0
    Public Property CitationsSelectedIndex() As Long
        Get
            Return _citationsSelectedIndex
        End Get
        Set(ByVal value As Long)
            _citationsSelectedIndex = value
            OnPropertyChanged("CitationsSelectedIndex")
        End Set
    End Property

    ''' <summary>
    ''' Same default and rules as CitationsSelectedIndex: starts at 0 and stores any value given.
    ''' </summary>
    Private _citatedBySelectedIndex As Long = 0
    Public Property CitatedBySelectedIndex() As Long
        Get
            Return _citatedBySelectedIndex
        End Get
        Set(ByVal value As Long)
            _citatedBySelectedIndex = value
            OnPropertyChanged("CitatedBySelectedIndex")
        End Set
    End Property

    Private _getPatentFamily As Boolean = False
    Public Property GetPatentFamily() As Boolean
        Get
            Return _getPatentFamily
        End Get
        Set(ByVal value As Boolean)
            _getPatentFamily = value
            OnPropertyChanged("GetPatentFamily")
        End Set
    End Property


    ''' <summary>
    ''' Position 0 is the complete-result text and position 1 the marked-patents text, both read
    ''' from the localized resources on each access; OnlySel relies on this order.
    ''' </summary>
    Public ReadOnly Property SelectionItems() As List(Of String)
        Get
            Dim list As New List(Of String)
            list.Add (LngSelect.My.Resources.strings.completeResult )
            list.Add (LngSelect.My.Resources.strings.markedPatents )
            Return list
        End Get

    End Property

    ''' <summary>
    ''' Defaults to 1, so OnlySel reads True on a fresh instance.
    ''' </summary>
    Private _selectionSelectedIndex As Long = 1
    Public Property SelectionSelectedIndex() As Long
        Get
            Return _selectionSelectedIndex
        End Get
        Set(ByVal value As Long)
            _selectionSelectedIndex = value
            OnPropertyChanged("SelectionSelectedIndex")
        End Set
    End Property

    Private _commandHelp As System.Windows.Input.ICommand
    Public ReadOnly Property CommandHelp() As System.Windows.Input.ICommand
        Get
            ' Created on first read and cached, so every later read returns the same command
            ' object; running it opens the help entry under the given key and takes no parameter.
            If _commandHelp Is Nothing Then _
            _commandHelp = New RelayCommand(Sub()
                                                VelneZa.HelpLink.OpenHelp("G_Lnk_Help_CitationSearch_")
                                            End Sub)

            Return _commandHelp
        End Get
    End Property

    Private _getSearchReport As Boolean = True
    Public Property GetSearchReport() As Boolean
        Get
            Return _getSearchReport
        End Get
        Set(ByVal value As Boolean)
            _getSearchReport = value
            OnPropertyChanged("GetSearchReport")
        End Set
    End Property

    Private _getCitByApp As Boolean = True
    Public Property GetCitByApp() As Boolean
        Get
            Return _getCitByApp
        End Get
        Set(ByVal value As Boolean)
            _getCitByApp = value
            OnPropertyChanged("GetCitByApp")
        End Set
    End Property

    Private _getRevealByExam As Boolean = True
    Public Property GetRevealByExam() As Boolean
        Get
            Return _getRevealByExam
        End Get
        Set(ByVal value As Boolean)
            _getRevealByExam = value
            OnPropertyChanged("GetRevealByExam")
        End Set
    End Property

    Private _getRevealByOpposition As Boolean = True
    Public Property GetRevealByOpposition() As Boolean
        Get
            Return _getRevealByOpposition
        End Get
        Set(ByVal value As Boolean)
            _getRevealByOpposition = value
            OnPropertyChanged("GetRevealByOpposition")
        End Set
    End Property

    Private _getArticle115 As Boolean = True
    Public Property GetArticle115() As Boolean
        Get
            Return _getArticle115
        End Get
        Set(ByVal value As Boolean)
            _getArticle115 = value
            OnPropertyChanged("GetArticle115")
        End Set
    End Property

    Private _getFromInternationSearchReport As Boolean = True
    Public Property GetFromInternationSearchReport() As Boolean
        Get
            Return _getFromInternationSearchReport
        End Get
        Set(ByVal value As Boolean)
            _getFromInternationSearchReport = value
            OnPropertyChanged("GetFromInternationSearchReport")
        End Set
    End Property

    Private _getFromSupplementarySearchReport As Boolean = True
    Public Property GetFromSupplementarySearchReport() As Boolean
        Get
            Return _getFromSupplementarySearchReport
        End Get
        Set(ByVal value As Boolean)
            _getFromSupplementarySearchReport = value
            OnPropertyChanged("GetFromSupplementarySearchReport")
        End Set
    End Property

    Private _getFromPreGrant As Boolean = True
    Public Property GetFromPreGrant() As Boolean
        Get
            Return _getFromPreGrant
        End Get
        Set(ByVal value As Boolean)
            _getFromPreGrant = value
            OnPropertyChanged("GetFromPreGrant")
        End Set
    End Property

    Private _getFromAppealByApp As Boolean = True
    Public Property GetFromAppealByApp() As Boolean
        Get
            Return _getFromAppealByApp
        End Get
        Set(ByVal value As Boolean)
            _getFromAppealByApp = value
            OnPropertyChanged("GetFromAppealByApp")
        End Set
    End Property

    Private _getFromOppostionByThird As Boolean = True
    Public Property GetFromOppostionByThird() As Boolean
        Get
            Return _getFromOppostionByThird
        End Get
        Set(ByVal value As Boolean)
            _getFromOppostionByThird = value
            OnPropertyChanged("GetFromOppostionByThird")
        End Set
    End Property

    Private _getFromChapterTwo As Boolean = True
    Public Property GetFromChapterTwo() As Boolean
        Get
            Return _getFromChapterTwo
        End Get
        Set(ByVal value As Boolean)
            _getFromChapterTwo = value
            OnPropertyChanged("GetFromChapterTwo")
        End Set
    End Property

    Private _getOther As Boolean = True
    Public Property GetOther() As Boolean
        Get
            Return _getOther
        End Get
        Set(ByVal value As Boolean)
            _getOther = value
            OnPropertyChanged("GetOther")
        End Set
    End Property

    ''' <summary>
    ''' Maps SelectionSelectedIndex to a Boolean: 1 gives True, while 0 and any other value give
    ''' False. Setting True stores 1 and False stores 0, so the change notification raised is
    ''' SelectionSelectedIndex's, not OnlySel's.
    ''' </summary>
    Public Property OnlySel() As Boolean
        Get
            If SelectionSelectedIndex = 0 Then
                Return False
            ElseIf SelectionSelectedIndex = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Me.SelectionSelectedIndex = 1
            Else
                Me.SelectionSelectedIndex = 0

            End If
        End Set
    End Property

    ''' <summary>
    ''' Packs the twelve source flags into one Integer, one bit per flag, from GetSearchReport at 1
    ''' up to GetOther at 2048. With the defaults all twelve bits are set, giving 4095; with only
    ''' GetSearchReport and GetArticle115 set, the result is 1 + 16 = 17.
    ''' </summary>
    Public Property SelMask() As Integer
        Get
            ' The bits are distinct, so adding them equals a bitwise Or, and the result always
            ' lies between 0 and 4095.
            Dim mask As Integer = 0

            ' calculate the mask from ishitems checked
        If Me.GetSearchReport Then mask += 1
        If Me.GetCitByApp Then mask += 2
        If Me.GetRevealByExam Then mask += 4
        If Me.GetRevealByOpposition Then mask += 8
        If Me.GetArticle115 Then mask += 16
        If Me.GetFromInternationSearchReport Then mask += 32
        If Me.GetFromSupplementarySearchReport Then mask += 64
        If Me.GetFromPreGrant Then mask += 128
        If Me.GetFromAppealByApp Then mask += 256
        If Me.GetFromOppostionByThird Then mask += 512
        If Me.GetFromChapterTwo Then mask += 1024
        If Me.GetOther Then mask += 2048

        Return mask

    End Get
        Set(ByVal value As Integer)
            ' Each flag takes its bit, so a clear bit switches its flag off and the mask reads back
            ' as assigned. Bits above 2048 are ignored.
            Me.GetSearchReport = ((value And 1) = 1)
            ' Each flag is written through its property, so assigning SelMask raises twelve change
            ' notifications, one per flag whether or not it changed, and none under SelMask.
            ' Assigning 17 leaves GetSearchReport and GetArticle115 True and turns the other ten
            ' off.
            Me.GetCitByApp = ((value And 2) = 2)
            Me.GetRevealByExam = ((value And 4) = 4)
            Me.GetRevealByOpposition = ((value And 8) = 8)
            Me.GetArticle115 = ((value And 16) = 16)
            Me.GetFromInternationSearchReport = ((value And 32) = 32)
            Me.GetFromSupplementarySearchReport = ((value And 64) = 64)
            Me.GetFromPreGrant = ((value And 128) = 128)
            Me.GetFromAppealByApp = ((value And 256) = 256)
            Me.GetFromOppostionByThird = ((value And 512) = 512)
            Me.GetFromChapterTwo = ((value And 1024) = 1024)
            Me.GetOther = ((value And 2048) = 2048)
        End Set
    End Property

End Class
