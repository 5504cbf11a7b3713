/*
 * Builds WordprocessingML runs and paragraphs in Verdana for the exported document: plain body
 * text, level-one headings that may carry a bookmark and a hyperlink, and level-two headings with
 * an optional trailing note. Run formatting is attached only when Options.Word.TemplatePath is
 * empty, so a template's styles govern otherwise. FillHeader and Hyperlink advance the static
 * counters FullDocument.m_directoryId and m_linkId, shared with FullDocument. Every built element
 * is returned for the caller to append to a body.
 */
using System;
using System.Text.RegularExpressions;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Wt = DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
    class Paragraphs : FullDocument
    {
        public Paragraphs()
        {
            // Writes an empty line to the console each time an instance is created.
            Console.WriteLine("");
        }

        /// <summary>
        /// Builds one 9 pt Verdana run. FontSize counts half-points, so "18" gives 9 pt. Unlike
        /// ParaNormalText, these properties are attached even when a template is set.
        /// </summary>
        public Wt.Run RunNormalText(string txt)
        {
            Wt.Run run = new Wt.Run();
            Wt.RunProperties run_Prop = new Wt.RunProperties();
            Wt.RunFonts run_Fonts = new Wt.RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };

            Wt.FontSize fontsize = new Wt.FontSize(){ Val = "18" };

            run_Prop.Append(run_Fonts);
            run_Prop.Append(fontsize);
            // Preserve keeps leading and trailing spaces in txt, which Word would otherwise trim.
            Wt.Text txt1 = new Wt.Text{ Space = SpaceProcessingModeValues.Preserve, Text = txt };
            run.Append(run_Prop);
            run.Append(txt1);

            return run;
        }


        /// <summary>
        /// Returns a single-run paragraph whose text keeps its line breaks. bolded adds bold and
        /// header adds a grey text colour; both go into the same run properties.
        /// </summary>
        public Wt.Paragraph ParaNormalText(string txt, bool header = false, bool bolded = false )
        {
            Wt.Paragraph para = new Wt.Paragraph();
            Wt.ParagraphProperties ParaPr1 = new Wt.ParagraphProperties();

            Wt.SpacingBetweenLines spacingBetweenLines = new Wt.SpacingBetweenLines() { After = "0", Line = "276", LineRule = Wt.LineSpacingRuleValues.Auto };
            ParaPr1.Append(spacingBetweenLines);
            
            Wt.Run runHighlight = new Wt.Run();
            Highlighting hl = new Highlighting();

            Wt.RunProperties RunPr1 = new Wt.RunProperties();
            Wt.RunFonts RunF1 = new Wt.RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            
            RunPr1.Append(RunF1);

            if (bolded)
            {
                Wt.Bold bold = new Wt.Bold();
                RunPr1.Append(bold);
            }

            if (header)
            {
                // Grey 595959, also expressed as theme Text1 tinted by A6, so theme-aware readers
                // can derive the same shade.
                Wt.Color color = new Wt.Color() { Val = "595959", ThemeColor =  Wt.ThemeColorValues.Text1, ThemeTint = "A6" };
                RunPr1.Append(color);
            }

            string[] lines;
            // An empty paragraph has no visible text, so its height comes from the paragraph mark.
            // The 9 pt size is therefore set on the mark, and on the run only when there is text.
            if (txt == "")
            {
                Wt.ParagraphMarkRunProperties paragraphMarkRunProperties1 = new Wt.ParagraphMarkRunProperties();
                Wt.FontSize fontsize = new Wt.FontSize() { Val = "18" };
                Wt.FontSizeComplexScript fontSizeComplexScript1 = new Wt.FontSizeComplexScript() { Val = "18" };

                paragraphMarkRunProperties1.Append(fontsize);
                paragraphMarkRunProperties1.Append(fontSizeComplexScript1);
                ParaPr1.Append(paragraphMarkRunProperties1);
            }
            else
            {
                Wt.FontSize fontsize = new Wt.FontSize() { Val = "18" };
                RunPr1.Append(fontsize);
            }

            // With a template in use, the run carries no properties at all, so bold, header colour
            // and font size are dropped as well.
            if (Options.Word.TemplatePath == "")
            {
                runHighlight.Append(RunPr1);
            }
            
            // "a\nb" splits into ["a","b"] and gives Text a, Break, Text b. An empty txt yields
            // one empty Text and no Break.
            lines = Regex.Split(txt, "\n");
            for (int idx = 0; idx < lines.Count(); idx++)
            {
                Wt.Text txt1 = new Wt.Text { Space = SpaceProcessingModeValues.Preserve, Text = lines[idx] };
                runHighlight.Append(txt1);

                // A Break goes only between segments, never after the last one.
                if (idx + 1 < lines.Count())
                {
                    runHighlight.Append(new Break());
                }
            }

            para.Append(ParaPr1);
            para.Append(runHighlight);

            return para;
            
        }

        /// <summary>
        /// Builds a level-one heading for docNo, linked to uri when hyplink is true and plain bold
        /// blue text otherwise.
        /// </summary>
        public Wt.Paragraph FillHeader(string docNo, bool hyplink, string uri, MainDocumentPart mdp)
        {
            Wt.Paragraph para = new Wt.Paragraph();
            HeaderFooter headerFooter = new HeaderFooter();

            Wt.ParagraphProperties ParaPr3 = new Wt.ParagraphProperties();
            Wt.ParagraphStyleId paragraphStyleId1 = new Wt.ParagraphStyleId() { Val = "berschrift1" };

            ParaPr3.Append(paragraphStyleId1);

            para.Append(ParaPr3);

            // Only the first entry of Directory.ID_TITLE whose value equals docNo gets a bookmark,
            // named by that entry's key. A docNo with no match falls through to the unbookmarked
            // paragraph below.
            foreach(var element in Directory.ID_TITLE)
            {
                if(docNo == element.Value)
                {
                    // Start and end share the current m_directoryId, which is then incremented.
                    // For example, an id of 5 pairs both tags as 5 and leaves 6 for the next
                    // bookmark.
                    Wt.BookmarkStart bookmarkStart1 = new Wt.BookmarkStart() { Name = element.Key, Id = FullDocument.m_directoryId.ToString() };
                    Wt.BookmarkEnd bookmarkEnd1 = new Wt.BookmarkEnd() { Id = FullDocument.m_directoryId.ToString() };
                    FullDocument.m_directoryId++;

                    if (hyplink)
                    {
                        para.Append(bookmarkStart1);
                        para.Append(Hyperlink(uri, docNo, mdp));

                        para.Append(bookmarkEnd1);
                    }
                    else
                    {
                        para.Append(bookmarkStart1);
                        para.Append(GetDocNoAbilities(docNo));

                        
                        para.Append(bookmarkEnd1);
                    }
                    return para;
                }
            }

            if (hyplink)
            {
                para.Append(Hyperlink(uri, docNo, mdp));
            }
            else
            {
                para.Append(GetDocNoAbilities(docNo));
            }

            return para;

        }
        /// <summary>
        /// Wraps the docNo run in a hyperlink. AddHyperlinkId receives uri and mdp before the
        /// element's id is read from the shared counter.
        /// </summary>
        private Wt.Hyperlink Hyperlink(string uri, string docNo, MainDocumentPart mdp)
        {
            Hyperlinks hyperlink = new Hyperlinks();
            hyperlink.AddHyperlinkId(uri, mdp);

            // The id is "hId" plus the counter before the increment. A counter of 3 gives "hId3"
            // and leaves 4.
            Wt.Hyperlink hyp = new Wt.Hyperlink() { History = true, Id = "hId" + FullDocument.m_linkId };
            FullDocument.m_linkId++;

            hyp.Append(GetDocNoAbilities(docNo));
            return hyp;
        }
        /// <summary>
        /// Produces the heading run: bold, 10 pt (20 half-points), with a blue shade also expressed
        /// as theme Accent1 shaded BF.
        /// </summary>
        private Wt.Run GetDocNoAbilities(string docNo)
        {
            Wt.Run run4 = new Wt.Run();
            Wt.RunProperties runProperties3 = new Wt.RunProperties();
            Wt.Bold bold1 = new Wt.Bold();
            Wt.Color color1 = new Wt.Color() { Val = "365F91", ThemeColor = Wt.ThemeColorValues.Accent1, ThemeShade = "BF" };
            Wt.FontSize fontsize = new Wt.FontSize(){ Val = "20" };
            Wt.RunFonts run_Fonts = new Wt.RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };

            runProperties3.Append(run_Fonts);
            runProperties3.Append(bold1);
            runProperties3.Append(color1);
            runProperties3.Append(fontsize);

            // RunProperties, when no template is set, must be the first child of the run, so
            // LastRenderedPageBreak comes after them.
            Wt.LastRenderedPageBreak lastRenderedPageBreak1 = new Wt.LastRenderedPageBreak();
            if (Options.Word.TemplatePath == "")
            {
                run4.Append(runProperties3);
            }
            run4.Append(lastRenderedPageBreak1);
            
            run4.Append(GetText(docNo));
            return run4;
        }

        /// <summary>
        /// Builds a level-two heading: a bold grey 10 pt title, optionally followed by a 9 pt plain
        /// note.
        /// </summary>
        public Wt.Paragraph UnderHeader(string txt, string txtAlternative)
        {
            Wt.Paragraph para = new Wt.Paragraph();
            Wt.ParagraphProperties ParaPr2 = new Wt.ParagraphProperties();
            Wt.ParagraphStyleId paragraphStyleId1 = new Wt.ParagraphStyleId() { Val = "berschrift2" };

            // SpellStart and SpellEnd enclose both runs, marking the heading text as one
            // proofing-error range.
            Wt.ProofError proofError1 = new Wt.ProofError() { Type = Wt.ProofingErrorValues.SpellStart };
            Wt.ProofError proofError2 = new Wt.ProofError() { Type = Wt.ProofingErrorValues.SpellEnd };

            ParaPr2.Append(paragraphStyleId1);

            para.Append(ParaPr2);
            para.Append(proofError1);
            para.Append(GetUnderHeadString(txt));
            // The note is prefixed with a space, so "Title" and "note" render as "Title note". An
            // empty note adds no run.
            if (txtAlternative != "" )
            {
                para.Append(GetUnderHeaderStringAlternative(" " + txtAlternative));
            }

            para.Append(proofError2);
            return para;
        }

        /// <summary>
        /// Plain 9 pt Verdana run with no bold or colour.
        /// </summary>
        private Wt.Run GetUnderHeaderStringAlternative(string txtAlternative)
        {
            Wt.Run run3 = new Wt.Run();
            Wt.RunProperties runProperties2 = new Wt.RunProperties();

            Wt.FontSize fontsize = new Wt.FontSize() { Val = "18" };
            Wt.RunFonts run_Fonts = new Wt.RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };

            runProperties2.Append(run_Fonts);
            runProperties2.Append(fontsize);

            if (Options.Word.TemplatePath == "")
            {
                run3.Append(runProperties2);
            }
            
            run3.Append(GetText(txtAlternative));
            return run3;
        }

        /// <summary>
        /// Bold 10 pt run in the same grey that ParaNormalText uses for headers.
        /// </summary>
        private Wt.Run GetUnderHeadString(string txt)
        {
            Wt.Run run3 = new Wt.Run();
            Wt.RunProperties runProperties2 = new Wt.RunProperties();
            Wt.Bold bold1 = new Wt.Bold();
            Wt.Color color1 = new Wt.Color() { Val = "595959", ThemeColor = Wt.ThemeColorValues.Text1, ThemeTint = "A6" };
            Wt.FontSize fontsize = new Wt.FontSize() { Val = "20" };
            Wt.RunFonts run_Fonts = new Wt.RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };

            runProperties2.Append(run_Fonts);
            runProperties2.Append(bold1);
            runProperties2.Append(color1);
            runProperties2.Append(fontsize);

            if (Options.Word.TemplatePath == "")
            {
                run3.Append(runProperties2);
            }
            
            run3.Append(GetText(txt));
            return run3;
        }

        /// <summary>
        /// Preserve is needed here so the leading space that UnderHeader adds to the note is not
        /// dropped.
        /// </summary>
        private DocumentFormat.OpenXml.Wordprocessing.Text GetText (string docNo)
        {
            DocumentFormat.OpenXml.Wordprocessing.Text text1 = new DocumentFormat.OpenXml.Wordprocessing.Text();
            text1.Text = docNo;
            text1.Space = SpaceProcessingModeValues.Preserve;
            return text1;
        }
    }
}
