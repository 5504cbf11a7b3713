Imports System.Windows.Forms

''' <summary>
''' Shortens a control's text with "..." so that it fits the control, because the automatic
''' truncation of the standard controls fails.
''' </summary>
Public NotInheritable Class CTruncate
    Private Const Ellipsis As String = "..."

    ''' <param name="maxWidth">Width in pixels to fit the text into; -1 for the control's client width.</param>
    ''' <returns>The text itself when it fits or the control has no width yet, else its longest start plus "...".</returns>
    Public Shared Function TruncateText(ByVal ctrl As Control, ByVal text As String, ByVal maxWidth As Integer) As String
        If String.IsNullOrEmpty(text) Then Return text
        If maxWidth < 0 Then maxWidth = ctrl.ClientSize.Width - ctrl.Padding.Horizontal
        If maxWidth <= 0 OrElse TextRenderer.MeasureText(text, ctrl.Font).Width <= maxWidth Then Return text

        Dim n As Integer = text.Length - 1
        While n > 0 AndAlso TextRenderer.MeasureText(text.Substring(0, n) & Ellipsis, ctrl.Font).Width > maxWidth
            n -= 1
        End While
        Return text.Substring(0, n) & Ellipsis
    End Function
End Class
