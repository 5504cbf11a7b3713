Imports System.Text.RegularExpressions

''' <summary>
''' Splits a list of patent numbers, as typed into PatNoSelectForm, into country, number and kind.
''' Entries are separated by line breaks, commas, semicolons or blanks; each reads like
''' "EP1120001B1" (country letters, number, optional kind). Entries of another form are skipped.
''' </summary>
Public Class PatentNumberParser

    Public Structure typePatNo
        Dim cc As String
        Dim docNo As String
        Dim kd As String
    End Structure

    Private Shared ReadOnly PatNo As New Regex("^([A-Za-z]{2})(\d+)([A-Za-z]\d?)?$")

    ''' <summary>The entries of text as typePatNo, in their order; country and kind upper case.</summary>
    Public Shared Function GetPatNoList(ByVal text As String) As ArrayList
        Dim lst As New ArrayList
        For Each entry As String In text.Split(New Char() {","c, ";"c, " "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim m As Match = PatNo.Match(entry.Trim)
            If m.Success Then
                Dim p As New typePatNo
                p.cc = m.Groups(1).Value.ToUpper
                p.docNo = m.Groups(2).Value
                p.kd = m.Groups(3).Value.ToUpper
                lst.Add(p)
            End If
        Next
        Return lst
    End Function

End Class
