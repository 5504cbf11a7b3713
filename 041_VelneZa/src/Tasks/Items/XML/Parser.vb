' Turns XML responses, read through a Manager, into task-item objects. Each function selects a
' named table with SetTable, walks its rows with Next and reads columns by name. The user
' task-item parsers read the comment table before the item table so they can attach comments to
' items. They resolve status ids through TaskStatusManager, so its InitOnLogin must have run first
' or the lookup meets a Nothing dictionary. ParseSetUserTaskItemStat reports failure through
' RelationResult whenever the response carries an error table.
Imports Common.Data.XML

Namespace Tasks.Items.XML
''' <summary>
''' Represents a class for parsing Task-Item-XMLs
''' </summary>
''' <remarks></remarks>
Public Class Parser

    ''' <summary>
    ''' Result of ParseSetUserTaskItemStat. success is False whenever an error table exists, but
    ''' code and msg are filled only if that table has a row, so a failure can come with code 0 and
    ''' msg Nothing.
    ''' </summary>
    Public Class RelationResult
        Public success As Boolean
        Public code As Long
        Public msg As String
    End Class

    ''' <summary>
    ''' Parses a list of Project-Ids and its current item status-count
    ''' </summary>
    ''' <param name="xml">xml source string</param>
    ''' <returns>list of Project-Ids and its current item status-count</returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserTaskItemsOverview(xml As String) As List(Of TaskProjectStatus)
        Dim objects As New List(Of TaskProjectStatus)
        Dim x As New Manager(xml)
        x.SetTable("TaskItemOverview")
        While x.Next
            ' One entry per row, in row order. The constructor takes taskid, prjid, statid and cnt
            ' in that order, so swapping arguments here would silently mix up the ids.
            objects.Add(New TaskProjectStatus( x.ValNum("taskid"), x.ValNum("prjid"), x.ValNum("statid"), x.ValNum("cnt")))

        End While

        Return objects
    End Function

    Public Shared Function ParseTaskItems(ByVal inxml As Manager) As List(Of Model)

        Throw New Exception("robin to do")

    End Function

    Public Shared Function ParseUsrTaskItems(ByVal x As Manager) As List(Of Model)
        'get all comments
        Dim dictComments As New Dictionary(Of Long, List(Of Model.Comment))
        ' Comments are grouped by docid first so that each item row below finds its comments with
        ' a single lookup. The first row for a docid creates its list.
        If x.SetTable("SourceTaskPatentComments") Then
            While x.Next()
                If dictComments.ContainsKey(x.ValNum("docid")) Then
                    dictComments(x.ValNum("docid")).Add(New Model.Comment(x.ValStr("cmt"), x.ValStr("srcTaskNme"), x.ValStr("usrnme")))
                Else
                    dictComments.Add(x.ValNum("docid"), New List(Of Model.Comment))
                    dictComments(x.ValNum("docid")).Add(New Model.Comment(x.ValStr("cmt"), x.ValStr("srcTaskNme"), x.ValStr("usrnme")))
                End If
            End While
        End If

        Dim resultlist As New List(Of Model)
        If x.SetTable("InpUsrTaskItems") Then
            While x.Next()
                Dim item As New Model
                item.TaskId = x.ValNum("taskid")
                ' CInt narrows the Long docid to Integer, so a docid outside the Int32 range
                ' throws an OverflowException. The lookup below widens it back to the Long
                ' dictionary key.
                item.DocId = CInt(x.ValNum("docid"))
                ' Only the user id is known here, so the User.Model carries an empty name.
                item.CreateStamp = New Evaluation.EditStamp(x.ValDate("crdte"), New User.Model(x.ValNum("crusr"), ""))
                item.LModStamp = New Evaluation.EditStamp(x.ValDate("lmod"), New User.Model(x.ValNum("lmodusr"), ""))
                item.StatCmt = x.ValStr("statcmt")
                ' Stat is Nothing when statid is not in the loaded status table.
                item.Stat = TaskStatusManager.GetTaskStatus(x.ValNum("statid"))

                If dictComments.ContainsKey(item.DocId) Then
                    ' Every item with the same docid gets that docid's full comment list.
                    For Each c In dictComments(item.DocId)
                        item.Comments.Add(c)
                    Next
                End If


                resultlist.Add(item)

            End While
        End If
        Return resultlist
    End Function

    Public Shared Function ParseUsrTaskItem(ByVal x As Manager) As Model
        Dim item As Model

        'get all comments
        Dim comments As New List(Of Model.Comment)
        ' Unlike ParseUsrTaskItems, comments are not filtered by docid here: every comment row
        ' goes to the single item.
        If x.SetTable("SourceTaskPatentComments") Then
            While x.Next()
                comments.Add(New Model.Comment(x.ValStr("cmt"), x.ValStr("srcTaskNme"), x.ValStr("usrnme")))
            End While
        End If

        If x.SetTable("InpUsrTaskItems") Then
            ' Only the first item row is read and further rows are ignored. A missing or empty
            ' table yields Nothing.
            If (x.Next()) Then
                item = New Model
                item.TaskId = x.ValNum("taskid")
                item.DocId = CInt(x.ValNum("docid"))
                item.CreateStamp = New Evaluation.EditStamp(x.ValDate("crdte"), New User.Model(x.ValNum("crusr"), ""))
                item.LModStamp = New Evaluation.EditStamp(x.ValDate("lmod"), New User.Model(x.ValNum("lmodusr"), ""))
                item.StatCmt = x.ValStr("statcmt")
                item.Stat = TaskStatusManager.GetTaskStatus(x.ValNum("statid"))

                For Each c In comments
                    item.Comments.Add(c)
                Next

                Return item
            End If
        End If

        Return Nothing
    End Function


    Public Shared Function ParseTaskItemResult(xml As String) As List(Of TaskItemResult)
        Dim result As New List(Of TaskItemResult)
        Dim x As New Manager(xml)
        If x.SetTable("TaskItemResult") Then
            While x.Next()
                result.Add(New TaskItemResult(x.ValNum("taskid"), x.ValNum("statid")))
            End While
        End If

        Return result
    End Function

    Public Shared Function ParseSetUserTaskItemStat(xml As String) As RelationResult
        Dim result As New RelationResult
        ' success starts as True, and only the presence of an error table turns it False; the
        ' table's content is not checked for that.
        result.success = True
        Dim X As New Manager(xml)

        If X.SetTable("error") Then
            result.success = False
            If (X.Next()) Then
                result.code = X.ValNum("type")
                result.msg = X.ValStr("dsc")
            End If
        End If

        Return result
    End Function

End Class
End Namespace
