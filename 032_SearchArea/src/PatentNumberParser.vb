Imports System.Text.RegularExpressions

''' <summary>
''' Splits typed patent numbers into country, number and kind, e.g. "EP1120001B1", "EP 1120001 B1"
''' or "US-6500001". Entries are separated by line breaks, commas or semicolons; the number may
''' hold the wildcards ? and *. Entries of another form are skipped.
''' </summary>
Public Class PatentNumberParser

    Public Structure TypePatNo
        Dim cc As String
        Dim docNo As String
        Dim kd As String
    End Structure

    Private Shared ReadOnly PatNo As New Regex("^([A-Za-z]{2})[\s\-/]*([0-9?*][0-9?*/\-]*?)[\s\-]*([A-Za-z][0-9]?)?$")

    ''' <summary>The entries of text in their order; country and kind upper case.</summary>
    Public Shared Function GetPatNoList(ByVal text As String) As List(Of TypePatNo)
        Dim lst As New List(Of TypePatNo)
        If text Is Nothing Then Return lst
        For Each entry As String In text.Split(New Char() {","c, ";"c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim m As Match = PatNo.Match(entry.Trim)
            If m.Success Then
                Dim p As New TypePatNo
                p.cc = m.Groups(1).Value.ToUpper
                p.docNo = m.Groups(2).Value.Replace("/", "").Replace("-", "")
                p.kd = m.Groups(3).Value.ToUpper
                lst.Add(p)
            End If
        Next
        Return lst
    End Function

End Class
