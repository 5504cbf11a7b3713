' Converts between synonyms and a plain ASCII line format: a header line " 0 " followed by
' five-line records holding a visibility flag, the expression, a foreground number, a background
' number and a bold flag. Export writes one record per non-regex synonym. Import parses the
' records back and groups synonyms with equal bold and colour values into SynonymGroup objects
' kept in m_synGrps, then attaches every group to a schema at the end. Malformed input goes
' through InvalidData, which lets the user either continue or abort.
Namespace SIP.TextHighlighting
    Public Class INAVAS
        Protected m_fileName As String
        ''' <summary>
        ''' Groups built by the latest Import, one for each distinct combination of bold, foreground
        ''' and background; the list is rebuilt on every call.
        ''' </summary>
        Protected m_synGrps As List(Of SynonymGroup)


#Region "Construct"
        '----------------------------------------------------------------------------------------
        Public Sub New(ByVal FileName As String)
            MyBase.New()
            m_fileName = FileName
        End Sub

#End Region

#Region "Export"

        '----------------------------------------------------------------------------------------
        Public Sub Export(ByVal syns() As Synonym)
            Using writer As New IO.StreamWriter(m_fileName, False, System.Text.Encoding.ASCII)
                writer.WriteLine(" 0 ")
                For Each s As Synonym In syns
                    ' Regular-expression synonyms are left out, so exporting and then importing
                    ' returns only plain expressions.
                    If s.ExpressionIsRegEx Then Continue For
                    ' A synonym is written as visible only when its group is visible too; for
                    ' example, a visible synonym in a hidden group is written as "0".
                    writer.WriteLine(GetBoolString(s.Visible And s.Group.Visible))
                    writer.WriteLine(s.Expression)
                    ' Colour numbers are padded with spaces, and IsColor trims them again on
                    ' import.
                    writer.WriteLine(" " & s.Style.ForeColor.InavAsColorNumber.ToString() & " ")
                    writer.WriteLine(" " & s.Style.BackColor.InavAsColorNumber.ToString() & " ")
                    writer.WriteLine(GetBoolString(s.Style.Bold))
                Next
                writer.Flush()
                writer.Close()
            End Using
        End Sub

#End Region

#Region "Import"

        '----------------------------------------------------------------------------------------
        Public Sub Import(ByVal schema As Schema)
            m_synGrps = New List(Of SynonymGroup)
            Dim lines(4) As String
            Using reader As New IO.StreamReader(m_fileName, System.Text.Encoding.ASCII)
                Dim line As String = reader.ReadLine()
                ' A wrong header only prompts the user; if they continue, the rest of the file is
                ' read as records.
                If line <> " 0 " Then InvalidData()
                Do
                    Dim validRead As Boolean = False
                    ' Collects one five-line record; if the stream ends first, validRead stays
                    ' False and the partial record is dropped without a prompt.
                    For i As Integer = 0 To 4
                        If reader.EndOfStream Then Exit For
                        lines(i) = reader.ReadLine
                        If i = 4 Then validRead = True
                    Next

                    If validRead Then
                        Dim textColor, backColor As Integer
                        Dim bold, visible As Boolean
                        textColor = 0
                        backColor = 16777215
                        Dim syn As Synonym
                        Dim synGrp As SynonymGroup
                        Dim expression As String = lines(1)
                        ' All four fields must parse before anything is created; a record with,
                        ' for example, visibility "2" or a colour above 16777215 goes to
                        ' InvalidData and is skipped if the user continues.
                        If IsBool(lines(0), visible) _
                            AndAlso IsBool(lines(4), bold) _
                            AndAlso IsColor(lines(2), textColor) _
                            AndAlso IsColor(lines(3), backColor) Then
                            ' Synonyms with the same bold and colour values share one group; two
                            ' records that both read bold 1, 0, 255 produce a single group named
                            ' after the first of the two expressions.
                            synGrp = GetSynGrp(bold, textColor, backColor, m_synGrps)
                            If synGrp Is Nothing Then
                                synGrp = New SynonymGroup(Nothing, expression)
                                synGrp.Style.Bold = bold
                                synGrp.Style.ForeColor.InavAsColorNumber = textColor
                                synGrp.Style.BackColor.InavAsColorNumber = backColor
                                m_synGrps.Add(synGrp)
                            End If
                            syn = New Synonym(synGrp, expression, False)
                            syn.Visible = visible
                        Else
                            InvalidData()
                        End If
                    End If
                Loop While Not reader.EndOfStream
                reader.Close()
            End Using
            ' Groups are created without a schema and attached only here, after the whole file has
            ' been parsed; a Nothing argument falls back to the default schema.
            If schema Is Nothing Then schema = schema.Default
            For Each sg As SynonymGroup In m_synGrps
                sg.Schema = schema
            Next
        End Sub

        '----------------------------------------------------------------------------------------
        Protected Function GetSynGrp(ByVal bold As Boolean, ByVal textColor As Integer, _
                        ByVal backColor As Integer, ByVal list As List(Of SynonymGroup)) As SynonymGroup
            For Each sg As SynonymGroup In list
                If sg.Style.Bold = bold AndAlso
                            sg.Style.ForeColor.InavAsColorNumber = textColor AndAlso
                            sg.Style.BackColor.InavAsColorNumber = backColor Then
                    Return sg
                End If
            Next
            Return Nothing
        End Function

        '----------------------------------------------------------------------------------------
        Protected Function GetBoolString(ByVal b As Boolean) As String
            If b Then
                Return "1"
            Else
                Return "0"
            End If
        End Function

        '----------------------------------------------------------------------------------------
        Protected Function IsBool(ByVal b As String, ByRef boolVal As Boolean) As Boolean
            ' Accepts only "1" or "0" after trimming, and writes boolVal only on success.
            b = b.Trim()
            If b = "1" OrElse b = "0" Then
                boolVal = b = "1"
                Return True
            Else
                Return False
            End If
        End Function

        '----------------------------------------------------------------------------------------
        Protected Function IsColor(ByVal color As String, ByRef colNr As Long) As Boolean
            color = color.Trim()
            If Long.TryParse(color, colNr) Then
                ' Limits values to 0 through 16777215, the largest number that fits in 24 bits.
                If colNr < 0 OrElse colNr > 16777215 Then Return False
                Return True
            Else
                Return False
            End If
        End Function

        '----------------------------------------------------------------------------------------
        Protected Sub InvalidData()
            ' Shows the localized message with %1 replaced by the file name; Yes returns so the
            ' caller carries on, and No throws, which ends the import.
            If MsgBox(LngSelect.LocalisationDb.GetLng(2435).Replace("%1", m_fileName), MsgBoxStyle.YesNo, _
                    "Import") = MsgBoxResult.No Then
                Throw New Exception("Invalid data in File " & m_fileName)
            End If
        End Sub
#End Region
    End Class
End Namespace
