' Wraps one history entry model so a WPF view can bind to it. Almost every property reads straight
' through to the model, while the counts and the creation time are turned into display strings
' here. The view model's own state is the selection flag, and its setter also announces
' ActionVisibility, so action controls appear only for the selected row. Rename and Refresh change
' the model, and the report and encoder code in this namespace read Idx, Type, Cond, Text and the
' counts from these objects.
Imports IxsaLix.Types.Search
Imports WPFCommon

Namespace History
    Public Class HistoryEntryViewModel
        Inherits BaseViewModel

        Private _model As VelneZa.History.Entry.Base
        Private _selected As Boolean
        Private _isActive As Boolean



        ''' <summary>
        ''' Both flags start False, so a new row shows its action controls collapsed until it is
        ''' selected.
        ''' </summary>
        Public Sub New(ByVal inModel As VelneZa.History.Entry.Base)
            _model = inModel
            _selected = False
            _isActive = False
        End Sub

        Public ReadOnly Property Model As VelneZa.History.Entry.Base
            Get
                Return _model
            End Get
        End Property

        Public ReadOnly Property Id As Int64
            Get
                Return _model.Id
            End Get
        End Property

        ''' <summary>
        ''' Idx is the number printed at the start of each report entry, and it is the value that a
        ''' result comparison's svrTab1 and svrTab2 are matched against.
        ''' </summary>
        Public ReadOnly Property Idx As Int64
            Get
                Return _model.Idx
            End Get
        End Property

        ''' <summary>
        ''' Passes the start value to the model. No change notification is raised here, so a bound
        ''' Idx column does not update from this call alone.
        ''' </summary>
        Public Sub InitializeIdx(ByVal lIdxIni As Int64)
            _model.InitIdx(lIdxIni)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return _model.Text
            End Get
        End Property

        Public ReadOnly Property Type As VelneZa.History.Entry.EntryType
            Get
                Return _model.EtyType
            End Get
        End Property

        Public ReadOnly Property TextChanged As Boolean
            Get
                Return _model.TextChanged
            End Get
        End Property

        Public ReadOnly Property Cond As String
            Get
                Return _model.Cond
            End Get
        End Property

        Public ReadOnly Property TypeText As String
            Get
                Return GetEntryName()
            End Get
        End Property

        Public ReadOnly Property RstId() As Int64
            Get
                Return _model.RstId
            End Get
        End Property

        Public ReadOnly Property FtTerms() As String
            Get
                Return _model.FtTerms
            End Get
        End Property


        Public ReadOnly Property PrjId() As Int64
            Get
                Return _model.PrjId
            End Get
        End Property

        Public ReadOnly Property TaskId() As Int64
            Get
                Return _model.TaskId
            End Get
        End Property

        Public ReadOnly Property ProcId() As Int64
            Get
                Return _model.ProcId
            End Get
        End Property

        ''' <summary>
        ''' Maps the entry type to a fixed German label that does not depend on the localisation
        ''' database Report uses. ResultCompare and MultipleResultCompare share one label, and any
        ''' type not listed gets the text from the Else branch.
        ''' </summary>
        Public Function GetEntryName() As String
            Dim typeTxt As String
            If Type = VelneZa.History.Entry.EntryType.PatNumSearch Then
                typeTxt = "Nummernsuche"
            ElseIf Type = VelneZa.History.Entry.EntryType.Search Then
                typeTxt = "Suche"
            ElseIf Type = VelneZa.History.Entry.EntryType.CleverSearch Then
                typeTxt = "Clever search"
            ElseIf Type = VelneZa.History.Entry.EntryType.ResultCompare Then
                typeTxt = "Ergebnisvergleich"
            ElseIf Type = VelneZa.History.Entry.EntryType.ResultSet Then
                typeTxt = "Ergebnisliste"
            ElseIf Type = VelneZa.History.Entry.EntryType.CitationSearch Then
                typeTxt = "Zitierungssuche"
            ElseIf Type = VelneZa.History.Entry.EntryType.MultipleResultCompare Then
                typeTxt = "Ergebnisvergleich"
            Else
                typeTxt = "To implement"
            End If
            Return typeTxt
        End Function

        ''' <summary>
        ''' The three counts are run through FormatNum on every read, and bindings learn of new
        ''' values only through RaisePropertyChanged.
        ''' </summary>
        Public ReadOnly Property DocCnt() As String
            Get
                Return Common.Tools.Text.FormatNum(_model.DocCnt)
            End Get
        End Property

        Public ReadOnly Property MemCnt() As String
            Get
                Return Common.Tools.Text.FormatNum(_model.MemCnt)
            End Get
        End Property

        Public ReadOnly Property FamCnt() As String
            Get
                Return Common.Tools.Text.FormatNum(_model.FamCnt)
            End Get
        End Property

        Public ReadOnly Property CrTime As String
            Get
                ' Date and time are joined by CRLF, so a bound cell shows a yyyy-MM-dd line
                ' followed by an HH:mm:ss line.
                Return _model.CrTme.ToString("yyyy-MM-dd") & vbCrLf & _model.CrTme.ToString("HH:mm:ss")
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                _selected = value
                ' ActionVisibility is computed from Selected, so it must be announced with it, or
                ' bound action controls keep their old visibility.
                OnPropertiesChanged("Selected", "ActionVisibility")
            End Set
        End Property

        Public ReadOnly Property ActionVisibility As System.Windows.Visibility
            Get
                If Selected Then
                    Return System.Windows.Visibility.Visible
                Else
                    Return System.Windows.Visibility.Collapsed
                End If
            End Get
        End Property

        Public Sub Rename()
            ' InputBox returns an empty string when the user cancels, and the length check treats
            ' that as no rename. Text is announced only after the model's Rename call has
            ' returned.
            Dim name = InputBox("Bitte neuen Namen eingeben")
            If name.Length > 0 Then
                _model.Rename(name)
                OnPropertyChanged("Text")
            End If
        End Sub

        ''' <summary>
        ''' Only the model refreshes here and no notification is raised. RaisePropertyChanged must
        ''' follow for bound count columns to show the new values.
        ''' </summary>
        Public Sub Refresh()
            _model.Refresh()
        End Sub

        Public Sub RaisePropertyChanged()
            OnPropertiesChanged("DocCnt", "MemCnt", "FamCnt")
        End Sub

    End Class
End Namespace
