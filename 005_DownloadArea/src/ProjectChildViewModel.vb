' Wraps one project, fetched by id from ProjectManager when the object is built, and exposes its
' id, name and description for binding. The comparison lets a list of these sort by name
' regardless of letter case.
Imports System.Windows
Imports VelneZa.Projects
Imports WPFCommon

Public Class ProjectChildViewModel
    Inherits BaseViewModel
    Implements IComparable

#Region "Private Properties"
    ''' <summary>
    ''' Set only in the constructor, and every read-only property reads through it.
    ''' </summary>
    Private _project As Model
    Private _isDefault As Boolean = False
#End Region 'Private Properties

#Region "Public Properties"

    Public ReadOnly Property ProjectId As Long
        Get
            Return _project.Id
        End Get
    End Property

    Public ReadOnly Property ProjectName As String
        Get
            Return _project.Name
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _project.Description
        End Get
    End Property

    Public ReadOnly Property StatusVisibility As Visibility
        Get
            Return Visibility.Visible
        End Get
    End Property

#End Region 'Public Properties

#Region "Public Constructors"
    ''' <summary>
    ''' Each instance does its own ProjectManager lookup, so the dashboard loader, which already
    ''' holds each model, still triggers one lookup per project.
    ''' </summary>
    Public Sub New(inProjectId As Long)
        _project = ProjectManager.GetProject(inProjectId)
    End Sub
#End Region 'Public Constructors

#Region "Interfaces"
    ''' <summary>
    ''' Compares upper-cased names ordinally. For Me "alpha" and a "Beta", "BETA" sorts after
    ''' "ALPHA", so -1 is returned and alpha comes first. Equal names give 0.
    ''' </summary>
    Public Function CompareTo(a As Object) As Integer Implements IComparable.CompareTo
        Dim retVal As Integer
        ' The argument is on the left and Me on the right, so the raw sign is the reverse of
        ' CompareTo's convention. The branches flip it back, which gives an ascending order by
        ' upper-cased name.
        If String.CompareOrdinal((TryCast(a, ProjectChildViewModel)).ProjectName.ToUpper(), Me.ProjectName.ToUpper()) > 0 Then
            retVal = -1
        ElseIf String.CompareOrdinal((TryCast(a, ProjectChildViewModel)).ProjectName.ToUpper(), Me.ProjectName.ToUpper()) = 0 Then
            retVal = 0
        Else
            retVal = 1
        End If
        Return retVal
    End Function

#End Region 'Interfaces


End Class
