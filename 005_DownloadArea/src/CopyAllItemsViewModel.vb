' Supplies the copy dialog with one checkbox entry per download-list column that is currently
' visible. The constructor reads the overview form's download list directly, so that form and its
' list must exist when the view model is created. Each entry starts checked and carries the
' column's localized caption and its index on the list. The window later reads the entries'
' IsChecked values back to decide what to copy, and CopyItem itself raises no change
' notifications.
Imports System.Collections.Generic
Imports WPFCommon

''' <summary>
''' VM for copy all items window
''' </summary>
Public Class CopyAllItemsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Holds items to be copied
    ''' </summary>
    Private _itemsToCopy As New List(Of CopyItem)

    ''' <summary>
    ''' Items to copy
    ''' </summary>
    Public Property ItemsToCopy() As List(Of CopyItem)
        Get
            ' Returns the live list, not a copy; callers that add or remove entries change what
            ' Total reports but raise no notification.
            Return _itemsToCopy

        End Get
        Set(ByVal value As List(Of CopyItem))
            ' Replacing the list notifies bindings of ItemsToCopy only; Total is not re-announced,
            ' so a bound total text keeps its old count until it is read again.
            _itemsToCopy = value
            OnPropertyChanged("ItemsToCopy")
        End Set
    End Property


    ''' <summary>
    ''' Returns Total +no_of_items
    ''' </summary>
    Public ReadOnly Property Total() As String
        Get
            ' Counts all entries, checked or not, at the moment of reading; for example, three
            ' visible columns give "Total items: 3".
            Return String.Format("Total items: {0}", _itemsToCopy.Count)
        End Get
    End Property

    ''' <summary>
    ''' sets items to be copied
    ''' </summary>
    Public Sub New()
        ' Any exception while reading the columns silently ends the remaining checks, keeping the
        ' entries already added and leaving the rest out.
        Try
            _itemsToCopy.Clear()
            ' The order of these checks sets the order of entries in the dialog. For example, with
            ' only the document-number and applicant columns visible, the list holds those two, in
            ' that order, both checked.
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colDocNo").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.documentNumber, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxDocNo))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colFiled").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.filingDate, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxFiled))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colApp").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.applicant, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxApp))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colInv").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.inventor, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxInv))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colLs").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.legalStatus, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxLs))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colDocLnk").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.documentLinks, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxDocLnk))

            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colAppNo").Visible _
               Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.applicationNumber, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxAppNo))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colFamSgtUsr").Visible _
               Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.nameOfAssigningUser, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxFamSgtUsr))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colFamSgt").Visible _
               Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.assignmentDate, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxFamSgt))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colPublished").Visible _
                Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.firstPublished, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxPublished))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colGranted").Visible _
               Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.granted, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxGranted))
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colPrio").Visible _
               Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.priority, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxPrio))
            ' Hidden columns get no entry at all, so their data can never be chosen for copying
            ' from this dialog.
            If MeGlob.Glob1.FormOverView.ctrlDwnldLst.Columns("colCitationFrw").Visible _
               Then _itemsToCopy.Add(New CopyItem(True, LngSelect.My.Resources.strings.citations, MeGlob.Glob1.FormOverView.ctrlDwnldLst.idxCitationFrw))

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Class for copy item, name of the property and its index
    ''' </summary>
    Public Class CopyItem


        ''' <summary>
        ''' Plain holder for one column choice: its checked state, its caption and the column index
        ''' that becomes the dictionary key in the copy step.
        ''' </summary>
        Public Sub New(ByVal isCheck As Boolean, ByVal desc As String, ByVal ind As Integer)
            Me.IsChecked = isCheck
            Me.Description = desc
            Me.CopyIndex = ind
        End Sub

        ''' <summary>
        ''' Was the property checked to copy
        ''' </summary>
        Private _isChecked As Boolean

        ''' <summary>
        ''' Was the property checked to copy
        ''' </summary>
        Public Property IsChecked() As Boolean
            Get
                ' No change notification is raised, so a checkbox bound two-way writes here, but
                ' setting the value from code does not update the checkbox.
                Return _isChecked
            End Get
            Set(ByVal value As Boolean)
                _isChecked = value
            End Set
        End Property


        ''' <summary>
        ''' Property description
        ''' </summary>
        Private _decsription As String

        ''' <summary>
        ''' Property description
        ''' </summary>
        Public Property Description() As String
            Get
                Return _decsription
            End Get
            Set(ByVal value As String)
                _decsription = value
            End Set
        End Property

        ''' <summary>
        ''' Property id
        ''' </summary>
        Private _index As Integer

        ''' <summary>
        ''' Property id
        ''' </summary>
        Public Property CopyIndex() As Integer
            Get
                ' Index of the column on the download list, taken from the list's idx field when
                ' the entry is built.
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property


    End Class
End Class
