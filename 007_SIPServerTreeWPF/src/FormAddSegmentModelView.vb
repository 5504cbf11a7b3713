Imports System.Windows.Input
Imports WPFCommon

''' <summary>
''' View model of FormAddSegment. The caller reads IsOK, Name and IsMemberbased after the dialog
''' closes. Under a member-based folder the new folder is member based too (a family-based folder
''' may not stand in a member-based one); under a family-based folder the user chooses.
''' </summary>
Public Class FormAddSegmentModelView
    Inherits BaseViewModel

    Private m_Name As String = ""
    Private m_IsMemberbased As Boolean
    Private ReadOnly m_ParentIsMemberbased As Boolean
    Private ReadOnly m_Parent As SegmentViewModel

    Public Sub New(parentIsMemberbased As Boolean, parent As SegmentViewModel)
        m_ParentIsMemberbased = parentIsMemberbased
        m_IsMemberbased = parentIsMemberbased
        m_Parent = parent
    End Sub

    Public Property IsOK As Boolean = False
    Public Property CloseAction As Action

    Public ReadOnly Property Title As String
        Get
            Return Glob4(2836)
        End Get
    End Property

    Public ReadOnly Property ParentName As String
        Get
            Return m_Parent.SegmentModel.Name
        End Get
    End Property

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public Property IsMemberbased As Boolean
        Get
            Return m_IsMemberbased
        End Get
        Set(value As Boolean)
            m_IsMemberbased = value OrElse m_ParentIsMemberbased
            OnPropertyChanged("IsMemberbased")
        End Set
    End Property

    Public ReadOnly Property MemberBasedEnabled As Boolean
        Get
            Return Not m_ParentIsMemberbased
        End Get
    End Property

    Private m_OkCommand As ICommand
    Public ReadOnly Property OkCommand As ICommand
        Get
            If m_OkCommand Is Nothing Then m_OkCommand = New RelayCommand(AddressOf OK)
            Return m_OkCommand
        End Get
    End Property

    Private m_CancelCommand As ICommand
    Public ReadOnly Property CancelCommand As ICommand
        Get
            If m_CancelCommand Is Nothing Then m_CancelCommand = New RelayCommand(Sub() CloseAction.Invoke())
            Return m_CancelCommand
        End Get
    End Property

    ''' <summary>
    ''' An empty name or one with "#" (refused for folder names) keeps the dialog open.
    ''' </summary>
    Private Sub OK()
        If m_Name.Trim() = "" Then Return
        If m_Name.Contains("#") Then
            Common.Dialogs.SipDialog.Show(Glob4(5160), "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End If
        m_Name = m_Name.Trim()
        IsOK = True
        CloseAction.Invoke()
    End Sub

End Class
