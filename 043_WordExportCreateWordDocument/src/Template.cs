using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
    /// <summary>
    /// The export into a Word template (.dotx or .docx): the template becomes the document, and
    /// the documents' pages follow its own content, in its styles, header and footer.
    /// </summary>
    public class Template
    {
        public void CreateTemplate(string templatePath, string filepath, DataDownload dsRead)
        {
            File.Copy(templatePath, filepath, true);
            using (WordprocessingDocument wpd = WordprocessingDocument.Open(filepath, true))
            {
                wpd.ChangeDocumentType(WordprocessingDocumentType.Document);
                MainDocumentPart mdp = wpd.MainDocumentPart;
                Body target = mdp.Document.Body ?? mdp.Document.AppendChild(new Body());
                Body export = new FullDocument().GetFullDocument(dsRead, mdp);
                // The body's own section stays last, as Word requires.
                SectionProperties last = target.Elements<SectionProperties>().LastOrDefault();
                foreach (OpenXmlElement e in export.ChildElements.ToList())
                {
                    e.Remove();
                    if (last != null) last.InsertBeforeSelf(e);
                    else target.Append(e);
                }
                mdp.Document.Save();
            }
        }
    }
}
