' Reads and writes highlighting schemas as XML. Export writes a Schema root and TryExport writes a
' SynonymGroups root; each holds one SynonymGroup element per group with its Synonym children,
' followed by a Styles element. While groups are written, every style is registered in m_styles
' under a generated name that the elements reference, and ExportStyles then writes those entries,
' so the style attributes act as keys into the closing Styles list. Import walks the XML in
' document order with one forward-only reader: it creates groups and synonyms as it meets them and
' fills registered styles in place when Style elements appear. The writer and reader are held in
' fields so the helper methods share them within one call.
Imports LngSelect
Imports System.Xml
Imports SIP.TextFormatting


Namespace SIP.TextHighlighting
        Public Class INAVHL
            Protected m_fileName As String
            ''' <summary>
            ''' Name-to-style table shared by the helpers during one export or import, and recreated
            ''' at the start of each.
            ''' </summary>
            Protected m_styles As Dictionary(Of String, FormatStyle)
            ''' <summary>
            ''' Writer shared by ExportSynGroup and ExportStyles during one export.
            ''' </summary>
            Protected exportWriter As XmlWriter
            ''' <summary>
            ''' Reader set by Import and used only during that call.
            ''' </summary>
            Protected importReader As XmlReader

        #Region "Construct"

            '----------------------------------------------------------------------------------------
            Public Sub New(ByVal FileName As String)
                MyBase.New()
                m_fileName = FileName
            End Sub
        #End Region

        #Region "Export"

            '----------------------------------------------------------------------------------------
            Public Sub Export(ByVal sch As BELTETO.TextHighlighting.Schema)
                m_styles = New Dictionary(Of String, FormatStyle)
                Using writer As New IO.FileStream(m_fileName, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                    ' OpenOrCreate does not truncate, so the length is reset to drop leftover
                    ' bytes from a longer earlier file.
                    writer.SetLength(0)
                    Dim settings As New XmlWriterSettings()
                    settings.Indent = True
                    settings.NewLineChars = ControlChars.NewLine
                    exportWriter = XmlWriter.Create(writer, settings)
                    exportWriter.WriteComment("Created by Invention Navigator")
                    exportWriter.WriteComment("Bitte bearbeiten Sie diese Datei nicht manuell, ausser Sie kennen sich aus.")
                    exportWriter.WriteComment("Please do not attempt to edit this file manually unless you know exactly what you are doing.")
                    exportWriter.WriteStartElement("Schema")
                    exportWriter.WriteAttributeString("name", sch.Name)
                    ' Styles are collected during this loop, so ExportStyles must run after it and
                    ' before the root element is closed.
                    For Each synGrp As SynonymGroup In sch.GetAllItems
                        ExportSynGroup(synGrp)
                    Next
                    ExportStyles()
                    exportWriter.WriteEndElement()
                    exportWriter.Flush()
                    exportWriter.Close()
                End Using
            End Sub

            '----------------------------------------------------------------------------------------
            Public Function TryExport(ByVal synonymGroups() As SynonymGroup) As Boolean
                Try
                    m_styles = New Dictionary(Of String, FormatStyle)
                    Using writer As New IO.FileStream(m_fileName, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                        writer.SetLength(0)
                        Dim settings As New XmlWriterSettings()
                        settings.Indent = True
                        settings.NewLineChars = ControlChars.NewLine
                        exportWriter = XmlWriter.Create(writer, settings)
                        ' Same layout as Export, but with a SynonymGroups root, no schema name and
                        ' no header comments.
                        exportWriter.WriteStartElement("SynonymGroups")
                        For Each synGrp As SynonymGroup In synonymGroups
                            ExportSynGroup(synGrp)
                        Next
                        ExportStyles()
                        exportWriter.WriteEndElement()
                        exportWriter.Flush()
                        exportWriter.Close()
                    End Using
                    Return True
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    Return False
                End Try
            End Function

            '----------------------------------------------------------------------------------------
            Protected Sub ExportSynGroup(ByVal synGrp As SynonymGroup)
                exportWriter.WriteStartElement("SynonymGroup")
                exportWriter.WriteAttributeString("name", synGrp.Name)
                ' Each call registers a new name, so the group's style gets its own Style entry
                ' even when an equal style was seen before.
                exportWriter.WriteAttributeString("style", GetStyleName(synGrp.Style))
                exportWriter.WriteAttributeString("visible", GetBoolstr(synGrp.Visible))
                ' On import, fromSearch decides whether a SynonymGroupS or a plain SynonymGroup is
                ' created.
                exportWriter.WriteAttributeString("fromSearch", GetBoolstr(synGrp.IsFromSearch))
                For Each syn As Synonym In synGrp.GetAllItems()
                    exportWriter.WriteStartElement("Synonym")
                    exportWriter.WriteAttributeString("expression", syn.Expression)
                    exportWriter.WriteAttributeString("caseSensitive", GetBoolstr(syn.CaseSensitive))
                    exportWriter.WriteAttributeString("isRegex", GetBoolstr(syn.ExpressionIsRegEx))
                    exportWriter.WriteAttributeString("visible", GetBoolstr(syn.Visible))
                    exportWriter.WriteAttributeString("priority", syn.Priority.ToString())
                    exportWriter.WriteAttributeString("fromSearch", GetBoolstr(syn.IsFromSearch))
                    exportWriter.WriteAttributeString("markWholeWord", GetBoolstr(syn.MarkWholeWord))
                    ' Only own-style synonyms carry a style attribute, and on import its presence
                    ' alone selects SynonymOwnStyle.
                    If TypeOf syn Is SynonymOwnStyle Then exportWriter.WriteAttributeString("style", GetStyleName(syn.Style))
                    exportWriter.WriteEndElement()
                Next
                exportWriter.WriteEndElement()
            End Sub

            '----------------------------------------------------------------------------------------
            Protected Sub ExportStyles()
                exportWriter.WriteStartElement("Styles")
                Dim style As FormatStyle
                Dim name As String
                ' Writes entries in the order they were added, for example style0 for the first
                ' group, then style1 for the next group or own-style synonym.
                For Each kv As KeyValuePair(Of String, FormatStyle) In m_styles
                    name = kv.Key
                    style = kv.Value

                    exportWriter.WriteStartElement("Style")
                    exportWriter.WriteAttributeString("name", name)
                    exportWriter.WriteAttributeString("bold", GetBoolstr(style.Bold))
                    exportWriter.WriteAttributeString("italic", GetBoolstr(style.Italic))
                    exportWriter.WriteAttributeString("underlined", GetBoolstr(style.Underlined))
                    exportWriter.WriteAttributeString("strikeout", GetBoolstr(style.StrikeOut))
                    exportWriter.WriteAttributeString("foreColor", style.ForeColor.ColorCode)
                    exportWriter.WriteAttributeString("backColor", style.BackColor.ColorCode)
                    exportWriter.WriteEndElement()
                Next
                exportWriter.WriteEndElement()
            End Sub

            '----------------------------------------------------------------------------------------
            Protected Function GetStyleName(ByVal style As FormatStyle) As String
                ' Names come from the current count, giving style0, style1, style2 in registration
                ' order; within one export the count only grows, so no name repeats.
                Dim name As String = "style" & m_styles.Count.ToString()
                m_styles.Add(name, style)
                Return name
            End Function
        #End Region

        #Region "Import"


            '----------------------------------------------------------------------------------------
            Protected Function GetBoolval(ByVal boolstr As String) As Boolean
                ' Only the exact string "1" is true; "0", any other text and a missing attribute
                ' (Nothing) all give False.
                If boolstr = "1" Then Return True Else Return False
            End Function

            '----------------------------------------------------------------------------------------
            Protected Function GetBoolstr(ByVal boolval As Boolean) As String
                If boolval Then Return "1" Else Return "0"
            End Function

            '----------------------------------------------------------------------------------------
            Protected Function IsBool(ByVal b As String, ByRef boolVal As Boolean) As Boolean
                ' Trims the text, accepts only "1" or "0", and leaves boolVal unchanged otherwise.
                b = b.Trim()
                If b = "1" OrElse b = "0" Then
                    boolVal = b = "1"
                    Return True
                Else
                    Return False
                End If
            End Function

            '----------------------------------------------------------------------------------------
            Public Sub Import(ByVal sch As BELTETO.TextHighlighting.Schema)
                ' Maps each group's or own-style synonym's style name to its FormatStyle, which later Style
                ' elements fill in place. A Style element therefore only takes effect after the
                ' group that names it, and unknown names are skipped. A repeated or missing group
                ' style name makes Add throw.
                m_styles = New Dictionary(Of String, FormatStyle)

                ' Opens the file read-only, so it must already exist.
                Using reader As New IO.FileStream(m_fileName, IO.FileMode.Open, IO.FileAccess.Read)

                    ' Create the XmlReader object.
                    importReader = XmlReader.Create(reader)

                    ' Read the "Schema" element.
                    importReader.MoveToContent()
                    ' MoveToContent moves to the root element; only a Schema root supplies a name,
                    ' while a SynonymGroups root from TryExport leaves the schema name unchanged
                    ' and is still read.
                    If importReader.Name = "Schema" Then sch.Name = importReader.GetAttribute("name")
                    ' AutoSave is off while groups and synonyms are added, and is switched back on
                    ' after the last node.
                    sch.AutoSave = False

                    ' Most recent group; each Synonym element is attached to it.
                    Dim synGrp As SynonymGroup = Nothing

                    While importReader.Read

                        ' The reader also visits end tags, which carry the same element name; the
                        ' HasAttributes test stops a closing SynonymGroup or Synonym tag from
                        ' being handled again.
                        If importReader.Name = "SynonymGroup" AndAlso importReader.HasAttributes Then
                            If GetBoolval(importReader.GetAttribute("fromSearch")) Then
                                synGrp = New SynonymGroupS(sch, importReader.GetAttribute("name"))
                            Else
                                synGrp = New SynonymGroup(sch, importReader.GetAttribute("name"))
                            End If
                            synGrp.Visible = GetBoolval(importReader.GetAttribute("visible"))
                            m_styles.Add(importReader.GetAttribute("style"), synGrp.Style)
                        End If
                        ' A Synonym that comes before any SynonymGroup is ignored because synGrp
                        ' is still Nothing.
                        If importReader.Name = "Synonym" AndAlso importReader.HasAttributes And synGrp IsNot Nothing Then
                            Dim syn As Synonym
                            Dim synStyle As String = importReader.GetAttribute("style")
                            ' A style attribute selects SynonymOwnStyle whatever fromSearch says,
                            ' and registers that synonym's own style for the Styles section.
                            If synStyle IsNot Nothing Then
                                syn = New SynonymOwnStyle(synGrp, importReader.GetAttribute("expression"), GetBoolval(importReader.GetAttribute("isRegex")))
                                m_styles.Add(synStyle, syn.Style)
                            ElseIf GetBoolval(importReader.GetAttribute("fromSearch")) Then
                                syn = New SynonymS(synGrp, importReader.GetAttribute("expression"), GetBoolval(importReader.GetAttribute("isRegex")))
                            Else
                                syn = New Synonym(synGrp, importReader.GetAttribute("expression"), GetBoolval(importReader.GetAttribute("isRegex")))
                            End If
                            ' Missing flags read as False through GetBoolval, so a synonym without
                            ' caseSensitive gets CaseSensitive False.
                            syn.CaseSensitive = GetBoolval(importReader.GetAttribute("caseSensitive"))
                            syn.Visible = GetBoolval(importReader.GetAttribute("visible"))
                            syn.MarkWholeWord = GetBoolval(importReader.GetAttribute("markWholeWord"))
                            Dim prio As String = importReader.GetAttribute("priority")
                            ' TryParse leaves Priority at 0 when the attribute is missing or not a
                            ' number.
                            Integer.TryParse(prio, syn.Priority)
                        End If
                        If importReader.Name = "Style" AndAlso importReader.HasAttributes Then
                            Dim name As String = importReader.GetAttribute("name")
                            ' Only names registered by an earlier group or synonym are applied;
                            ' the style object is changed in place, so its owner sees the new
                            ' values without a further assignment.
                            If m_styles.ContainsKey(name) Then
                                Dim style As FormatStyle = m_styles(name)
                                style.Bold = GetBoolval(importReader.GetAttribute("bold"))
                                style.Italic = GetBoolval(importReader.GetAttribute("italic"))
                                style.Underlined = GetBoolval(importReader.GetAttribute("underlined"))
                                style.StrikeOut = GetBoolval(importReader.GetAttribute("strikeout"))
                                style.ForeColor.ColorCode = importReader.GetAttribute("foreColor")
                                style.BackColor.ColorCode = importReader.GetAttribute("backColor")
                            End If
                        End If

                    End While
                    sch.AutoSave = True
                End Using
            End Sub

            ''' <summary>
            ''' Imports into a separate schema named temp and returns the groups created in it, so
            ''' an existing schema is not touched.
            ''' </summary>
            Public Function Import() As SynonymGroup()
                Dim tempSchema As New BELTETO.TextHighlighting.Schema
                tempSchema.Name = "temp"
                Import(tempSchema)
                Return tempSchema.GetAllItems
            End Function

#End Region

#Region "Helper"
            '----------------------------------------------------------------------------------------
            Protected Function IsColor(ByVal color As String, ByRef colNr As Long) As Boolean
                ' Accepts a trimmed integer from 0 to 16777215, the 24-bit maximum; for example, "
                ' 255 " gives 255 and True, while "-1" gives False.
                color = color.Trim()
                If Long.TryParse(color, colNr) Then
                    If colNr < 0 OrElse colNr > 16777215 Then Return False
                    Return True
                Else
                    Return False
                End If
            End Function

            '----------------------------------------------------------------------------------------
            Protected Sub InvalidData()
                ' Shows the localized message with %1 replaced by the file name; Yes returns to
                ' the caller, and No throws.
                If MsgBox(LngSelect.LocalisationDb.GetLng(2435).Replace("%1", m_fileName), MsgBoxStyle.YesNo, _
                        "Import") = MsgBoxResult.No Then
                    Throw New Exception("Invalid data in File " & m_fileName)
                End If
            End Sub
#End Region
        End Class
    End Namespace
