Imports System.Windows
Imports WPFCommon

Namespace SearchModule

    ''' <summary>
    ''' A saved search as the folder details and the search picker list it.
    ''' </summary>
    Public Class Search
        Public Property SearchId As Int64 = 0
        Public Property SearchName As String = ""
        Public Property LModTme As Date = Date.MinValue

        Public Overrides Function ToString() As String
            Return SearchName
        End Function
    End Class

    ''' <summary>
    ''' Orders searches by name, ignoring case.
    ''' </summary>
    Public Class SearchComparer
        Implements IComparer(Of Search)

        Public Function Compare(x As Search, y As Search) As Integer Implements IComparer(Of Search).Compare
            Return String.Compare(x.SearchName, y.SearchName, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' A user of the folder's network in the folder details: whether the user observes the
    ''' folder's families and gets mail about them. SomethingChanged is set by the two setters and
    ''' cleared by the caller once the change is sent.
    ''' </summary>
    Public Class User
        Inherits BaseViewModel

        Private _famObs As Boolean
        Private _famObsMail As Boolean
        Private _loadedFamObs As Boolean
        Private _loadedFamObsMail As Boolean
        Private _isVisible As Visibility = Visibility.Visible

        Public Property Id As Int64
        Public Property Name As String = ""
        Public Property PreName As String = ""
        Public Property SurName As String = ""
        Public Property Email As String = ""
        Public Property SomethingChanged As Boolean

        Public Sub FromIxsaLixUser(usr As VelneZa.User.Model)
            Id = usr.Id
            Name = usr.Name
            PreName = usr.PreName
            SurName = usr.SurName
            Email = usr.Email
            _famObs = usr.FamObsActive
            _famObsMail = usr.FamObsMailActive
            _loadedFamObs = _famObs
            _loadedFamObsMail = _famObsMail
        End Sub

        Public Property FamObsActive As Boolean
            Get
                Return _famObs
            End Get
            Set(value As Boolean)
                _famObs = value
                SomethingChanged = True
                OnPropertyChanged("FamObsActive")
            End Set
        End Property

        Public Property FamObsMailActive As Boolean
            Get
                Return _famObsMail
            End Get
            Set(value As Boolean)
                _famObsMail = value
                SomethingChanged = True
                OnPropertyChanged("FamObsMailActive")
            End Set
        End Property

        ''' <summary>
        ''' True when observation or mail differs from what the server sent.
        ''' </summary>
        Public ReadOnly Property IsFamObsChanged As Boolean
            Get
                Return _famObs <> _loadedFamObs OrElse _famObsMail <> _loadedFamObsMail
            End Get
        End Property

        Public Property IsVisible As Visibility
            Get
                Return _isVisible
            End Get
            Set(value As Visibility)
                _isVisible = value
                OnPropertyChanged("IsVisible")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Orders users by last name, then first name, ignoring case.
    ''' </summary>
    Public Class UserComparer
        Implements IComparer(Of User)

        Public Function Compare(x As User, y As User) As Integer Implements IComparer(Of User).Compare
            Dim c = String.Compare(x.SurName, y.SurName, StringComparison.CurrentCultureIgnoreCase)
            If c <> 0 Then Return c
            Return String.Compare(x.PreName, y.PreName, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

End Namespace
