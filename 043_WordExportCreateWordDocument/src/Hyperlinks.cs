/*
 * Creates Word hyperlink elements that point to external URIs. GetHyperlink first registers a
 * relationship in the main document part with the id "hId" plus the inherited counter m_linkId,
 * then builds a Hyperlink that refers to that same id, and then advances the counter so the next
 * link gets a new id. The link text goes into one run that uses the Hyperlink character style and
 * the hyperlink theme colour, with Verdana 9 pt added when no template is set.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using System;
using System.Linq;
using System.Text;

namespace WordExport.CreateWordDocument
{
    class Hyperlinks : FullDocument
    {
        public Hyperlink GetHyperlink(string txt, string uri, MainDocumentPart mdp)
        {
            // This must run before m_linkId++ so that the relationship id and Hyperlink.Id match.
            AddHyperlinkId(uri, mdp);
            Hyperlink hyperlink = new Hyperlink()
            {
                History = true,
                Id = "hId" + m_linkId
            };
            m_linkId++;

            hyperlink.Append(GetHypRun(txt));

            return hyperlink;
        }
        Run GetHypRun(string txt)
        {
            Run run = new Run();

            RunProperties runProperties = new RunProperties();
            RunStyle runStyle = new RunStyle()
            {
                Val = "Hyperlink"
            };
            // "0563C1" is the explicit colour value, while ThemeColor ties the run to the theme's
            // hyperlink colour.
            Color color = new Color() { Val = "0563C1", ThemeColor = ThemeColorValues.Hyperlink };

            runProperties.Append(runStyle);

            if (Options.Word.TemplatePath == "")
            {
                RunFonts runfont = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
                FontSize runfsize = new FontSize() { Val = "18" };

                runProperties.Append(runfont);
                runProperties.Append(color);
                runProperties.Append(runfsize);
            }
            else
            {
                runProperties.Append(color);
            }

            Text text = new Text();
            text.Text = txt;

            run.Append(runProperties);
            run.Append(text);
            return run;
        }

        /// <summary>
        /// The uri must be absolute, or the Uri constructor throws UriFormatException. This method
        /// does not advance m_linkId; GetHyperlink does that after building the element.
        /// </summary>
        public void AddHyperlinkId(string uri, MainDocumentPart mdp)
        {
            mdp.AddHyperlinkRelationship(new Uri(uri, UriKind.Absolute), true, "hId" + m_linkId);
        }
    }
}
