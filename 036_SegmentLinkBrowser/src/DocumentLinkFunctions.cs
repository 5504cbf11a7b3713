using System;
using Common.Diagnostics;
using VelneZa;
using System.Windows.Forms;
using System.Drawing;
using System.Text.RegularExpressions;
using LngSelect;

namespace SegmentLinkBrowser
{
    class DocumentLinkFunctions
    {
        /// <summary>
        /// Gets all links for a document.
        /// </summary>
        /// <param name="docId">docId.</param>
        /// <returns>DocumentLink[].</returns>
        public static DocumentLink[] GetAllLinksForDocument(int docId)
        {
            // Stays null if the editor call throws, so in that case callers get null, not an empty
            // array, after the error has been shown.
            DocumentLink[] links = null;

            try
            {
                links = DocumentLinkEditor.Default.GetDocumentLinks(docId);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return links;
        }

        public static void DeleteLink(int linkId)
        {
            DocumentLink link = new DocumentLink(linkId, DocumentLinkEditor.Default);
            try
            {
                link.Delete();
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public static void AddLink(int docId, string title, string href, string info)
        {
            try
            {
                DocumentLinkEditor.Default.CreateDocumentLink(docId, title, href, info);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public static void UpdateLink(int docId, int linkId, string title, string href, string info)
        {
            // Construction and the property assignments run outside the try, so only exceptions
            // from Update are caught here; others reach the caller.
            DocumentLink link = new DocumentLink(linkId, DocumentLinkEditor.Default);

            link.DocId = docId;
            link.Title = title;
            link.Link = href;
            link.Info = info;

            try
            {
                link.Update();
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                MessageBox.Show(ex.Message, LocalisationDb.GetLng(348), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public static Image GetLinkImage(string href)
        {
            // Prefixes are tested in order: patent, web, mail, then anything else is treated as a
            // file path. A null href throws here.
            if (href.StartsWith("patent://"))
            {
                return Properties.Resources.script;
            }
            else if (href.StartsWith("http://") || href.StartsWith("https://"))
            {
                return Properties.Resources.document_globe;    
            } 
            else if (href.StartsWith("mailto:"))
            {
                return Properties.Resources.mail;
            }
            else
            {
                try
                {
                    // The shell looks the icon up by name with normal-file attributes, so the file
                    // need not exist. On any failure the generic document image is returned.
                    return IconReader.GetFileIcon(href, IconReader.IconSize.Small, false).ToBitmap();
                }
                catch (Exception ex)
                {
                    ErrorReporting.ReportError(ex);
                    return Properties.Resources.document;
                } 
            }
        }

        public static bool ValidatePatentNumber(string patNo)
        {
            // Accepts two word characters, an optional space, digits and an optional kind part.
            // "XY 123 A1" and "XY123A1" match; "X 123" fails.
            if (Regex.IsMatch(patNo, @"^\w{2}\s?\d+(\s?\w+)?$"))
            {
                return true;
            }
            return false;
        }

        public static string GetPatentName(string patLink, bool withFamily)
        {
            patLink = patLink.Replace("patent://", "");
            if (withFamily)
            {
                if (patLink.EndsWith("?family"))
                {
                    patLink = patLink.Replace("?family", "");
                    patLink += " (f)";
                }
            } else
            {
                patLink = patLink.Replace("?family", "");
            }

            return patLink;
        }
    }
}
