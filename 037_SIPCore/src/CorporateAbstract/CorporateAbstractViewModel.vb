' Wraps one family comment record as read-only properties for binding; each getter reads the
' wrapped record at call time, so later changes to it show through.
Namespace CorporateAbstract
Public Class CorporateAbstractViewModel
    Inherits WPFCommon.BaseViewModel

#Region "Fields"
    Private ReadOnly _model As VelneZa.FamilyComment
#End Region 'Fields

#Region "Constructor"
    Sub New(ByVal inModel As VelneZa.FamilyComment)
        _model = inModel

    End Sub
#End Region 'Constructor

#Region "Properties"
    Public ReadOnly Property Comment As String
        Get
            Return _model.Comment
        End Get
    End Property 'Comment

    Public ReadOnly Property LastModified As DateTime
        Get
            Return _model.LastModified
        End Get
    End Property 'LastModified

    Public ReadOnly Property LastModifiedUser As String
        Get
            ' Requires the record's last-modifying user to be set, since its name is read through
            ' it on every get.
            Return _model.LastModUser.Name
        End Get
    End Property 'LastModifiedUser
#End Region 'Properties

End Class
End Namespace
