/*
 * Builds the header and footer parts of a Word document with the Open XML SDK and links them to a
 * section. DeleteHeaderReferences strips the template's header and footer parts and references, as
 * the options ask, and detaches the template's first section properties into newSectionProps.
 * SectionHeaderFooter then returns section properties, reusing that stored template section on its
 * first call only, and prepends references whose ids come from SetHeaderId and SetFooterId. Those
 * add new parts and fill them through GenerateHeader and GenerateFooter. For the template section
 * to be reused, DeleteHeaderReferences has to run before SectionHeaderFooter.
 */
using System;
using System.Linq;
using System.Text;
using Wordprocessing = DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Vml.Office;
using DocumentFormat.OpenXml.Vml;
using WordExport;
using Common.Diagnostics;

namespace WordExport.CreateWordDocument
{
    class HeaderFooter
    {
        /// <summary>
        /// Per-instance counters that are incremented before each part is added, so the first
        /// header id is "hefId1" and the first footer id is "FoId1", and ids never repeat within
        /// one instance.
        /// </summary>
        int m_headId=0;
        int m_footId=0;
        public SectionProperties newSectionProps;
        /// <summary>
        /// Delete the Header and Footer references from the template document if present
        /// </summary>
        public void DeleteHeaderReferences(MainDocumentPart mdp)
        {
            // Acts only when the body holds at least one section properties element; otherwise
            // newSectionProps stays null and SectionHeaderFooter builds fresh properties.
            if (mdp.Document.Body.Descendants<SectionProperties>().FirstOrDefault() != null)
            {
                var headers = mdp.Document.Body.Descendants<SectionProperties>();
                if (Options.Word.CreateHeader)
                {
                    // Parts are deleted and the references to them are stripped in the same
                    // branch, so no remaining reference names a deleted relationship.
                    mdp.DeleteParts(mdp.HeaderParts);
                    foreach (Wordprocessing.SectionProperties secprops in headers)
                    {
                        secprops.RemoveAllChildren<HeaderReference>();
                    }
                }
                if (Options.Word.CreateFooter)
                {
                    mdp.DeleteParts(mdp.FooterParts);
                    foreach (Wordprocessing.SectionProperties secprops in headers)
                    {
                        secprops.RemoveAllChildren<FooterReference>();
                    }

                }
                // The first section properties, already stripped of the chosen references, is kept
                // and detached from the tree so it can be appended under a new parent later; an
                // Open XML element that still has a parent cannot be appended elsewhere.
                newSectionProps = mdp.Document.Body.Descendants<SectionProperties>().FirstOrDefault();
                newSectionProps.Remove();
                mdp.Document.Body.RemoveAllChildren<SectionProperties>();
            }
        }
        /// <summary>
        /// Get the template document Section Props for use without template
        /// </summary>
        public SectionProperties GetTemplateSection()
        {
            return newSectionProps;
        }
        /// <summary>
        /// Cleared after the first reuse of the template section, so only the first call gets the
        /// template's properties and later calls get the fresh default.
        /// </summary>
        bool sectProbsSame = true;
        public SectionProperties SectionHeaderFooter(string txtHead, string txtFoot, MainDocumentPart mdp)
        {
            // Default properties with page size 11906 x 16838 twips, which is 210 x 297 mm (11906
            // / 1440 * 25.4 = 210). When the template section is reused, this element is
            // discarded.
            SectionProperties sectPr = new SectionProperties() { RsidR = "00977549" };
            Wordprocessing.PageSize pageSize1 = new Wordprocessing.PageSize() { Width = (UInt32Value)11906U, Height = (UInt32Value)16838U };
            sectPr.Append(pageSize1);
            if (newSectionProps != null && sectProbsSame)
            {
                sectPr = newSectionProps;
                sectProbsSame = false;
            }
            // A header is always added when no template path is set; a footer without a template
            // is added only for non-empty text.
            if (Options.Word.CreateHeader || Options.Word.TemplatePath == "")
            {
                HeaderReference headerReference1 = new HeaderReference() { Type = Wordprocessing.HeaderFooterValues.Default, Id = SetHeaderId(txtHead, mdp) };
                // PrependChild keeps the references ahead of the page size. Because the footer is
                // prepended afterwards, it ends up before the header reference.
                sectPr.PrependChild(headerReference1);
            }
            if (Options.Word.CreateFooter || ((Options.Word.TemplatePath == "") && (txtFoot != "")))
            {
                FooterReference footerReference1 = new FooterReference() { Type = Wordprocessing.HeaderFooterValues.Default, Id = SetFooterId(txtFoot, mdp) };
                sectPr.PrependChild(footerReference1);
            }
            return sectPr;
        }

        /// <summary>
        /// Adds a header part under an explicit relationship id and returns that id; on failure it
        /// reports the error and returns null, leaving the reference without an id.
        /// </summary>
        private string SetHeaderId(string txt, MainDocumentPart mdp)
        {
            try
            {
                m_headId++;
                HeaderPart headId = mdp.AddNewPart<HeaderPart>("hefId" + m_headId.ToString());
                GenerateHeader(headId, txt);
                return "hefId"+m_headId.ToString();
            }
            catch(Exception e)
            {
                ErrorReporting.ReportError(e);
                System.Console.WriteLine(e);
                return null;
            }
        }
        /**
         * Simple function to create footer
         * 
         * */
        public string SetFooterId(string txt, MainDocumentPart mdp)
        {
            try
            {
                m_footId++;
                FooterPart footerPart1 = mdp.AddNewPart<FooterPart>("FoId" + m_footId.ToString());
                GenerateFooter(footerPart1, txt);
                return "FoId" + m_footId.ToString();
            }
            catch(Exception e)
            {
                ErrorReporting.ReportError(e);
                Console.WriteLine();
                return null;
            }
        }
        /**
         * Header creation
         * The text is followed by a right aligned tab and the page count
         * */
        public void GenerateHeader(HeaderPart headerPart, string txt)
        {
            // One paragraph: the text, a tab right-aligned to the margin, then "Page N / M".
            var header = new Wordprocessing.Header();
            var paragraph = new Wordprocessing.Paragraph();
            var paragraphProperties = new Wordprocessing.ParagraphProperties();
            var paragraphStyleId = new Wordprocessing.ParagraphStyleId() { Val = "Kopfzeile" };
 
            paragraphProperties.Append(paragraphStyleId);

            var run1 = new Wordprocessing.Run();
            run1.Append(RunProps());
            run1.Append(new Wordprocessing.Text(txt));

            var run2 = new Wordprocessing.Run();
            run2.Append(RunProps());
            run2.Append(new Wordprocessing.PositionalTab { Alignment = AbsolutePositionTabAlignmentValues.Right,
                RelativeTo = AbsolutePositionTabPositioningBaseValues.Margin, Leader = AbsolutePositionTabLeaderCharValues.None });

            var run3 = new Wordprocessing.Run();
            run3.Append(RunProps());
            // Preserve keeps the trailing space before the page number.
            run3.Append(new Wordprocessing.Text("Page ") { Space = SpaceProcessingModeValues.Preserve });

            var run4 = new Wordprocessing.Run();
            run4.Append(RunProps());
            // PAGE is written as a complex field spread over begin, code and end runs, while
            // NUMPAGES below uses a single simple field.
            run4.Append(new Wordprocessing.FieldChar() { FieldCharType = FieldCharValues.Begin });

            var run5 = new Wordprocessing.Run();
            run5.Append(RunProps());
            run5.Append(new Wordprocessing.FieldCode(" PAGE ") { Space = SpaceProcessingModeValues.Preserve });

            var run6 = new Wordprocessing.Run();
            run6.Append(RunProps());
            run6.Append(new Wordprocessing.FieldChar() { FieldCharType = FieldCharValues.End });

            var run7 = new Wordprocessing.Run();
            run7.Append(RunProps());
            run7.Append(new Wordprocessing.Text(" / "));

            var run8 = new Wordprocessing.Run();
            run8.Append(RunProps());
            run8.Append(new Wordprocessing.SimpleField() { Instruction = " NUMPAGES  \\* MERGEFORMAT" });

            paragraph.Append(run1);
            paragraph.Append(run2);
            paragraph.Append(run3);
            paragraph.Append(run4);
            paragraph.Append(run5);
            paragraph.Append(run6);
            paragraph.Append(run7);
            paragraph.Append(run8);
            paragraph.PrependChild(paragraphProperties);

            header.Append(paragraph);

            headerPart.Header = header;
        }

        public void GenerateFooter(FooterPart footerPart1, string txt)
        {
            Wordprocessing.Footer footer1 = new Wordprocessing.Footer();

            Wordprocessing.Paragraph paragraph1 = new Wordprocessing.Paragraph();

            Wordprocessing.ParagraphProperties paragraphProperties1 = new Wordprocessing.ParagraphProperties();
            Wordprocessing.ParagraphStyleId paragraphStyleId4 = new Wordprocessing.ParagraphStyleId() { Val = "Fuzeile" };

            paragraphProperties1.Append(paragraphStyleId4);

            Wordprocessing.Run run1 = new Wordprocessing.Run();
            run1.Append(RunProps());
            // A VML rectangle with the horizontal flags set draws a centered grey rule 1.5pt high,
            // placed in the same paragraph before the footer text.
            DocumentFormat.OpenXml.Vml.Rectangle rectangle1 = new DocumentFormat.OpenXml.Vml.Rectangle() { Id = "_x0000_i1025", Style = "width:0;height:1.5pt", Horizontal = true, HorizontalStandard = true, HorizontalAlignment = HorizontalRuleAlignmentValues.Center, FillColor = "#a0a0a0", Stroked = false };

            Wordprocessing.Picture picture1 = new Wordprocessing.Picture();
            picture1.Append(rectangle1);

            run1.Append(picture1);

            Wordprocessing.Run run2 = new Wordprocessing.Run();
            run2.Append(RunProps());
            run2.Append(new Wordprocessing.Text(txt));

            // A second paragraph holding only its style properties and no runs.
            Wordprocessing.Paragraph paragraph2 = new Wordprocessing.Paragraph();

            Wordprocessing.ParagraphProperties paragraphProperties2 = new Wordprocessing.ParagraphProperties();
            Wordprocessing.ParagraphStyleId paragraphStyleId5 = new Wordprocessing.ParagraphStyleId() { Val = "Untertitel" };

            paragraphProperties2.Append(paragraphStyleId5);

            paragraph1.Append(run1);
            paragraph1.Append(run2);
            paragraph1.PrependChild(paragraphProperties1);

            paragraph2.Append(paragraphProperties2);

            footer1.Append(paragraph1);
            footer1.Append(paragraph2);

            footerPart1.Footer = footer1;
        }
        /// <summary>
        /// Returns a new element on each call because one RunProperties instance cannot belong to
        /// several runs. Verdana applies to ASCII and high-ANSI text, and size 18 is in
        /// half-points, so 9pt.
        /// </summary>
        private Wordprocessing.RunProperties RunProps()
        {
            var runProperties1 = new Wordprocessing.RunProperties();
            var runFonts2 = new Wordprocessing.RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            var fontSize1 = new Wordprocessing.FontSize() { Val = "18" };

            runProperties1.Append(runFonts2);
            runProperties1.Append(fontSize1);
            return runProperties1;
        }
    }
}
