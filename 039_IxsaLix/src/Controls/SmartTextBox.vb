' Offers drop-down candidates from ItemList: entries whose Text starts with the typed fragment,
' ignoring case, in list order and capped at 20. The lookup runs on the base class's worker
' thread, so if ItemList is Nothing the exception is reported there and no list appears.
Imports IxsaLix.Controls

Namespace Controls
Public Class SmartTextBox
    Inherits BaseSmartTextBox


    Public ItemList As List(Of ItemTemplate)

    Protected Overrides Function GetDropDownItems(ByVal inText As String) As BaseSmartTextBox.ItemTemplate()
        Return GetMatchItems(inText)
    End Function

    ''' <summary>
    ''' s1 is the candidate text and s2 the typed fragment; override to change how they are matched.
    ''' </summary>
    Protected Overridable Function CompareStrings(ByRef s1 As String, ByRef s2 As String) As Boolean
        If s1.StartsWith(s2, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        Return False
    End Function

    Private Function GetMatchItems(ByVal inText As String) As ItemTemplate()
        Dim retList As New List(Of ItemTemplate)
        Dim cnt As Integer = 0

        For Each t As ItemTemplate In ItemList
            If CompareStrings(t.Text, inText) Then
                retList.Add(t)
                cnt += 1
                ' Stops after 20 matches, so later entries in ItemList are never offered.
                If cnt >= 20 Then
                    Exit For
                End If
            End If
        Next

        Return retList.ToArray
    End Function


End Class
End Namespace
