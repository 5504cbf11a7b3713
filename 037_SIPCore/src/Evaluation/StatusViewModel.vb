Namespace Evaluation
''' <summary>
''' One document comment status (text, value, icon) in a list where the user can tick it.
''' </summary>
Public Class StatusViewModel
    Inherits WPFCommon.BaseViewModel

    ''' <summary>
    ''' Id, Text, Value and Icon read this model on every access, so this class holds no copies of
    ''' them.
    ''' </summary>
    Private ReadOnly _model As VelneZa.Evaluation.Status.Model
    Private _isSelected As Boolean

    Public Sub New(ByVal inModel As VelneZa.Evaluation.Status.Model)
        _model = inModel
    End Sub

    Public ReadOnly Property Model As VelneZa.Evaluation.Status.Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property Id As Integer
        Get
            Return _model.Id
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return _model.Text
        End Get
    End Property

    Public ReadOnly Property Value As Integer
        Get
            Return _model.Value
        End Get
    End Property

    Public ReadOnly Property Icon As System.Windows.Media.ImageSource
        Get
            Return _model.IconBitmap
        End Get
    End Property

    ''' <summary>
    ''' Selection is the only state of its own. Every set raises the IsSelected notification, even
    ''' when the value does not change.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            _isSelected = value
            OnPropertyChanged("IsSelected")
        End Set
    End Property

    ''' <summary>
    ''' Returns the status text, so a list without an item template shows the label.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
End Namespace
