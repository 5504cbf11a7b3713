Imports VelneZa

''' <summary>
''' The user's applicant groups with their applicants, loaded from the server in one request. The
''' group dialogs build their trees from it (AssignApplicantToGroupDialog.CloneTree).
''' </summary>
Public Class UserAssGroupView

    Private ReadOnly m_userAss As UserAss
    Private m_groups As New List(Of UserAss.GroupAndAss)

    Public Sub New(ByVal userAss As UserAss)
        m_userAss = userAss
    End Sub

    ''' <summary>
    ''' The server access of the user the groups belong to.
    ''' </summary>
    Public ReadOnly Property UserAss As UserAss
        Get
            Return m_userAss
        End Get
    End Property

    ''' <summary>
    ''' The groups of the last LoadAssGroups, in the server's order; empty before.
    ''' </summary>
    Public ReadOnly Property Groups As List(Of UserAss.GroupAndAss)
        Get
            Return m_groups
        End Get
    End Property

    ''' <summary>
    ''' Reads the groups and their applicants again. Called off the UI thread by the dialogs.
    ''' </summary>
    Public Sub LoadAssGroups()
        m_groups = New List(Of UserAss.GroupAndAss)(m_userAss.GetGroupsAndAss())
    End Sub

End Class
