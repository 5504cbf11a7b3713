' Supplies drop-down items by filtering ItemList for entries whose Text starts with the typed
' token, ignoring case, in list order, up to 20 of them. GetDropDownItems runs on the base class's
' worker thread, so ItemList is read there. A Nothing ItemList throws, and the error is reported
' there.
Namespace Controls
''' <summary>
''' SmartTextBox with a list of matching items
''' </summary>
''' <remarks>
''' Preferably Use BaseSmartTextBox for Inheritance
''' </remarks>
Public Class SmartTextBox
    Inherits BaseSmartTextBox

    Public ItemList As List(Of ItemTemplate)


#Region "Basic-Funktions"
    Protected Overrides Function GetDropDownItems(ByVal inText As String) As ItemTemplate()
        Return GetMatchItems(inText)
    End Function

    ''' <summary>
    ''' Ordinal, case-insensitive prefix test: "Banana" matches "ba".
    ''' </summary>
    Protected Overridable Function CompareStrings(ByRef s1 As String, ByRef s2 As String) As Boolean
        If (s1.StartsWith(s2, System.StringComparison.OrdinalIgnoreCase)) Then
            Return True
        End If

        Return False
    End Function


#End Region

#Region "DropDown List Items"

    Private Function GetMatchItems(ByVal inText As String) As ItemTemplate()
        Dim matchList As New List(Of ItemTemplate)

        Dim limit As Integer = 0

        For Each key In ItemList

            Dim compare As Boolean = CompareStrings(key.Text, inText)

            If compare Then
                matchList.Add(key)

                limit += 1

                If limit >= 20 Then Exit For
            End If
        Next

        Return matchList.ToArray
    End Function

#End Region

End Class
End Namespace
