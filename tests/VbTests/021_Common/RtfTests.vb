Imports Common.Data

''' <summary>
''' These tests build RTF from Elements and parse it back through the RTF property setter, checking
''' how runs are split and what bold and colour they carry.
''' </summary>
Public Class RtfTests

    <Fact>
    Public Sub DocumentWritesColouredBoldRunsAndParsesThemBack()
        Dim doc As New RTF.Document()
        ' t1 is red and bold; t2 uses the constructor's defaults, which the parse-back below shows
        ' to be not bold.
        Dim t1 As New RTF.Text("Hello ", RTF.Color.Red, True)
        Dim t2 As New RTF.Text("world")
        doc.Elements.Add(t1)
        doc.Elements.Add(t2)
        Dim rtfText As String = doc.RTF
        Assert.StartsWith("{\rtf1", rtfText)
        ' Red has to show up in the colour table with components 255, 0 and 0.
        Assert.Contains("\red255\green0\blue0", rtfText)

        Dim back As New RTF.Document()
        back.RTF = rtfText
        Dim texts = back.Elements.Values.OfType(Of RTF.Text)().ToList()
        Assert.Equal("Hello ", texts(0).Text)
        Assert.True(texts(0).Bold)
        ' Comparing ARGB integers ignores whether a Color is a named colour, which Color equality
        ' would not.
        Assert.Equal(Drawing.Color.Red.ToArgb(), texts(0).Color.ColorObject.ToArgb())
        Assert.Equal("world", texts(1).Text)
        Assert.False(texts(1).Bold)
    End Sub

    <Fact>
    Public Sub ParagraphMarkAfterBoldOnAndOffStartsTheNextRun()
        Dim doc As New RTF.Document()
        ' Trace: "a" is the first run; \par starts a run that begins with NewLine before "x"; \b0
        ' closes the bold run, so "y" is its own run; the second \par adds NewLine before "z". The
        ' space after each control word is only a delimiter, not text.
        doc.RTF = "{\rtf1\ansi a\par\b x\b0 y\par z}"
        Dim texts = doc.Elements.Values.OfType(Of RTF.Text)().Select(Function(t) t.Text).ToArray()
        Assert.Equal({"a", Environment.NewLine & "x", "y", Environment.NewLine & "z"}, texts)
    End Sub

    <Fact>
    Public Sub FormattingOfAGroupEndsAtItsClosingBrace()
        Dim doc As New RTF.Document()
        ' The leading space of " plain" is kept because it follows the closing brace and not a
        ' control word.
        doc.RTF = "{\rtf1\ansi {\b bold} plain}"
        Dim texts = doc.Elements.Values.OfType(Of RTF.Text)().ToList()
        Assert.Equal({"bold", " plain"}, texts.Select(Function(t) t.Text).ToArray())
        Assert.True(texts(0).Bold)
        Assert.False(texts(1).Bold)
    End Sub

    <Fact>
    Public Sub AccentEscapeRightAfterAControlWordStaysInItsRun()
        Dim doc As New RTF.Document()
        doc.RTF = "{\rtf1\ansi\fs20 \'e9t\'e9\par\b\'e0 la}"
        ' Text keeps the RTF escapes, so the test converts them with ConvertToNonRTF before
        ' comparing.
        Dim texts = doc.Elements.Values.OfType(Of RTF.Text)().Select(Function(t) RTF.Text.ConvertToNonRTF(t.Text)).ToArray()
        Assert.Equal({"été", Environment.NewLine & "à la"}, texts)
    End Sub

    <Fact>
    Public Sub UnicodeCharacterWordStaysInItsRun()
        Dim doc As New RTF.Document()
        doc.RTF = "{\rtf1\ansi caf\u233?s \u8364? ok}"
        Dim texts = doc.Elements.Values.OfType(Of RTF.Text)().Select(Function(t) RTF.Text.ConvertToNonRTF(t.Text)).ToArray()
        Assert.Equal({"cafés € ok"}, texts)
    End Sub

    <Fact>
    Public Sub EuroSignIsWrittenAsOneCharacter()
        Dim doc As New RTF.Document()
        ' € lies outside ASCII; the round trip must give back that single character.
        doc.Elements.Add(New RTF.Text("5 € net"))
        Dim back As New RTF.Document()
        back.RTF = doc.RTF
        Dim texts = back.Elements.Values.OfType(Of RTF.Text)().Select(Function(t) RTF.Text.ConvertToNonRTF(t.Text)).ToArray()
        Assert.Equal({"5 € net"}, texts)
    End Sub

    <Fact>
    Public Sub FindParameterSearchesUpToBothEnds()
        Dim pos As Integer = -1
        ' Backward from index 1 in "abc" there is no match; forward from 0 in "x \b" the match
        ' starts at index 2, the last place it can fit, so the search runs to the end of the
        ' string.
        Assert.False(RTF.Parser.FindParameter("abc", "\b", 1, RTF.Parser.SearchDirection.backward, pos))
        Assert.True(RTF.Parser.FindParameter("x \b", "\b", 0, RTF.Parser.SearchDirection.forward, pos))
        Assert.Equal(2, pos)
    End Sub

    <Fact>
    Public Sub NewNameIsTheFirstFreeKey()
        Dim elements As New RTF.ElementCollection()
        elements.Add(New RTF.Text("a"))
        ' With one element already in the collection, the first free name is "2".
        Assert.Equal("2", elements.GetNewName())
    End Sub

    <Fact>
    Public Sub StyleSheetAndGeneratorGroupsShowNoText()
        Dim doc As New RTF.Document()
        ' The font table, stylesheet and \* destinations hold words such as Verdana, Normal and
        ' Riched20, and none of them may become text. The CRLFs can leave whitespace around the
        ' result, hence the Trim.
        doc.RTF = "{\rtf1\ansi\deff0{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf &
            "{\stylesheet{\s0 Normal;}{\*\cs10 \additive Default Paragraph Font;}}" & vbCrLf &
            "{\*\generator Riched20 10.0.19041}\viewkind4\uc1 " & vbCrLf & "\pard\f0\fs17 Hello\par" & vbCrLf & "}"
        Dim texts = doc.Elements.Values.OfType(Of RTF.Text)().Select(Function(t) t.Text)
        Assert.Equal("Hello", String.Concat(texts).Trim())
    End Sub
End Class
