Imports WPFCommon
Imports VelneZa.History

Namespace History
    ''' <summary>
    ''' Wraps a Session for binding; every property reads the model live, so a change shows only
    ''' after a change notification.
    ''' </summary>
    Public Class SessionViewModel
        Inherits BaseViewModel
        ''' <summary>
        ''' The model that is being wrapped
        ''' </summary>
        Private ReadOnly _model As Session

#Region "Construction"
        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="inModel">The model to be wrapped</param>
        Public Sub New(inModel As Session)
            ' The model is kept by reference; Rename on it shows through Name once Refresh is
            ' called.
            _model = inModel
        End Sub
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Id of Session
        ''' </summary>
        Public ReadOnly Property Id As Long
            Get
                Return _model.Id
            End Get
        End Property
        ''' <summary>
        ''' Session name
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Return _model.Name
            End Get
        End Property
        ''' <summary>
        ''' Time the Session was created
        ''' </summary>
        Public ReadOnly Property CrTime As Date
            Get
                Return _model.CrTime
            End Get
        End Property
        ''' <summary>
        ''' Originating model
        ''' </summary>
        Public ReadOnly Property Model As Session
            Get
                Return _model
            End Get
        End Property
        ''' <summary>
        ''' Should a Delete-Button be displayed?
        ''' </summary>
        Public ReadOnly Property DeleteVisibility As Windows.Visibility
            Get
                ' Active or temporary sessions get no delete link, so they cannot be deleted from
                ' the X column.
                If _model.IsActive OrElse _model.IsTemp Then
                    Return Windows.Visibility.Collapsed
                Else
                    Return Windows.Visibility.Visible
                End If
            End Get
        End Property
        ''' <summary>
        ''' For highighting the Temporary/Active item
        ''' </summary>
        Public ReadOnly Property FontWeight As Windows.FontWeight
            Get
                ' Uses the same condition as DeleteVisibility: bold rows never show a delete link.
                If _model.IsActive OrElse _model.IsTemp Then
                    Return Windows.FontWeights.Bold
                Else
                    Return Windows.FontWeights.Regular
                End If
            End Get
        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Tell the UI to refresh
        ''' </summary>
        Public Sub Refresh()
            ' Only Name is announced; Id, CrTime and the visibility and weight properties are not
            ' re-read by the UI.
            OnPropertyChanged("Name")
        End Sub
#End Region

    End Class
End Namespace
