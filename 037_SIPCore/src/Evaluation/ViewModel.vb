' Exposes one evaluation record to views as read-only properties, passing most values straight
' through and formatting a few. Status text, icon, creation date strings and author name are
' derived from the record's status and creation stamp on each read, and the raw record stays
' reachable through Model.
Namespace Evaluation
Public Class ViewModel
    Inherits WPFCommon.BaseViewModel

    Private _model As VelneZa.Evaluation.Model

    Public Sub New(ByVal inModel As VelneZa.Evaluation.Model)
        _model = inModel

    End Sub

#Region "Properties"

    Public ReadOnly Property Model As VelneZa.Evaluation.Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property StatusText As String
        Get
            ' An advanced evaluation is marked by appending an asterisk, so status text Open
            ' becomes Open*.
            If _model.IsAdvancedEvaluation Then
                Return _model.Status.Text + "*"
            Else
                Return _model.Status.Text

            End If
        End Get
    End Property

    Public ReadOnly Property StatusIcon As System.Windows.Media.ImageSource
        Get
            ' The status image is converted to a WPF image source anew on every read.
            Return WPFCommon.ImageConverter.ConvertImgToImageSource(_model.Status.IconImage)
        End Get
    End Property

    Public ReadOnly Property ProcessName As String
        Get
            Return _model.ProcessName
        End Get
    End Property

    Public ReadOnly Property TaskName As String
        Get
            Return _model.TaskName

        End Get
    End Property

    Public ReadOnly Property ProjectName As String
        Get
            Return _model.ProjectName
        End Get
    End Property

    Public ReadOnly Property PatentNumber As String
        Get
            Return _model.CcDocNoKd
        End Get
    End Property

    Public ReadOnly Property CreationDate As DateTime
        Get
            Return _model.CreateStamp.Time
        End Get
    End Property

    Public ReadOnly Property CreationDateShortString As String
        Get
            Return _model.CreateStamp.Time.ToShortDateString()
        End Get
    End Property

    Public ReadOnly Property CreationDateFullString As String
        Get
            ' Date and time use the current culture's short date and long time formats, joined by
            ' a single space.
            Return _model.CreateStamp.Time.ToShortDateString() & " " & _model.CreateStamp.Time.ToLongTimeString()
        End Get
    End Property

    Public ReadOnly Property AuthorName As String
        Get
            ' First and last name are separated by a line break, so bound text shows them on two
            ' lines.
            Return _model.CreateStamp.User.PreName & Environment.NewLine & _model.CreateStamp.User.SurName
        End Get
    End Property

    Public ReadOnly Property AuthorEmail As String
        Get
            Return _model.CreateStamp.User.Email
        End Get
    End Property

    Public ReadOnly Property Comment As String
        Get
            Return _model.Text
        End Get
    End Property

#End Region 'Properties
End Class
End Namespace
