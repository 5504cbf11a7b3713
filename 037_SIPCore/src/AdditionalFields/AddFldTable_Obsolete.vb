' Builds a horizontal strip of additional-field columns, each an AddFldTabCol, with a thin
' splitter between neighbours. Values for one document are loaded through InAdditionalField,
' edited in the columns, and written back by Save, which batches one request per changed column
' through a RequestManager_Itf. Column change events bubble up as SomethingChaged. Deleted
' suggestion items are removed from the shared AutoComplete cache on a background thread.
Imports System.Threading
Imports VelneZa
Imports VelneZa.RequestManager
Imports Common.Diagnostics


Namespace AdditionalFields
Public Class AddFldTable_Obsolete : Inherits Panel

    Public Event SomethingChaged()

    Private mMakeHeaderFlat As Boolean = False
    Public Property MakeHeaderFlat() As Boolean
        Get
            Return mMakeHeaderFlat
        End Get
        Set(ByVal Value As Boolean)
            mMakeHeaderFlat = Value
        End Set
    End Property


    Public Sub AddColumn(inName As String, inHeader As String, inWidth As Integer)
        ' Only columns after the first get a splitter, so one sits between each pair; with three
        ' columns the collection ends as col3, splitter, col2, splitter, col1.
        If Me.Controls.Count > 0 Then
            Dim sp As Splitter = New Splitter()
            sp.BackColor = Color.LightGray
            sp.Dock = DockStyle.Left
            sp.Width = 2
            Me.Controls.Add(sp)
            Me.Controls.SetChildIndex(sp, 0)
        End If

        ' Other members look columns up by Name and parse that Name as a numeric field id.
        Dim col As AddFldTabCol = New AddFldTabCol(inName, inHeader, inWidth, mMakeHeaderFlat)
        AddHandler col.SomethingChaged, AddressOf Col_SomethingChanged
        AddHandler col.ItemDeleted, AddressOf Col_ItemDeleted

        Me.Controls.Add(col)
        Me.Controls.SetChildIndex(col, 0) ' Reverses the Controls array order so that in the end the column drawing order is ideal.
    End Sub

    Public Sub AddAutoCompleteItems()
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is AddFldTabCol Then
                ' Convert.ToInt32 throws if a column's Name is not numeric.
                CType(ctrl, AddFldTabCol).AddAutoCompleteItems(AutoComplete.GetItemList(Convert.ToInt32(ctrl.Name)))
            End If
        Next
    End Sub


    Public Sub LoadAddFldColFieldValues(docId As Long)
        Dim fldList As AdditionalFieldList = New AdditionalFieldList()
        ' Fetches every stored value for this single document in one call.
        Dim fldValLst As AdditionalFieldDataList = InAdditionalField.GetFieldData({docId}, False, fldList)

        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is AddFldTabCol Then
                Dim itm As AddFldTabCol = ctrl
                ' If several entries share a field id, the last one wins.
                For Each dataList As AdditionalFieldData In fldValLst
                    If ctrl.Name = dataList.FldId.ToString() Then
                        itm.SetText(dataList.Value)
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub Col_ItemDeleted(fldId As Long, txt As String)
        ' Runs the server deletion off the UI thread, so the handler returns without waiting for
        ' it.
        Dim th As Thread = New Thread(Sub() TH_DeleteItem(fldId, txt))
        th.Name = "TH_DeleteItem"
        th.Start()
    End Sub

    Private Sub TH_DeleteItem(fldId As Long, txt As String)
        ' The catch matters here because an unhandled exception on a worker thread ends the
        ' process.
        Try
            AutoComplete.DeleteVal(fldId, txt)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub Col_SomethingChanged()
        RaiseEvent SomethingChaged()
    End Sub


    Public Sub SetText(inName As String, inText As String)
        ' Controls(key) returns Nothing when no child has that name, so unknown names are ignored.
        Dim col As AddFldTabCol = Me.Controls(inName)
        If Not (col Is Nothing) Then
            col.SetText(inText)
        End If
    End Sub

    Public Sub SetColDock(inName As String, dock As DockStyle)
        Dim col As AddFldTabCol = Me.Controls(inName)
        If Not (col Is Nothing) Then
            col.Dock = dock
        End If
    End Sub


    ''' <summary>
    ''' Returns True only when at least one changed column was sent, GetResponse succeeded and no
    ''' returned entry has retId -8465. outAddFldData is always assigned, minus any rejected fields.
    ''' </summary>
    Public Function Save(docId As Long, memId As Long, ByRef outAddFldData As AdditionalFieldDataList) As Boolean
        Dim pm As RequestManager_Itf = New RequestManager_Itf()
        Dim saveAddFld As Boolean = False
        Dim addFldData As AdditionalFieldDataList = New AdditionalFieldDataList()

        pm.Init()

        ' Traversing the controls in reverse virtually reverts the initial order of the columns. Since they were insterted to the controls begging. This allows the end users tp control the field order defined in blue cover. 
        For Each ctrl As Control In Me.Controls
            If (TypeOf ctrl Is AddFldTabCol) AndAlso CType(ctrl, AddFldTabCol).IsChanged Then
                Dim fldId As Long = Convert.ToInt64(ctrl.Name)
                Dim val As String = CType(ctrl, AddFldTabCol).GetText()
                Dim req As String = InAdditionalField.CreateSetFieldXML(docId, fldId, val)

                ' The saved text is split on ';' and ',' into suggestion items, so "a;b,c" adds a,
                ' b and c.
                CType(ctrl, AddFldTabCol).AddAutoCompleteItems(val.Replace(";", ",").Split(","c))
                ' The changed flag is cleared as the request is queued, before the server answers.
                CType(ctrl, AddFldTabCol).SetChanged(False)

                ' fldId is the request key, and responses are read back from outMap by the same
                ' id.
                pm.AddRequest(VelneZa.ServerObject.Type.InAdditionalField, req, fldId)
                addFldData.Add(New AdditionalFieldData(fldId, val, docId, memId, New VelneZa.User.Model(-99, ""), New Date))

                saveAddFld = True
            End If
        Next

        Dim outMap As Dictionary(Of Integer, ServerResponse) = Nothing
        Dim Ok As Boolean = False

        If saveAddFld AndAlso pm.GetResponse(outMap) Then
            Ok = True
            Dim errTxt As String = ""
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is AddFldTabCol Then
                    Dim addFldCl As AddFldTabCol = CType(ctrl, AddFldTabCol)
                    If outMap.ContainsKey(Int32.Parse(addFldCl.Name)) Then
                        ' A retId of -8465 counts as a failure: the header goes into the message,
                        ' and that field is dropped from the returned data.
                        If outMap(Int32.Parse(addFldCl.Name)).retId = -8465 Then
                            Ok = False
                            errTxt += "'" & addFldCl.Header & "',"
                            addFldData.RemoveByFldId(CLng(addFldCl.Name))
                        End If
                    End If
                End If
            Next

            ' Trim drops the trailing comma, giving for example "'Size','Color'".
            errTxt = "No permission for following fields: " + errTxt.Trim(","c)
            If Not Ok Then
                MsgBox(errTxt)
            End If

        End If
        outAddFldData = addFldData
        Return Ok
    End Function

    Public ReadOnly Property SomethingChanged() As Boolean
        Get
            Dim changed As Boolean = False
            ' Scans every column without stopping early. The result is True if any column is
            ' changed.
            For Each ctrl As Control In Me.Controls
                If (TypeOf ctrl Is AddFldTabCol) AndAlso CType(ctrl, AddFldTabCol).IsChanged Then
                    changed = True
                End If
            Next
            Return changed
        End Get
    End Property

    ''' <summary>
    ''' Pushes the same flag to every column, for example to mark all as saved.
    ''' </summary>
    Public Sub SetChanged(inChanged As Boolean)
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is AddFldTabCol Then
                CType(ctrl, AddFldTabCol).SetChanged(inChanged)
            End If
        Next
    End Sub

    Public Sub Clear()
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is AddFldTabCol Then
                CType(ctrl, AddFldTabCol).Clear()
            End If
        Next
    End Sub
End Class
End Namespace
