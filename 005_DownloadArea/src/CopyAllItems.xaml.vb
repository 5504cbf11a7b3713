' Dialog where the user picks which visible download-list columns to copy. Instance always builds
' a new view model and a new window, replacing the shared fields rather than reusing them. On OK,
' GetRowsToCopy collects the checked items and hands them to the download list's CopyAllRows
' before closing; Cancel only sets DialogResult to False.
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class CopyAllItems

    Private Shared _vmInstance As CopyAllItemsViewModel
    Private Shared _myInstance As CopyAllItems


    ''' <summary>
    ''' Creates a new instance of the window
    ''' </summary>
    Public Shared ReadOnly Property Instance() As CopyAllItems
        Get
            _vmInstance = New CopyAllItemsViewModel
            _myInstance = New CopyAllItems(_vmInstance)
            Return _myInstance
        End Get

    End Property

    Private _ViewModel As CopyAllItemsViewModel

    Private Sub New(ByVal vm As CopyAllItemsViewModel)

        InitializeComponent()

        Me._ViewModel = vm

        Me.DataContext = vm
        Me.Title = LngSelect.My.Resources.strings.copy_all_items
    End Sub

    Private Sub Ok_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        GetRowsToCopy()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        DialogResult = False
    End Sub

    Public Sub GetRowsToCopy()
        ' Keyed by CopyIndex, so two checked items with the same index would make Add throw before
        ' anything is copied.
        Dim toCopy As New Dictionary(Of Integer, String)
        For Each item As CopyAllItemsViewModel.CopyItem In _ViewModel.ItemsToCopy
            If item.IsChecked Then
                toCopy.Add(item.CopyIndex, item.Description)
            End If
        Next

        MeGlob.Glob1.FormOverView.ctrlDwnldLst.CopyAllRows(toCopy)
        Me.Close()
    End Sub


End Class
