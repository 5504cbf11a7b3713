' Links one group's permission on one folder to a bindable property. The constructor takes the Pms
' of the first entry in the group's SegmentPmsList whose SgtId equals the folder id; if no entry
' matches, the selection stays at SegmentPermissionType's default value. Setting
' SelectedPermission writes the value into that same first matching entry, or appends a new
' SegmentPermission for the folder and group when none exists, so the group's list itself is
' changed.
Imports VelneZa

Namespace Projects
    Public Class FolderPermissionGroup
        Private _group As GroupViewModel
        Private _folderId As Long
        Private _selectedPermission As SegmentPermissionType

        Public Sub New(ByVal inFolderId As Long, ByVal inGroup As GroupViewModel)
            _folderId = inFolderId
            _group = inGroup

            For Each perm As SegmentPermission In _group.SegmentPmsList
                If perm.SgtId = _folderId Then
                    _selectedPermission = perm.Pms
                    Exit For
                End If
            Next
        End Sub

        Public ReadOnly Property GroupId As Long
            Get
                Return _group.Id
            End Get
        End Property

        Public ReadOnly Property SharedSizeGroupName As String
            Get
                Return _group.SharedSizeGroupName
            End Get
        End Property

        ''' <summary>
        ''' Get or set the permission type of the segment for this group.
        ''' </summary>
        Public Property SelectedPermission As SegmentPermissionType
            Get
                Return _selectedPermission
            End Get
            Set(value As SegmentPermissionType)
                _selectedPermission = value
                Dim inListBefore = False
                ' Only the first match is updated, mirroring the constructor's lookup, so any
                ' later entries for the same folder keep their old value.
                For Each perm As SegmentPermission In _group.SegmentPmsList
                    If perm.SgtId = _folderId Then
                        perm.Pms = value
                        inListBefore = True
                        Exit For
                    End If
                Next
                If Not inListBefore Then
                    _group.SegmentPmsList.Add(New SegmentPermission(_folderId, _group.Id, value))
                End If
            End Set
        End Property
    End Class
End Namespace
