' Holds the option state of a citation search form for WPF binding, and each setter raises a
' change notification through the inherited OnPropertyChanged. The flags choose which citation
' directions, levels and source types to fetch. The twelve source-type flags start true and are
' packed into, or unpacked from, one integer by SelMask, with one bit per flag from 1 to 2048.
' CitationLevels supplies the strings "1" to "5" for pickers whose selections are kept as index
' values. CommandHelp creates its command on first read and returns that same instance afterwards.
Imports System.Windows
Imports WPFCommon

Public Class SearchCitationViewModel : Inherits BaseViewModel

    ''' <summary>
    ''' SearchEnabled starts false, and nothing in this class changes it except its own setter.
    ''' </summary>
    Private _searchEnabled As Boolean = False
    ''' <summary>
    ''' Both citation directions start selected, while the patent family option at _getPatentFamily
    ''' starts off.
    ''' </summary>
    Private _getCitations As Boolean = True
    Private _getCitatedBy As Boolean = True

    ''' <summary>
    ''' Both indexes start at 0, which is the position of the entry "1" in CitationLevels.
    ''' </summary>
    Private _citationsSelectedIndex As Long = 0
    Private _citatedBySelectedIndex As Long = 0

    Private _getPatentFamily As Boolean = False

    Public Property SearchEnabled As Boolean
        Get
            Return _searchEnabled
        End Get
        Set(value As Boolean)
            _searchEnabled = value
            OnPropertyChanged("SearchEnabled")
        End Set
    End Property

    Public Property GetCitations As Boolean
        Get
            Return _getCitations
        End Get
        Set(value As Boolean)
            _getCitations = value
            OnPropertyChanged("GetCitations")
        End Set
    End Property

    Public Property GetCitatedBy As Boolean
        Get
            Return _getCitatedBy
        End Get
        Set(value As Boolean)
            _getCitatedBy = value
            OnPropertyChanged("GetCitatedBy")
        End Set
    End Property

    ''' <summary>
    ''' A new list is built on every read, so each binding read gets a fresh instance, always
    ''' holding "1", "2", "3", "4" and "5" in that order.
    ''' </summary>
    Public ReadOnly Property CitationLevels As List(Of String)
        Get
            Dim lst As New List(Of String)
            For i = 1 To 5
                lst.Add(i.ToString)
            Next
            Return lst
        End Get
    End Property

    Public Property CitationsSelectedIndex As Long
        Get
            Return _citationsSelectedIndex
        End Get
        Set(value As Long)
            _citationsSelectedIndex = value
            OnPropertyChanged("CitationsSelectedIndex")
        End Set
    End Property

    Public Property CitatedBySelectedIndex As Long
        Get
            Return _citatedBySelectedIndex
        End Get
        Set(value As Long)
            _citatedBySelectedIndex = value
            OnPropertyChanged("CitatedBySelectedIndex")
        End Set
    End Property

    Public Property GetPatentFamily As Boolean
        Get
            Return _getPatentFamily
        End Get
        Set(value As Boolean)
            _getPatentFamily = value
            OnPropertyChanged("GetPatentFamily")
        End Set
    End Property

    Private _commandHelp As Input.ICommand
    Public ReadOnly Property CommandHelp As Input.ICommand
        Get
            ' The command is created only once, so every later read hands bindings the same
            ' object.
            If _commandHelp Is Nothing Then
                _commandHelp = New RelayCommand(Sub()
                                                    ' The help topic is selected by this fixed key
                                                    ' string.
                                                    VelneZa.HelpLink.OpenHelp("G_Lnk_Help_CitationSearch_")
                                                End Sub)
            End If
            Return _commandHelp
        End Get
    End Property

    ''' <summary>
    ''' Every source-type flag from here down starts true, so a new instance reports SelMask as
    ''' 1+2+4+...+2048 = 4095.
    ''' </summary>
    Private _getSearchReport As Boolean = True
    Public Property GetSearchReport As Boolean
        Get
            Return _getSearchReport
        End Get
        Set(value As Boolean)
            _getSearchReport = value
            OnPropertyChanged("GetSearchReport")
        End Set
    End Property

    Private _getCitByApp As Boolean = True
    Public Property GetCitByApp As Boolean
        Get
            Return _getCitByApp
        End Get
        Set(value As Boolean)
            _getCitByApp = value
            OnPropertyChanged("GetCitByApp")
        End Set
    End Property

    Private _getRevealByExam As Boolean = True
    Public Property GetRevealByExam As Boolean
        Get
            Return _getRevealByExam
        End Get
        Set(value As Boolean)
            _getRevealByExam = value
            OnPropertyChanged("GetRevealByExam")
        End Set
    End Property

    Private _getRevealByOpposition As Boolean = True
    Public Property GetRevealByOpposition As Boolean
        Get
            Return _getRevealByOpposition
        End Get
        Set(value As Boolean)
            _getRevealByOpposition = value
            OnPropertyChanged("GetRevealByOpposition")
        End Set
    End Property

    ''' <summary>
    ''' This flag carries bit 16 in SelMask.
    ''' </summary>
    Private _getArticle115 As Boolean = True
    Public Property GetArticle115 As Boolean
        Get
            Return _getArticle115
        End Get
        Set(value As Boolean)
            _getArticle115 = value
            OnPropertyChanged("GetArticle115")
        End Set
    End Property

    Private _getFromInternationSearchReport As Boolean = True
    Public Property GetFromInternationSearchReport As Boolean
        Get
            Return _getFromInternationSearchReport
        End Get
        Set(value As Boolean)
            _getFromInternationSearchReport = value
            OnPropertyChanged("GetFromInternationSearchReport")
        End Set
    End Property

    Private _getFromSupplementarySearchReport As Boolean = True
    Public Property GetFromSupplementarySearchReport As Boolean
        Get
            Return _getFromSupplementarySearchReport
        End Get
        Set(value As Boolean)
            _getFromSupplementarySearchReport = value
            OnPropertyChanged("GetFromSupplementarySearchReport")
        End Set
    End Property

    Private _getFromPreGrant As Boolean = True
    Public Property GetFromPreGrant As Boolean
        Get
            Return _getFromPreGrant
        End Get
        Set(value As Boolean)
            _getFromPreGrant = value
            OnPropertyChanged("GetFromPreGrant")
        End Set
    End Property

    Private _getFromAppealByApp As Boolean = True
    Public Property GetFromAppealByApp As Boolean
        Get
            Return _getFromAppealByApp
        End Get
        Set(value As Boolean)
            _getFromAppealByApp = value
            OnPropertyChanged("GetFromAppealByApp")
        End Set
    End Property

    ''' <summary>
    ''' This flag carries bit 512 in SelMask, and it keeps its spelling in both the property name
    ''' and the notification string, which must match for bindings to update.
    ''' </summary>
    Private _getFromOppostionByThird As Boolean = True
    Public Property GetFromOppostionByThird As Boolean
        Get
            Return _getFromOppostionByThird
        End Get
        Set(value As Boolean)
            _getFromOppostionByThird = value
            OnPropertyChanged("GetFromOppostionByThird")
        End Set
    End Property

    Private _getFromChapterTwo As Boolean = True
    Public Property GetFromChapterTwo As Boolean
        Get
            Return _getFromChapterTwo
        End Get
        Set(value As Boolean)
            _getFromChapterTwo = value
            OnPropertyChanged("GetFromChapterTwo")
        End Set
    End Property

    ''' <summary>
    ''' GetOther is the highest flag and carries bit 2048.
    ''' </summary>
    Private _getOther As Boolean = True
    Public Property GetOther As Boolean
        Get
            Return _getOther
        End Get
        Set(value As Boolean)
            _getOther = value
            OnPropertyChanged("GetOther")
        End Set
    End Property

    ''' <summary>
    ''' Each flag owns a distinct power of two, so the sum equals a bitwise Or of the set flags and
    ''' each combination maps to exactly one value from 0 to 4095.
    ''' </summary>
    Public Property SelMask As Integer
        Get
            ' For example, if only GetSearchReport and GetArticle115 are true, the result is 1 +
            ' 16 = 17, and if all flags are false it stays 0.
            Dim res As Integer
            If GetSearchReport Then res += 1
            If GetCitByApp Then res += 2
            If GetRevealByExam Then res += 4
            If GetRevealByOpposition Then res += 8
            If GetArticle115 Then res += 16
            If GetFromInternationSearchReport Then res += 32
            If GetFromSupplementarySearchReport Then res += 64
            If GetFromPreGrant Then res += 128
            If GetFromAppealByApp Then res += 256
            If GetFromOppostionByThird Then res += 512
            If GetFromChapterTwo Then res += 1024
            If GetOther Then res += 2048
            Return res
        End Get
        Set(value As Integer)
            ' Every assignment goes through the public setters, so one change notification is
            ' raised per flag, twelve in total, and none is raised for SelMask itself.
            GetSearchReport = ((value And 1) = 1)
            GetCitByApp = ((value And 2) = 2)
            GetRevealByExam = ((value And 4) = 4)
            GetRevealByOpposition = ((value And 8) = 8)
            GetArticle115 = ((value And 16) = 16)
            GetFromInternationSearchReport = ((value And 32) = 32)
            GetFromSupplementarySearchReport = ((value And 64) = 64)
            GetFromPreGrant = ((value And 128) = 128)
            GetFromAppealByApp = ((value And 256) = 256)
            GetFromOppostionByThird = ((value And 512) = 512)
            GetFromChapterTwo = ((value And 1024) = 1024)
            GetOther = ((value And 2048) = 2048)
        End Set
    End Property

End Class
