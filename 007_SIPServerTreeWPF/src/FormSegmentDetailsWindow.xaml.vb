Imports System.ComponentModel

''' <summary>
''' The folder details window; its view model is FormSegmentDetailsViewModel. There is one window
''' (Default): closing only hides it, so it is shown again with the next folder's view model, and a
''' search opened from it reaches the holder of Default through OpenSearchFomSearchObj.
''' </summary>
Partial Public Class FormSegmentDetails

    Private Shared _default As FormSegmentDetails
    Private _vm As FormSegmentDetailsViewModel

    Public Event OpenSearchFomSearchObj(ByVal sObj As IxsaLix.Types.Search.Object)

    Public Shared ReadOnly Property [Default] As FormSegmentDetails
        Get
            If _default Is Nothing Then _default = New FormSegmentDetails()
            Return _default
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Connects the window to the view model now in DataContext (and lets go of the previous one).
    ''' </summary>
    Public Sub SetInstanceViewModel()
        If _vm IsNot Nothing Then RemoveHandler _vm.OpenSearchEvent, AddressOf ViewModel_OpenSearch
        _vm = TryCast(DataContext, FormSegmentDetailsViewModel)
        If _vm IsNot Nothing Then AddHandler _vm.OpenSearchEvent, AddressOf ViewModel_OpenSearch
    End Sub

    Private Sub ViewModel_OpenSearch(ByVal sObj As IxsaLix.Types.Search.Object)
        RaiseEvent OpenSearchFomSearchObj(sObj)
    End Sub

    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        e.Cancel = True
        Hide()
    End Sub

End Class
