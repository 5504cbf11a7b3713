' Presents an Evaluation model to WPF. It builds one CategoryViewModel per model category and one
' FlagViewModel per flag, gives every category the mode passed in, and combines points, change
' state and save readiness across all category fields. Rebuild throws away and recreates both
' collections, so a successful Load replaces any field view models that hold unsaved edits.
' SaveAll saves the categories first, then the supplied field templates, and passes the template
' models to the model's SaveAll. Two instances count as equal when their Ids match.
Imports VelneZa.AdvancedEvaluation.Models
Imports System.ComponentModel

Namespace AdvancedEvaluation
Public Class EvaluationViewModel
    Inherits WPFCommon.BaseViewModel

    Private _model As VelneZa.AdvancedEvaluation.Models.Evaluation
    Private _categories As WPFCommon.ThreadsafeObservableCollection(Of CategoryViewModel)
    Private _flags As WPFCommon.ThreadsafeObservableCollection(Of FlagViewModel)
    ''' <summary>
    ''' Passed to every category created here, both during Rebuild and later in CreateNewCategory.
    ''' </summary>
    Private _mode As BaseFieldViewModel.Mode

    Public Sub New(inModel As VelneZa.AdvancedEvaluation.Models.Evaluation, inMode As BaseFieldViewModel.Mode)
        _model = inModel
        _categories = New WPFCommon.ThreadsafeObservableCollection(Of CategoryViewModel)
        _flags = New WPFCommon.ThreadsafeObservableCollection(Of FlagViewModel)
        _mode = inMode

        Rebuild()

        OnPropertyChanged("HistoryEntries")
    End Sub

    Public ReadOnly Property Id As Long
        Get
            Return _model.Id
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _model.Name
        End Get
    End Property

    Public ReadOnly Property CreationUser() As String
        Get
            ' A creation user id that cannot be resolved falls back to the localized unknown-user
            ' text; LastModifiedUser works the same way.
            Dim u = VelneZa.NetworkGroups.Manager.GetUser(_model.CreationUser)
            If u IsNot Nothing Then
                Return u.Name
            Else
                Return LngSelect.My.Resources.strings.unknownUser
            End If
        End Get
    End Property

    Public ReadOnly Property CreationTime() As DateTime
        Get
            Return _model.CreationTime
        End Get
    End Property

    Public ReadOnly Property LastModifiedUser() As String
        Get
            Dim u = VelneZa.NetworkGroups.Manager.GetUser(_model.LastModifiedUser)
            If u IsNot Nothing Then
                Return u.Name
            Else
                Return LngSelect.My.Resources.strings.unknownUser
            End If
        End Get
    End Property

    Public ReadOnly Property LastModifiedTime() As DateTime
        Get
            Return _model.LastModifiedTime
        End Get
    End Property
    Public ReadOnly Property Model As VelneZa.AdvancedEvaluation.Models.Evaluation
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property Categories As WPFCommon.ThreadsafeObservableCollection(Of CategoryViewModel)
        Get
            Return _categories
        End Get
    End Property

    Public ReadOnly Property Flags As WPFCommon.ThreadsafeObservableCollection(Of FlagViewModel)
        Get
            Return _flags
        End Get
    End Property

    Public ReadOnly Property MaximumReachablePoints As Long
        Get
            ' Sum of every category's maximum; zero when there are no categories.
            Dim value As Long = 0
            For Each cat In Categories
                value += cat.MaximumReachablePoints
            Next
            Return value
        End Get
    End Property

    Public ReadOnly Property HasTemporaryEval As Boolean
        Get
            Return _model.HasTemporaryEval
        End Get
    End Property

    Public ReadOnly Property SomethingChanged As Boolean
        Get
            ' Returns True as soon as any field in any category reports ValueChanged.
            For Each catVm In Categories
                For Each fieldVm In catVm.Fields
                    If fieldVm.ValueChanged Then
                        Return True
                    End If
                Next
            Next
            Return False
        End Get
    End Property

    Public Overloads Property EditCommand As New WPFCommon.RelayCommand(AddressOf Edit)
    Private Sub Edit()
        Dim win As New WindowEditEvaluationFormular(Me)
        win.ShowDialog()
    End Sub

    Public Sub Delete()
        ' Only the model is deleted after a Yes; the collections of this view model are left
        ' unchanged.
        If Common.Dialogs.SipDialog.Show(LngSelect.My.Resources.strings.doYouReallyWantToDeleteThisEvaluationFormular, "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            _model.Delete()
        End If
    End Sub

    Public Sub Load_Async()
        ' Returns at once; Load and any Rebuild it triggers then clear and refill Categories and
        ' Flags on this background thread.
        Dim t As New Threading.Thread(AddressOf Load) With {.Name = "EvaluationViewModel::Load_Async"}
        t.Start()
    End Sub

    Public Sub Load()
        ' Rebuild runs only when the model's Load returns True; otherwise the existing view models
        ' stay in place.
        If _model.Load Then
            Rebuild()
        End If
    End Sub

    Private Sub Rebuild()
        ' Clearing first keeps repeated rebuilds from adding duplicate entries.
        Categories.Clear()
        For Each cat In _model.Categories.Values
            Categories.Add(New CategoryViewModel(cat, _mode, Me))
        Next
        Flags.Clear()
        For Each flag In _model.Flags.Values
            Flags.Add(New FlagViewModel(Me, flag))
        Next
    End Sub

    Public Sub CreateNewCategory()
        Dim name = InputBox(LngSelect.My.Resources.strings.pleaseEnterName, LngSelect.My.Resources.strings.createCategory)
        ' Cancelling or entering an empty name does nothing; a Nothing result from the model shows
        ' an error box instead of adding a category.
        If Not String.IsNullOrEmpty(name) Then
            Dim cat = _model.CreateNewCategory(name)
            If cat IsNot Nothing Then
                Categories.Add(New CategoryViewModel(cat, _mode, Me))
            Else
                MsgBox("Server error")
            End If
        End If
    End Sub

    Public Sub AddFlag()
        Dim flag = _model.AddNewFlag
        If flag IsNot Nothing Then
            Flags.Add(New FlagViewModel(Me, flag))
        End If
    End Sub

    Public Sub SaveAll(fieldTemplates As WPFCommon.ThreadsafeObservableCollection(Of BaseFieldViewModel))
        ' Category saves run first, then each template field copies its working values into its
        ' model; only those template models are passed to the model's SaveAll.
        Dim fieldsToSave As New List(Of FieldBase)

        For Each c As CategoryViewModel In Me.Categories
            c.Save()
        Next

        For Each f As BaseFieldViewModel In fieldTemplates
            f.Save()
            fieldsToSave.Add(f.Model)
        Next

        _model.SaveAll(fieldsToSave)
    End Sub

    Public Sub SaveValues(docId As Long, pId As Long, taskId As Long, temporary As Boolean)
        _model.SaveValues(docId, pId, taskId, temporary)
    End Sub

    Public Sub OpenTemporary()
        ' Each category forwards the call so that its fields can load temporary values.
        For Each c As CategoryViewModel In Me.Categories
            c.OpenTemporary
        Next
    End Sub

    Public Function CanSave() As Boolean
        ' Returns False at the first field that cannot be saved; an evaluation with no categories
        ' or fields returns True.
        For Each c In Me.Categories
            For Each f In c.Fields
                If Not f.CanSave Then
                    Return false
                End If
            Next
        Next
        Return True
    End Function

    Public Overrides Overloads Function Equals(ByVal obj As Object) As Boolean
        ' If parameter is null return false.
        If obj Is Nothing Then
            Return False
        End If

        ' If parameter cannot be cast to EvaluationViewModel return false.
        Dim p = TryCast(obj, EvaluationViewModel)
        If p Is Nothing Then
            Return False
        End If

        ' Return true if the fields match:
        If (p.Id = Id) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
