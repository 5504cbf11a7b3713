Imports System.Drawing
Imports System.Windows.Forms
Imports BELTETO.TextHighlighting
Imports SIP.TextHighlighting
Imports SipTextSearch
Imports RTF = Common.Data.RTF

Public Class HighlightingTests
    Implements IClassFixture(Of UserAppDataFixture)

    ''' <summary>
    ''' The runs of the RTF that carry a background colour, read back by the program's RTF parser.
    ''' </summary>
    Private Shared Function Marked(ByVal rtfText As String) As List(Of KeyValuePair(Of String, Integer))
        ' Assigning RTF parses the text into Elements. Each RTF.Text run carries its highlight
        ' colour, and runs with a white background count as unmarked.
        Dim doc As New RTF.Document()
        doc.RTF = rtfText
        Return doc.Elements.Values.OfType(Of RTF.Text)() _
            .Where(Function(t) t.Highlight.ColorObject.ToArgb() <> Color.White.ToArgb()) _
            .Select(Function(t) New KeyValuePair(Of String, Integer)(t.Text.Trim(), t.Highlight.ColorObject.ToArgb())).ToList()
    End Function

    ''' <summary>
    ''' The group is created with the schema and is later used only through it, so constructing it
    ''' registers it there. Each term is added in the order given, and "car*" is a wildcard term.
    ''' </summary>
    Private Shared Function NewGroup(ByVal sch As Schema, ByVal name As String, ByVal back As Color, ParamArray terms As String()) As SynonymGroup
        Dim grp As New SynonymGroup(sch, name)
        grp.Style.BackColor = New SIP.TextFormatting.FormatColor(back)
        For Each t As String In terms
            grp.AddSynonym(t)
        Next
        Return grp
    End Function

    <Fact>
    Public Sub TwoSynonymGroupsMarkExactlyTheirWordsInTheirColours()
        Dim sch As New Schema
        NewGroup(sch, "vehicles", Color.Red, "car*", "boat")
        NewGroup(sch, "drinks", Color.Lime, "red wine")
        Dim text As New SearchFormattedText
        text.HlSchema = sch
        ' "car*" marks "car" and "Carpet" regardless of case, but not "scar", which does not start
        ' with car. The "red" before "car" stays unmarked because only the phrase "red wine" is a
        ' term.
        text.Text = "A red car, a Carpet, a scar and red" & vbCrLf & "wine on the boat."

        Dim runs = Marked(text.GetRtf())

        ' The phrase goes on over the line break, where the parser splits the run in two.
        Assert.Equal({"car", "Carpet", "red", "wine", "boat"}, runs.Select(Function(r) r.Key).ToArray())
        ' car, Carpet and boat are red. The two halves of the phrase split by the line break are
        ' lime.
        Assert.Equal({Color.Red.ToArgb(), Color.Red.ToArgb(), Color.Lime.ToArgb(), Color.Lime.ToArgb(), Color.Red.ToArgb()}, runs.Select(Function(r) r.Value).ToArray())
    End Sub

    <Fact>
    Public Sub TermsOfAQueryWithAndOrPhraseAreHighlightedUntilTheNextSearch()
        Dim parser As New QueryParsing
        Dim pos As Integer, msg As String = ""
        ' A valid query with AND, OR, NOT, a quoted phrase, parentheses and near(…, 5) returns
        ' True.
        Assert.True(parser.Parse("car* AND (""red wine"" OR boat) NOT near(bus, train, 5)", pos, msg))
        ' On failure, pos is the zero-based index of the error. Here it is 22, the ")" right after
        ' OR. In the next query it is 7, the opening quote that is never closed.
        Assert.False(parser.Parse("car AND (""red wine"" OR)", pos, msg))
        Assert.Equal(22, pos)
        Assert.False(parser.Parse("car OR ""red wine", pos, msg))
        Assert.Equal(7, pos)

        ' The search dialog hands on the terms of the query without its operators and quotes.
        Dim sch As New Schema
        ' The text holds "red" alone and "red wine", and only the phrase is marked. The expected
        ' list shows that the bare "*" term marks no word.
        sch.AddSynonymGroup({"car*", "red wine", "boat", "*"})
        Dim text As New SearchFormattedText
        text.HlSchema = sch
        text.Text = "The red car is no red wine boat."
        Assert.Equal({"car", "red wine", "boat"}, Marked(text.GetRtf()).Select(Function(r) r.Key).ToArray())
        ' The colour of the second run, "red wine", is kept to compare after the search groups are
        ' rebuilt.
        Dim wineColour As Integer = Marked(text.GetRtf())(1).Value

        ' Dropping the groups added from the search leaves nothing marked. A new search group for
        ' the same term then gets the same colour back.
        sch.RemoveSynonymsFromSearch()
        Assert.Empty(Marked(text.GetRtf()))
        sch.AddSynonymGroup({"red wine"})
        Assert.Equal(wineColour, Marked(text.GetRtf()).Single().Value)
    End Sub

    <Fact>
    Public Sub SchemaSavedAndLoadedAgainIsTheSame()
        ' A Guid in the name keeps parallel runs from sharing the file, and Finally deletes it.
        Dim file As String = Path.Combine(Path.GetTempPath(), "schema_" & Guid.NewGuid().ToString("N") & ".inavhl")
        Try
            Dim sch As New Schema With {.Name = "Mine"}
            Dim grp As SynonymGroup = NewGroup(sch, "vehicles", Color.Orange, "car*", "bo?t")
            grp.Style.Bold = True
            grp.Style.Italic = True
            ' grp(1) is the second synonym, "bo?t". Each of its fields is set here so that the
            ' round trip compares it.
            grp(1).ExpressionIsRegEx = True
            grp(1).CaseSensitive = True
            grp(1).Priority = 7
            grp(1).MarkWholeWord = False
            ' A hidden group and a search group, index 2, check that Visible and IsFromSearch
            ' survive saving.
            NewGroup(sch, "hidden", Color.Lime, "wine").Visible = False
            sch.AddSynonymGroup({"boat"})
            sch.Save(file, False)

            Dim back As Schema = Schema.Load(file)

            ' Describe flattens every name, flag, colour and synonym into one string, so any field
            ' lost in Save or Load shows up as a difference.
            Assert.Equal(Describe(sch), Describe(back))
            Assert.True(back(2).IsFromSearch)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub SynonymWithItsOwnStyleKeepsItWhenSavedAndLoaded()
        Dim file As String = Path.Combine(Path.GetTempPath(), "schema_" & Guid.NewGuid().ToString("N") & ".inavhl")
        Try
            Dim sch As New Schema
            ' This adds "boat" to the group as its second synonym, with a style of its own. Bold
            ' is set only on that style, so the group is still not bold after loading.
            Dim own As New SynonymOwnStyle(NewGroup(sch, "vehicles", Color.Orange, "car"), "boat", False)
            own.Style.Bold = True
            sch.Save(file, False)

            ' (0)(1) is the first group's second synonym.
            Dim back As Synonym = Schema.Load(file)(0)(1)

            Assert.IsType(Of SynonymOwnStyle)(back)
            Assert.True(back.Style.Bold)
            Assert.False(Schema.Load(file)(0).Style.Bold)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Groups are separated by ";", group fields by ",", and synonyms sit in brackets split by "|".
    ''' The order follows GetAllItems, so order changes count as differences too.
    ''' </summary>
    Private Shared Function Describe(ByVal sch As Schema) As String
        Return sch.Name & ";" & String.Join(";", sch.GetAllItems().Select(Function(g) _
            String.Join(",", g.Name, g.Visible, g.IsFromSearch, g.Style.ForeColor.ColorCode, g.Style.BackColor.ColorCode, g.Style.Bold, g.Style.Italic, g.Style.Underlined, g.Style.StrikeOut) & "[" &
            String.Join("|", g.GetAllItems().Select(Function(s) String.Join(",", s.Expression, s.ExpressionIsRegEx, s.CaseSensitive, s.Priority, s.MarkWholeWord, s.Visible))) & "]"))
    End Function

    <Fact>
    Public Sub OldSynonymListImportsOneGroupPerStyle()
        Dim file As String = Path.Combine(Path.GetTempPath(), "old_" & Guid.NewGuid().ToString("N") & ".inavas")
        Try
            ' After the first line come five lines per synonym: visible flag, expression, fore
            ' colour, back colour and bold flag. car and boat share one style and land in one
            ' group, while wine's differs and forms a second group named after it. The assertions
            ' map 255 to Red, 65535 to Yellow and 16711680 to Blue, and the padding spaces do not
            ' prevent reading.
            IO.File.WriteAllText(file, String.Join(vbCrLf, " 0 ",
                "1", "car", " 255 ", " 65535 ", "1",
                "0", "boat", " 255 ", " 65535 ", "1",
                "1", "wine", " 0 ", " 16711680 ", "0") & vbCrLf)

            Dim sch As Schema = Schema.ImportInavas(file)

            Dim groups = sch.GetAllItems()
            Assert.Equal(2, groups.Length)
            Assert.Equal({"car", "boat"}, groups(0).GetAllItems().Select(Function(s) s.Expression).ToArray())
            ' groups(0)(1) is boat, whose visible field is 0.
            Assert.False(groups(0)(1).Visible)
            Assert.True(groups(0).Style.Bold)
            Assert.Equal(Color.Red.ToArgb(), groups(0).Style.ForeColor.WindowsColor.ToArgb())
            Assert.Equal(Color.Yellow.ToArgb(), groups(0).Style.BackColor.WindowsColor.ToArgb())
            Assert.Equal("wine", groups(1).Name)
            Assert.Equal(Color.Blue.ToArgb(), groups(1).Style.BackColor.WindowsColor.ToArgb())
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub CancelledEditOfASynonymKeepsItInItsGroup()
        Dim grp As SynonymGroup = NewGroup(New Schema, "vehicles", Color.Orange, "car", "boat")
        ' The click opens a SynonymDialog for "car", found through OpenForms. Single throws if no
        ' such dialog or more than one is open.
        Call New EditSynonymMenuItem(grp(0)).PerformClick()
        Dim dlg As Form = Application.OpenForms.OfType(Of SynonymDialog)().Single()
        dlg.Controls.Find("txtExpression", True)(0).Text = "bus"
        ' Cancelling after typing "bus" leaves the group unchanged and closes the dialog.
        CType(dlg.Controls.Find("cmdCancel", True)(0), Button).PerformClick()

        Assert.Equal({"car", "boat"}, grp.GetAllItems().Select(Function(s) s.Expression).ToArray())
        Assert.Empty(Application.OpenForms.OfType(Of SynonymDialog)())
    End Sub

    <Fact>
    Public Sub GroupFileDroppedOnASchemaBringsItsGroup()
        Dim file As String = Path.Combine(Path.GetTempPath(), "vehicles_" & Guid.NewGuid().ToString("N") & ".inavsg")
        Try
            Dim source As New Schema
            NewGroup(source, "vehicles", Color.Orange, "car*", "boat").Style.Bold = True
            ' The file a group dragged out of the schema dialog is written to.
            Assert.True(New INAVHL(file).TryExport(source.GetAllItems()))
            ' A DataObject in the FileDrop format holding the path, like the data of a file
            ' dragged onto the schema.
            Dim files As New DataObject(DataFormats.FileDrop, New String() {file})
            Dim target As New Schema

            ' The handler reads the group from the dropped file into target. Describe then matches
            ' the source, name, style and synonyms included.
            Call New SynonymGroupDropHandler(target).HandleDrop(True, files, 0, DragDropEffects.None)

            Assert.Equal(Describe(source), Describe(target))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
