' Builds the history window by loading its XAML, then binding to the supplied view model and
' setting a clock image as its icon.
Namespace CorporateAbstract
Public Class CorporateAbstractHistoryWindow

#Region "Constructor"
    Public Sub New(ByVal inDataContext As CorporateAbstractHistoryWindowViewModel)
        ' This call is required by the designer.
        InitializeComponent()

        Me.DataContext = inDataContext
        Me.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(My.Resources.Resources.Clock)
    End Sub
#End Region 'Constructor

End Class
End Namespace
