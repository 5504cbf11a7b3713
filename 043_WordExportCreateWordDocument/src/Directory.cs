using System.Collections.Generic;
using System.Linq;
using System.Text;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;
using LngSelect;

namespace WordExport.CreateWordDocument
{
    /// <summary>
    /// Class for creating the directory term.
    /// </summary>
    public class Directory
    {
        /// <summary>
        /// Variable for a generell Hyperlink id.
        /// </summary>
        private int id = 1;

        /// <summary>
        /// Constructor. Initialize the Dictionary for the hyperlinks.
        /// </summary>
        public Directory()
        {
            // Each new instance replaces the shared static lookup, so ID_TITLE only holds the
            // entries of the most recently constructed Directory.
            m_dic_ID_Title = new Dictionary<string, string>();
        }

        /// <summary>
        /// Create the directory.
        /// </summary>
        /// <param name="patentTitle">List of titles.</param>
        /// <returns>Body contains the complete directory.</returns>
        public Body CreateDirectory(List<string> patentTitle)
        {
            Body body = new Body();
            SdtBlock sdt = new SdtBlock();
            SdtContentBlock sdtContentBlock = new SdtContentBlock();
            SdtProperties sdtProperty = new SdtProperties();

            SdtContentDocPartObject sdtDoc = new SdtContentDocPartObject();
            // Marks the content control as a table-of-contents building block so Word treats the
            // block as its contents field.
            DocPartGallery docPartGallery = new DocPartGallery() { Val = "Table of Contents" };

            sdtDoc.Append(docPartGallery);
            sdtProperty.Append(sdtDoc);

            Paragraph p = new Paragraph();
            Run r = new Run();
            RunProperties rprop = new RunProperties();
            // The style ID is used exactly as written and must match a style defined in the
            // document.
            RunStyle runStyle = new RunStyle() { Val = "berschrift1Zchn" };
            RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" } ;

            rprop.Append(runStyle);
            rprop.Append(runFonts);
            Text text = new Text();

            text.Text = LocalisationDb.GetLng(7114);

            r.Append(rprop);
            r.Append(text);
            p.Append(r);
            sdtContentBlock.Append(p);

            // Only the first entry opens the TOC field. The End char written after the loop closes
            // it. With an empty list, no Begin or Separate is written, yet the End run still is.
            bool start = true;
            foreach (string title in patentTitle )
            {
                sdtContentBlock.Append(SetDirecoriesEntries(title, start));
                start = false;
            }

            sdtContentBlock.Append(DirectoryLevelsEnd());

            // The properties must come before the content inside the SdtBlock, as the schema
            // requires.
            sdt.Append(sdtProperty);
            sdt.Append(sdtContentBlock);
            body.Append(sdt);
            return body;
        }

        /// <summary>
        /// Create a Paragraph which contains the title.
        /// </summary>
        /// <param name="title">Title</param>
        /// <param name="level">True for the first entry.</param>
        /// <returns>Paragraph.</returns>
        private Paragraph SetDirecoriesEntries(string title, bool level)
        {
            Paragraph p = new Paragraph();
            p.Append(DirectoryProps());

            // Begin, field code and Separate must appear in this order ahead of the first link.
            // Word shows everything between Separate and End as the cached field result.
            if (level)
            {
                Run run = new Run();
                run.Append(RunProps());
                run.Append(new FieldChar() { FieldCharType = FieldCharValues.Begin });
                p.Append(run);

                Run run2 = new Run();
                run2.Append(RunProps());
                run2.Append(new FieldCode() { Space = SpaceProcessingModeValues.Preserve, Text = " TOC \\o \"1-1\" \\h \\z \\u " });
                p.Append(run2);

                Run run3 = new Run();
                run3.Append(RunProps());
                run3.Append(new FieldChar() { FieldCharType = FieldCharValues.Separate });
                p.Append(run3);
            }
            p.Append(DirectoryHyperlinks(title));

            return p;
        }

        /// <summary>
        /// Create a end of the Paragraph for directory.
        /// </summary>
        /// <returns>Paragraph.</returns>
        private Paragraph DirectoryLevelsEnd()
        {
            Paragraph p = new Paragraph();
            Run r = new Run();
            r.Append(RunProps());
            r.Append(new FieldChar() { FieldCharType = FieldCharValues.End});
            p.Append(r);

            return p;
        }

        /// <summary>
        /// Create Paragraph Properties.
        /// </summary>
        /// <returns>Paragraph Properties.</returns>
        private ParagraphProperties DirectoryProps()
        {
            ParagraphProperties paragraphProp = new ParagraphProperties();

            Tabs tabs = new Tabs();
            // The position is in twentieths of a point: 9062 is about 453 pt. Page numbers align
            // right there with a dotted leader.
            TabStop tabStop = new TabStop() { 
                Val = TabStopValues.Right, 
                Leader = TabStopLeaderCharValues.Dot,
                Position = 9062 };
            tabs.Append(tabStop);
            
            paragraphProp.Append(tabs);

            return paragraphProp;
        }

        /// <summary>
        /// Dictionary with the IDs und titles of the directories in the document.
        /// </summary>
        public static Dictionary<string, string> ID_TITLE
        {
            get { return m_dic_ID_Title; }
        }

        /// <summary>
        /// Dictionary with the IDs und titles of the directories in the document.
        /// </summary>
        private static Dictionary<string, string> m_dic_ID_Title;

        /// <summary>
        /// Set the runproperties.
        /// </summary>
        /// <returns>Runproperties</returns>
        private RunProperties RunProps()
        {
            RunProperties runProps = new RunProperties();
            RunFonts runFonts = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
            // The size is in half-points, so "18" gives 9 pt text.
            FontSize fontsize = new FontSize() { Val = "18" } ;

            runProps.Append(runFonts);
            runProps.Append(fontsize);

            return runProps;
        }

        /// <summary>
        /// Create Hyperlink.
        /// </summary>
        /// <param name="title">Title for Hyperlink and the display title.</param>
        /// <returns>Hyperlink</returns>
        public Hyperlink DirectoryHyperlinks(string title) 
        {
            // The anchor is a fixed prefix with the per-instance counter appended. Id 1 gives
            // "_Toc374002651" and id 12 gives "_Toc3740026512". A bookmark with the same name must
            // exist for the link to resolve.
            Hyperlink hyperlink = new Hyperlink() { History = true, Anchor = "_Toc37400265" + id };
            // Add throws if the anchor is already present. The counter and the dictionary both
            // start fresh with each instance, so keys stay unique within one instance.
            m_dic_ID_Title.Add("_Toc37400265" + id, title);
            id++;
            Run hRun = new Run();
            hRun.Append(RunProps());

            hRun.Append(new Text(title));
            hyperlink.Append(hRun);


            return hyperlink;
        }




    }
}
