' Keeps composite primary-key tuples as a tree: each level maps one key value to a nested
' collection for the remaining values, so a lookup walks one level per value. The first value
' added to a level fixes whether that level uses Int64 keys or lowercased, trimmed string keys.
' RecordSet fills it with the keys already in a table and checks it before inserting rows.
Namespace Data
    Partial Public Class Database
        Public Class PrimaryKeyCollection
            Private meLongKeyList As New Dictionary(Of Int64, PrimaryKeyCollection)
            Private meOtherKeyList As New Dictionary(Of String, PrimaryKeyCollection)
            ''' <summary>
            ''' -1 until the first Add; 1 means Int64 keys and 2 means string keys.
            ''' </summary>
            Private meKeyType As Integer = -1

            Public Sub Add(ByRef inVal As Object())
                If inVal.Length > 0 Then
                    SetCollectionType(inVal(0))
                    AddValues(inVal)
                End If
            End Sub
            ''' <summary>
            ''' The key type is kept, so a cleared level goes on converting keys the way it did
            ''' before.
            ''' </summary>
            Public Sub Clear()
                meLongKeyList.Clear()
                meOtherKeyList.Clear()
            End Sub
            ''' <summary>
            ''' Follows one level per value and stops at the first missing one. After Add({1, "A"}),
            ''' ContainsKeys({1, "a"}) is True because strings compare lowercased, ContainsKeys({1})
            ''' is True as a prefix, and an empty array gives True.
            ''' </summary>
            Public Function ContainsKeys(ByVal inVal As Object()) As Boolean
                Dim subLst As PrimaryKeyCollection = Me

                ContainsKeys = True
                For i = 0 To inVal.Length - 1
                    If subLst.ContainsKey(inVal(i)) Then
                        subLst = subLst.GetSubList(inVal(i))
                    Else
                        ContainsKeys = False
                        Exit For
                    End If
                Next
            End Function
            ''' <summary>
            ''' A level with no type yet uses the string branch.
            ''' </summary>
            Public Function ContainsKey(ByVal inVal As Object) As Boolean
                If meKeyType = 1 Then
                    Return meLongKeyList.ContainsKey(Convert.ToInt64(inVal))
                Else : Return meOtherKeyList.ContainsKey(inVal.ToString.ToLower.Trim)
                End If
            End Function
            Public Function GetSubList(ByVal inVal As Object) As PrimaryKeyCollection
                If meKeyType = 1 Then
                    Return meLongKeyList.Item(Convert.ToInt64(inVal))
                Else : Return meOtherKeyList.Item(inVal.ToString.ToLower.Trim)
                End If
            End Function

            ''' <summary>
            ''' Stores the first value at this level and hands the rest to the nested collection;
            ''' Add({1, "A"}) files 1 as an Int64 key here and "a" one level down.
            ''' </summary>
            Private Sub AddValues(ByRef inVal As Object())
                Dim subLst As PrimaryKeyCollection = Nothing
                Dim tmpVal As Object()

                If Me.ContainsKey(inVal(0)) Then
                    subLst = Me.GetSubList(inVal(0))
                Else
                    subLst = New PrimaryKeyCollection
                    If meKeyType = 1 Then
                        meLongKeyList.Add(Convert.ToInt64(inVal(0)), subLst)
                    Else
                        meOtherKeyList.Add(inVal(0).ToString.ToLower.Trim, subLst)
                    End If
                End If
                If inVal.Length > 1 Then
                    tmpVal = {}
                    Array.Resize(Of Object)(tmpVal, inVal.Length - 1)
                    For i = 1 To inVal.Length - 1
                        tmpVal(i - 1) = inVal(i)
                    Next
                    subLst.Add(tmpVal)
                End If
            End Sub
            ''' <summary>
            ''' Only integral values select Int64 keys; strings and fractional numbers select string keys.
            ''' </summary>
            Private Sub SetCollectionType(ByVal inVal As Object)
                If meKeyType = -1 Then
                    If TypeOf inVal Is Byte OrElse TypeOf inVal Is SByte OrElse TypeOf inVal Is Int16 OrElse TypeOf inVal Is UInt16 OrElse TypeOf inVal Is Int32 OrElse TypeOf inVal Is UInt32 OrElse TypeOf inVal Is Int64 OrElse TypeOf inVal Is UInt64 Then
                        meKeyType = 1
                    Else : meKeyType = 2
                    End If
                End If
            End Sub
        End Class
    End Class
End Namespace
