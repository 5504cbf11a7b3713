' Builds the sorted, bindable row list for a task info window. TaskEditInfoViewModel sorts the
' caller's list with TaskEditInfoSorter, by row kind and then by text, and copies it into an
' ObservableCollection. Each row decodes its icon bytes once, when it is constructed. IsHeader
' then decides its margin, icon visibility and font weight, so header rows are bold, unindented
' and show no icon.
Option Explicit On
Option Strict On

Imports Common
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.IO
Imports System.Windows.Media.Imaging
Imports VelneZa.Tasks


Public Class TaskEditInfoViewModel
    Public Property Items() As ObservableCollection(Of TaskEditInfoModel)
    Public Sub New(ByVal ifoItems As List(Of TaskEditInfoModel))
        Items = New ObservableCollection(Of TaskEditInfoModel)

        ' Sort reorders ifoItems itself, so the caller's list is left reordered too; a Nothing
        ' list throws here.
        ifoItems.Sort(New TaskEditInfoSorter())

        For Each item In ifoItems
            Items.Add(item)
        Next
    End Sub
End Class

Public Class TaskEditInfoSorter
    Inherits Comparer(Of TaskEditInfoModel)

    Public Overrides Function Compare(ByVal x As TaskEditInfoModel, ByVal y As TaskEditInfoModel) As Integer

        ' Declaration order decides the groups: TaskHeader (0), TaskStat (1), DocCmtHeader (2),
        ' DocCmt (3). A task header therefore comes first, then its stats, then the comment header
        ' and its comments.
        Dim result As Integer = x.Type.CompareTo(y.Type)
        If result = 0 Then  'Both items have the same type
            ' The call is made on x.Text, so x.Text must not be Nothing when two rows share a
            ' type.
            result = x.Text.CompareTo(y.Text)
        End If

        Return result
    End Function
End Class

Public Class TaskEditInfoModel
    Public Property Icon() As BitmapImage = Nothing
    Public Property Text() As String = ""
    ''' <summary>
    ''' Nothing for an enum is 0, which is TaskHeader, so a row whose Type is never set counts as a
    ''' header.
    ''' </summary>
    Public Property Type() As TaskEditInfoModelType = Nothing


    Public Sub New(ByVal inIcon As Byte(), ByVal inText As String, ByVal inType As TaskEditInfoModelType)
        Icon = ByteToBitmap(inIcon)
        Text = inText
        Type = inType
    End Sub

    Public Shared Function ByteToBitmap(b As Byte()) As BitmapImage
        'If there's no bitmap, just duck out early
        If b Is Nothing Then Return Nothing
        ' An empty array is treated like Nothing, so Icon stays Nothing instead of failing to
        ' decode.
        If b.Length = 0 Then Return Nothing

        Dim bitmapImg As New BitmapImage()

        bitmapImg.BeginInit()
        bitmapImg.StreamSource = New MemoryStream(b)
        bitmapImg.EndInit()

        Return bitmapImg
    End Function

    Public ReadOnly Property TextMargin() As Thickness
        Get
            'Slightly indent Items
            If IsHeader Then
                Return New Thickness(0.0)
            Else
                Return New Thickness(30.0, 0.0, 0.0, 0.0)
            End If
        End Get
    End Property

    Public ReadOnly Property IconVisibility() As Visibility
        Get
            If IsHeader Then
                Return Visibility.Hidden
            Else
                Return Visibility.Visible
            End If
        End Get
    End Property

    Public ReadOnly Property FontWeight() As FontWeight
        Get
            If IsHeader Then
                Return FontWeights.Bold
            Else
                Return FontWeights.Regular
            End If
        End Get
    End Property

    Public ReadOnly Property IsHeader() As Boolean
        Get
            ' Header and CmtHeader share the values of TaskHeader and DocCmtHeader, so rows built
            ' with those aliases are headers too.
            Return (Me.Type = TaskEditInfoModelType.TaskHeader) Or (Me.Type = TaskEditInfoModelType.DocCmtHeader)
        End Get
    End Property
End Class

''' <summary>
''' Kind of a row in the task info window; headers sort before their items (005 writes Header and
''' CmtHeader for the two headers).
''' </summary>
Public Enum TaskEditInfoModelType
    TaskHeader
    TaskStat
    DocCmtHeader
    DocCmt
    Header = TaskHeader
    CmtHeader = DocCmtHeader
End Enum
