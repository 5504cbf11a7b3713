using System;
using System.IO;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
    /// <summary>
    /// The PDF link of a table row: a small icon linked to the document's PDF on the image server.
    /// </summary>
    public class PDFLink
    {
        const long IconSize = 16 * 9525; // 16 pixels at 96 dpi, in EMU

        /// <summary>
        /// A paragraph with the icon imageName (a resource of this library) linked to file,
        /// followed by txt.
        /// </summary>
        public Paragraph CreateMyPng(string txt, MainDocumentPart mdp, int id, string imageName, string file)
        {
            string relId = "rIdPdf" + id;
            ImagePart part = mdp.AddNewPart<ImagePart>("image/png", relId);
            using (Stream icon = typeof(PDFLink).Assembly.GetManifestResourceStream("WordExport." + imageName))
                part.FeedData(icon);
            string linkId = "rIdPdfL" + id;
            mdp.AddHyperlinkRelationship(new Uri(file, UriKind.Absolute), true, linkId);
            Paragraph paragraph = new Paragraph(new Hyperlink(new Run(Pictures.Drawing(relId, IconSize, IconSize, (uint)(10000 + id), imageName)))
            { Id = linkId, History = true });
            if (txt != "")
                paragraph.Append(new Paragraphs().RunNormalText(txt));
            return paragraph;
        }
    }
}
