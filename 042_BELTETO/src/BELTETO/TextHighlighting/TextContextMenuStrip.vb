' Context menu for a ShRtfBox that is rebuilt on construction and again each time it opens, from
' state the caller sets beforehand through SetSelectedWord, SetSelectedText and
' SetSelectedSynonyms. It lists the synonyms under the selection, then ways to add the selection
' as a synonym, an entry that enables highlighting when it is off, and schema editing. The schema
' comes from the box, or is Schema.Default when the menu was built without one. Exceptions while
' building are passed to ErrorReporting rather than thrown.
Imports System.ComponentModel
Imports LngSelect
Imports System.Windows.Forms

Namespace BELTETO.TextHighlighting
Public Class TextContextMenuStrip
    Inherits ContextMenuStrip

    Protected m_shRtfBox As ShRtfBox
    Protected m_selectedWord As String
    Protected m_selectedText As String
    ''' <summary>
    ''' Starts as an empty array so CreateMenu can loop before any synonyms are set.
    ''' </summary>
    Protected m_selectedSynonyms() As Synonym = New Synonym() {}

    Public Sub New(ByVal rtfBox As ShRtfBox)
        m_shRtfBox = rtfBox
        CreateMenu()
    End Sub

    Public Sub New()
        CreateMenu()
    End Sub

    ''' <summary>
    ''' Rebuilding on each opening makes selection changes since the last opening show up.
    ''' </summary>
    Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnOpening(e)
        CreateMenu()
    End Sub

    Public Sub SetSelectedWord(ByVal selectedWord As String)
        m_selectedWord = selectedWord
    End Sub

    Public Sub SetSelectedText(ByVal selectedText As String)
        m_selectedText = selectedText
    End Sub

    Public Sub SetSelectedSynonyms(ByVal syn() As Synonym)
        m_selectedSynonyms = syn
    End Sub


    Public Sub CreateMenu()
        Try
            Items.Clear()
            Dim schema As Schema = GetSchema()
            For Each syn As Synonym In m_selectedSynonyms
                Items.Add(New SynonymMenuItem(syn))
            Next
            ' A separator follows the synonym entries only when there are any.
            If m_selectedSynonyms.Length > 0 Then
                Items.Add("-")
            End If
            ' Offered only for non-empty selections shorter than 150 characters.
            If Not String.IsNullOrEmpty(m_selectedText) AndAlso m_selectedText.Length < 150 Then
                ' Wildcard variants follow how the selection sits in the word. In household with
                ' house selected, house* and *house* are offered. If the selection is the whole
                ' word, the plain form, the prefix form, the suffix form and *house* are all
                ' added.
                If m_selectedText = m_selectedWord Then
                    Items.Add(New AddSynonymToGrpItem(schema, m_selectedText.Trim))
                End If
                If m_selectedWord.StartsWith(m_selectedText) Then
                    Items.Add(New AddSynonymToGrpItem(schema, m_selectedText.Trim & "*"))
                End If
                If m_selectedWord.EndsWith(m_selectedText) Then
                    Items.Add(New AddSynonymToGrpItem(schema, "*" & m_selectedText.Trim))
                End If
                Items.Add(New AddSynonymToGrpItem(schema, "*" & m_selectedText.Trim & "*"))
                Items.Add("-")
            End If


            If m_shRtfBox IsNot Nothing AndAlso Not m_shRtfBox.HighlightingEnabled Then
                Items.Add(New EnableHighlightingMenuItem(m_shRtfBox))
            End If
            Items.Add(New EditSchemaMenuItem(schema))
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Without a ShRtfBox, the shared default schema is used.
    ''' </summary>
    Protected Function GetSchema() As Schema
        If m_shRtfBox Is Nothing Then
            Return Schema.Default
        Else
            Return m_shRtfBox.GetCurrentSchema
        End If
    End Function

    Protected Sub EditSchema()
        Dim s As Schema = GetSchema()
        If s IsNot Nothing Then
            s.ShowDialog(False)
        End If
    End Sub

    ''' <summary>
    ''' These four build the same expression patterns as the add-synonym entries in CreateMenu.
    ''' </summary>
    Protected Sub AddSynonym1()
        AddSynonym(m_selectedText.Trim)
    End Sub
    Protected Sub AddSynonym2()
        AddSynonym(m_selectedText.Trim & "*")
    End Sub
    Protected Sub AddSynonym3()
        AddSynonym("*" & m_selectedText.Trim)
    End Sub
    Protected Sub AddSynonym4()
        AddSynonym("*" & m_selectedText.Trim & "*")
    End Sub

    ''' <summary>
    ''' Creates a new group named after the trimmed selection and places a synonym with the given
    ''' expression in it.
    ''' </summary>
    Protected Sub AddSynonym(ByVal synonymText As String)
        Dim schema As Schema = GetSchema()

        Dim group As New SynonymGroup(schema, m_selectedText.Trim())
        Dim syn As New Synonym(group, synonymText, False)
        syn.Expression = synonymText
    End Sub
End Class
End Namespace
