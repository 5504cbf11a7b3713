Imports System.Windows.Forms

Imports VelneZa

Public Class LinkIndex
    '####################################################################
    '# only used as key in dictionaries to access table entries
    '#   .GetNew()     : Each returned value is unique.

    Private Shared sh_Idx As Long = 0
    Private Shared sh_LockObject As New Object
    Public Shared Function GetNew() As Long

        GetNew = -1

        SyncLock (sh_LockObject)
            sh_Idx += 1
            ' The counter wraps to 0 at Int64.MaxValue, so values are unique only until then.
            If sh_Idx = Int64.MaxValue Then sh_Idx = 0
            GetNew = sh_Idx
        End SyncLock

    End Function

End Class
