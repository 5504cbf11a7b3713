using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BELTETO.TextHighlighting;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Validation;
using DocumentFormat.OpenXml.Wordprocessing;
using WordExport;
using WDExport = WordExport.CreateWordDocument.WDExport;
using Xunit;

namespace CsTests.WordExportTests
{
    /// <summary>
    /// The Word export of documents read from the running stand-in server (process 128).
    /// </summary>
    [Collection("SipServer")]
    public class WordExportTests
    {
        public WordExportTests(SipServerFixture fx)
        {
            fx.LogIn();
        }

        /// <summary>
        /// Exports the documents into a new file and gives its path. The written file is then
        /// opened with the system's program for .docx files, which Mono finds none of here: only
        /// that last step may fail.
        /// </summary>
        private static string Export(params int[] docIds)
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".docx");
            Exception open = Record.Exception(() => new WDExport().CreateWordDocument(file, new DataDownload(docIds)));
            Assert.True(open == null || open.Message.StartsWith("Error in function OpenWord"), open?.Message);
            return file;
        }

        /// <summary>
        /// Two patents with the chosen parts: each gets its heading (number and title), abstract,
        /// publication, application and applicant; parts not chosen are left out.
        /// </summary>
        [Fact]
        public void ExportOfTwoPatentsWritesTheirTitlesAbstractsAndChosenFields()
        {
            WordOptions o = Options.Word;
            o.TemplatePath = "";
            o.ExportDirectory = o.ExportShortForm = o.ExportLink = o.PDFLink = false;
            o.ExportDocNo = o.ExportApplNo = o.ExportApplicants = o.ExportAbstract = true;
            o.ExportPriority = o.ExportLegalStatus = o.ExportInventors = o.ExportIpc = o.ExportCpc = o.ExportFamily = false;
            o.ExportImage = o.ExportClaims = o.ExportDescription = o.ExportFigures = o.ExportDocumentComment = false;
            string file = Export(101, 103);

            string text;
            using (WordprocessingDocument doc = WordprocessingDocument.Open(file, false))
                text = doc.MainDocumentPart.Document.Body.InnerText;
            Assert.Contains("EP1120001A1 - Mounting rail for solar modules on pitched roofs", text);
            Assert.Contains("US6500001B1 - Solar module mounting rail", text);
            Assert.Contains("The rail has a groove for clamps that hold the modules.", text);
            Assert.Contains("A solar module mounting rail with a groove receives sliding clamps", text);
            Assert.Contains("EP 1120001 A1 (", text);
            Assert.Contains("US 09765432 A (", text);
            Assert.Contains("Sunfix AG", text);
            Assert.DoesNotContain("DE 10001234 A", text); // the priority was not chosen
            Assert.DoesNotContain("Mounting rail according to claim 1", text); // nor the claims
            File.Delete(file);
        }

        /// <summary>
        /// Without a template each patent's section ends with its own footer (the creation date):
        /// two patents give two valid footer parts.
        /// </summary>
        [Fact]
        public void ExportOfTwoPatentsGivesEachItsOwnFooter()
        {
            Options.Word.TemplatePath = "";
            Options.Word.ExportDirectory = false;
            string file = Export(101, 103);

            using (WordprocessingDocument doc = WordprocessingDocument.Open(file, false))
            {
                Assert.Equal(2, doc.MainDocumentPart.FooterParts.Count());
                Assert.Empty(new OpenXmlValidator().Validate(doc).Where(e => e.Part is FooterPart).Select(e => e.Description));
            }
            File.Delete(file);
        }

        /// <summary>
        /// Without a template the styles (heading 1 among them), the patents' heading runs, the
        /// text runs and the tables' properties keep the schema's order of their parts, so Word
        /// takes the file as it is. Not yet checked: paragraph properties put straight into the
        /// body and into table cells, tables without their grid, and the page count field inside
        /// a header run.
        /// </summary>
        [Fact]
        public void ExportWithoutATemplateHasValidStylesAndHeadings()
        {
            Options.Word.TemplatePath = "";
            Options.Word.ExportDirectory = false;
            string file = Export(101);

            string errors;
            using (WordprocessingDocument doc = WordprocessingDocument.Open(file, false))
                errors = string.Join("\n", new OpenXmlValidator().Validate(doc)
                    .Where(e => !((e.Node is Body || e.Node is TableCell) && e.Description.Contains(":pPr'") || e.Node is Table && e.Description.Contains(":tr'")
                        || e.Node is Run && e.Part is HeaderPart && e.Description.Contains(":fldSimple'")))
                    .Select(e => e.Part.Uri + " " + e.Path.XPath + ": " + e.Description));
            Assert.True(errors == "", errors);
            File.Delete(file);
        }

        /// <summary>
        /// A template of three sections, each with its header and footer, filled with a table of
        /// contents and the export's own header and footer: the template's headers and footers go,
        /// and no section is left referring to one of them.
        /// </summary>
        [Fact]
        public void ExportIntoATemplateOfThreeSectionsReplacesItsHeadersAndFooters()
        {
            string template = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".docx");
            using (WordprocessingDocument t = WordprocessingDocument.Create(template, WordprocessingDocumentType.Document))
            {
                MainDocumentPart m = t.AddMainDocumentPart();
                m.Document = new Document(new Body());
                for (int i = 1; i <= 3; i++)
                {
                    HeaderPart h = m.AddNewPart<HeaderPart>();
                    h.Header = new Header(new Paragraph(new Run(new Text("Template header " + i))));
                    FooterPart f = m.AddNewPart<FooterPart>();
                    f.Footer = new Footer(new Paragraph(new Run(new Text("Template footer " + i))));
                    var sect = new SectionProperties(new HeaderReference { Type = HeaderFooterValues.Default, Id = m.GetIdOfPart(h) },
                        new FooterReference { Type = HeaderFooterValues.Default, Id = m.GetIdOfPart(f) });
                    m.Document.Body.Append(i < 3 ? new Paragraph(new ParagraphProperties(sect)) : (OpenXmlElement)sect);
                }
            }
            WordOptions o = Options.Word;
            o.TemplatePath = template;
            o.ExportDirectory = o.CreateDirectory = o.CreateHeader = o.CreateFooter = true;
            string file;
            try
            {
                file = Export(101, 103);
            }
            finally
            {
                o.TemplatePath = "";
                o.ExportDirectory = o.CreateDirectory = o.CreateHeader = o.CreateFooter = false;
            }

            using (WordprocessingDocument doc = WordprocessingDocument.Open(file, false))
            {
                MainDocumentPart mdp = doc.MainDocumentPart;
                Assert.DoesNotContain("Template header", string.Concat(mdp.HeaderParts.Select(h => h.Header.InnerText)));
                foreach (HeaderFooterReferenceType r in mdp.Document.Body.Descendants<HeaderFooterReferenceType>())
                    Assert.Contains(r.Id.Value, mdp.Parts.Select(p => p.RelationshipId));
            }
            File.Delete(file);
            File.Delete(template);
        }

        /// <summary>
        /// With highlighting on, a word of a synonym group is written in the group's colours as six
        /// hex digits: black text (the default) and a blue background.
        /// </summary>
        [Fact]
        public void HighlightedWordIsWrittenInTheGroupsColours()
        {
            var schema = new Schema();
            var group = new SynonymGroup(schema, "rails");
            group.Style.BackColor = new SIP.TextFormatting.FormatColor(System.Drawing.Color.Blue);
            group.AddSynonym("rail");
            WordOptions o = Options.Word;
            o.TemplatePath = "";
            o.ExportShortForm = false;
            o.ExportAbstract = o.EnableHighlighting = true;
            o.TextHighlightingSchema = schema;
            string file;
            try
            {
                file = Export(101);
            }
            finally
            {
                o.EnableHighlighting = false;
                o.TextHighlightingSchema = null;
            }

            using (WordprocessingDocument doc = WordprocessingDocument.Open(file, false))
            {
                RunProperties rail = doc.MainDocumentPart.Document.Body.Descendants<Run>().First(r => r.InnerText == "rail").RunProperties;
                Assert.Equal("000000", rail.Color.Val.Value);
                Assert.Equal("0000FF", rail.Shading.Fill.Value);
            }
            File.Delete(file);
        }

        /// <summary>
        /// The main window's Word export (005 StartWordExport) opens this dialog and hands it the
        /// documents selected in its list as SelectedDocIds; exporting writes each of them. The
        /// message that no program opens the written file here is closed.
        /// </summary>
        [Fact]
        public void DialogExportsEachDocumentSelectedInTheMainWindow()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".docx");
            Options.Word.TemplatePath = "";
            FormWordExport.SelectedDocIds = () => new[] { 101, 103 };
            using (var frm = new FormWordExport())
            using (var close = new Timer { Interval = 200 })
            {
                close.Tick += (s, e) =>
                {
                    foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f != frm && f.Visible).ToList())
                        f.Close();
                };
                frm.Show();
                close.Start();
                frm.Export(file);
            }

            string text;
            using (WordprocessingDocument doc = WordprocessingDocument.Open(file, false))
                text = doc.MainDocumentPart.Document.Body.InnerText;
            Assert.Contains("EP1120001A1 - Mounting rail for solar modules on pitched roofs", text);
            Assert.Contains("US6500001B1 - Solar module mounting rail", text);
            File.Delete(file);
        }
    }
}
