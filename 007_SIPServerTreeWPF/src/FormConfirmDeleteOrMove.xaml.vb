' View model for a confirmation dialog that asks the user to confirm deleting a segment or moving
' one under a new parent, with a checkbox for deassigning from parents. Each constructor fills the
' title, description and checkbox text, and sets the starting checkbox value. The OK and Cancel
' commands both call CloseAction, so the owner must set CloseAction before either command runs.
' IsOK stays False unless OK ran, which lets the owner tell the two outcomes apart after the
' dialog closes.
Imports System.Windows
Imports System.Windows.Input
Imports WPFCommon
Imports WPFControls
Imports System.Windows.Controls.Primitives
Imports VelneZa
Partial Public Class FormConfirmDeleteOrMove

End Class

Public Class FormConfirmDeleteOrMoveModelView
    Inherits BaseViewModel

    Private m_Deassign As Boolean = False

    Public Property DeassignParents() As Boolean
        Get
            Return m_Deassign
        End Get
        Set(ByVal value As Boolean)
            m_Deassign = value
            OnPropertyChanged("DeassignParents")
        End Set
    End Property

    Private meIsOk As Boolean = False

    Public Property IsOK() As Boolean
        Get
            Return meIsOk
        End Get
        Set(ByVal value As Boolean)
            meIsOk = value
            OnPropertyChanged("IsOK")
        End Set
    End Property

    Private meName As String = ""

    Private meTitle As String = ""

    Public Property Title() As String
        Get
            Return meTitle
        End Get
        Set(ByVal value As String)
            meTitle = value
            OnPropertyChanged("Title")
        End Set
    End Property
    Private meDesc As String = ""
    Public Property Description() As String
        Get
            Return meDesc
        End Get
        Set(ByVal value As String)
            meDesc = value
            OnPropertyChanged("Decscription")
        End Set
    End Property

    Private meChkText As String = ""
    Public Property CheckBoxDeassignParentsInfo() As String
        Get
            Return meChkText
        End Get
        Set(ByVal value As String)
            meChkText = value
            OnPropertyChanged("CheckBoxDeassignParentsInfo")
        End Set
    End Property
    Private m_DeassignCheckboxVisibility As Visibility = Visibility.Visible
    Public Property CheckBoxDeassignVisibility() As Visibility
        Get
            Return m_DeassignCheckboxVisibility
        End Get
        Set(ByVal value As Visibility)
            m_DeassignCheckboxVisibility = value
            OnPropertyChanged("CheckBoxDeassignVisibility")
        End Set
    End Property

    ''' <summary>
    ''' The command is created on first read and the same instance is returned after that.
    ''' </summary>
    Private meOK As ICommand
    Public ReadOnly Property OKCommand() As ICommand
        Get

            If meOK Is Nothing Then
                meOK = New RelayCommand(AddressOf OK)
            End If
            Return meOK
        End Get
    End Property

    Private meCancel As ICommand
    Public ReadOnly Property CancelCommand() As ICommand
        Get

            If meCancel Is Nothing Then
                meCancel = New RelayCommand(AddressOf Cancel)
            End If
            Return meCancel

        End Get
    End Property

    ''' <summary>
    ''' Both OK and Cancel invoke this, so it must be set before a command runs.
    ''' </summary>
    Private meClose As Action
    Public Property CloseAction() As Action
        Get
            Return meClose
        End Get
        Set(ByVal value As Action)
            meClose = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the backing field directly, so IsOK reads True once the close action has run.
    ''' </summary>
    Private Sub OK()

        meIsOk = True
        meClose.Invoke()

    End Sub

    ''' <summary>
    ''' Only closes, so IsOK keeps its False default.
    ''' </summary>
    Private Sub Cancel()

        meClose.Invoke()
    End Sub

    ''' <summary>
    ''' Delete variant: the description places the segment name between texts 686 and 687, and the
    ''' checkbox starts at the caller's value.
    ''' </summary>
    Public Sub New(delSgt As SegmentModel, bDeassignFromParents As Boolean)

        Title = Glob4(2832)
        Description = Glob4(686) & delSgt.Name & Glob4(687)
        CheckBoxDeassignParentsInfo = LngSelect.My.Resources.strings.deassignParentsOnDeleteInfo
        DeassignParents = bDeassignFromParents

    End Sub

    Public Sub New(sgtMove As SegmentModel, sgtNewParent As SegmentModel, bDeassignFromParents As Boolean)

        ' Joins two texts with a space and lowercases the second one.
        Title = String.Format("{0} {1}", Glob4(2836), Glob4(2595).ToLower)
        ' Text 2475 is used as a format string, with the moved segment's name as {0} and the new
        ' parent's name as {1}.
        Description = String.Format(Glob4(2475), sgtMove.Name, sgtNewParent.Name)
        CheckBoxDeassignParentsInfo = LngSelect.My.Resources.strings.deassignParentsOnMoveInfo

        ' If both segments have the same ParId (for example 7 and 7), the checkbox is hidden and
        ' its text cleared; Hidden keeps the checkbox's layout space, unlike Collapsed.
        If sgtMove.ParId = sgtNewParent.ParId Then
            CheckBoxDeassignVisibility = Visibility.Hidden
            CheckBoxDeassignParentsInfo = ""
        End If

        ' Set even when the checkbox is hidden, so the caller's value still reaches
        ' DeassignParents.
        DeassignParents = bDeassignFromParents
    End Sub
End Class
