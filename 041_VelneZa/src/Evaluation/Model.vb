' Holds one document comment for display and data binding. Text and Status raise PropertyChanged
' when set, so bound views refresh for those two properties. The other properties are
' auto-properties and raise nothing. Author and CreationDate are computed from CreateStamp on
' every read.
Imports System.ComponentModel

Namespace Evaluation
    Public Class Model
        Implements INotifyPropertyChanged
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Public Property CcDocNoKd As String    'Атрибут "Номенклатурна одиниця" для документу
        Public Property DocId As Int64         'ID документа
        Public Property MemId As Int64         'ID учасника
        Public Property ID As Integer          '[information_comments].id
        ''' <summary>
        ''' Both stamps start as new EditStamp objects, and each has a non-null User, so Author and
        ''' CreationDate work until a stamp is replaced.
        ''' </summary>
        Public Property CreateStamp As EditStamp = New EditStamp  'Створений коментар
        Public Property ModifyStamp As EditStamp = New EditStamp  'Змінений коментар
        Public Property IsAdvancedEvaluation As Boolean = False   'Розширена процедуру узгодження?

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Text is set through its property, so this constructor already raises PropertyChanged,
        ''' before any handler can be attached.
        ''' </summary>
        Public Sub New(ByVal inId As Int64, ByVal inText As String)
            ID = inId
            Text = inText
        End Sub

#Region "Data Access Layer"
        Public Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = value
                ' The event fires on every set, even when the new value equals the old one.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Text"))
            End Set
        End Property
        Private mText As String = ""
        Public Property Status As Status.Model
            Get
                Return mStatus
            End Get
            Set(value As Status.Model)
                mStatus = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Status"))
            End Set
        End Property
        Private mStatus As Status.Model = Nothing
        Public ReadOnly Property Author As String
            Get
                ' Gives two lines. With names X and Y and email e, the result is "X Y", a newline,
                ' then "e".
                Return CreateStamp.User.PreName & " " & CreateStamp.User.SurName & Environment.NewLine & CreateStamp.User.Email
            End Get
        End Property
        Public ReadOnly Property CreationDate As String
            Get
                ' DateTime.ToString uses the current culture, so the text format depends on the
                ' machine's settings.
                Return CreateStamp.Time.ToString
            End Get
        End Property
        Public Property ProjectName As String
        Public Property TaskName As String
        Public Property ProcessName As String
#End Region
    End Class
End Namespace
