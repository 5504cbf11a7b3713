' Wraps a TaskStat for WPF binding. Id, name, type and value are read straight from the model.
' Selection, highlight and visibility are view-only state, and their setters raise change
' notifications through BaseViewModel. The icon is decoded from the model's bytes on every read.
' Instances order themselves by Value, so a list of them sorts in ascending order.
Option Explicit On
Option Strict On

Imports System.Windows
Imports VelneZa.Tasks
Imports WPFCommon

Public Class TaskStatusViewModel
    Inherits BaseViewModel
    Implements IComparable(Of TaskStatusViewModel)

    Private ReadOnly _model As TaskStat

    Private _selected As Boolean
    Private _userSelected As Boolean
    Private _highlight As Boolean
    ''' <summary>
    ''' The default 0 is Visibility.Visible, so a new status shows until something sets Visible.
    ''' </summary>
    Private _visible As Visibility

    Public Sub New(ByVal inModel As TaskStat)
        _model = inModel
    End Sub

    Public ReadOnly Property Id() As Long
        Get
            Return _model.ID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _model.Text
        End Get
    End Property

    Public ReadOnly Property Type() As TaskStatType
        Get
            Return _model.Type
        End Get
    End Property

    Public ReadOnly Property Icon() As System.Windows.Media.ImageSource
        Get
            ' Null, unreadable or non-bitmap bytes all end in the Catch, so the icon is simply
            ' Nothing; the decode repeats on every get.
            Try
                Using stream As New IO.MemoryStream(_model.Icon)
                    Using img As Drawing.Image = Drawing.Image.FromStream(stream)
                        ' The conversion has to run inside both Using blocks, because a
                        ' System.Drawing image needs its source stream open while it is read.
                        Return WPFCommon.ImageConverter.ConvertImgToImageSource(DirectCast(img, Drawing.Bitmap))
                    End Using
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Property Visible() As Visibility
        Get
            Return _visible
        End Get
        Set(ByVal value As Visibility)
            _visible = value
            OnPropertyChanged("Visible")
        End Set
    End Property

    Public ReadOnly Property Value() As Long
        Get
            Return _model.Value
        End Get
    End Property
    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
            OnPropertyChanged("Selected")
        End Set
    End Property

    Public Property UserSelected() As Boolean
        Get
            Return _userSelected
        End Get
        Set(ByVal value As Boolean)
            _userSelected = value
            OnPropertyChanged("UserSelected")
        End Set
    End Property


    Public Property Highlight() As Boolean
        Get
            Return _highlight
        End Get
        Set(ByVal value As Boolean)
            _highlight = value
            ' BorderColor is derived from Highlight, so both names are raised; True gives a black
            ' border and False a transparent one.
            OnPropertiesChanged({"Highlight", "BorderColor"})
        End Set
    End Property

    Public ReadOnly Property BorderColor() As Media.Brush
        Get
            If Highlight Then
                Return Media.Brushes.Black
            Else
                Return Media.Brushes.Transparent
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedVisibility() As Visibility
        Get
            ' Always Visible, whatever Selected holds.
            Return Visibility.Visible
        End Get
    End Property

    ''' <summary>
    ''' The toggle goes through the Selected setter, so it raises its notification; UserSelected is
    ''' left unchanged.
    ''' </summary>
    Public Property SelectStatusCommand() As RelayCommand = New RelayCommand(Sub() Selected = Not Selected)

    Public Function CompareTo(ByVal other As TaskStatusViewModel) As Integer Implements IComparable(Of TaskStatusViewModel).CompareTo
        ' Plain comparisons give -1, 0 or 1 with no subtraction, so extreme Values cannot
        ' overflow. For example, 3 against 7 gives -1. other must not be Nothing.
        If Me.Value = other.Value Then
            Return 0
        ElseIf Me.Value > other.Value Then
            Return 1
        Else
            Return -1
        End If
    End Function
End Class
