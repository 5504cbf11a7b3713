/*
 * Builds the Open XML body of a Word export for one or more patent documents read through the
 * DataDownload cursor. GetFullDocument loops over the documents with dsRead.Next(), and for each
 * one it appends the parts that the Options.Word flags select: a header, an info table, the
 * family, additional fields, comments, abstracts, claims, description, figures and a section
 * header/footer. Every image becomes an ImagePart on the passed MainDocumentPart through
 * ImageSettings, which numbers relationship ids from the instance counter m_picId.
 * GetShortFormInfo chooses the short-form title and text, and it can ask the nested
 * LocalDocTranslator for an English machine translation; the caller waits while a worker thread
 * fetches it. ECreateLevel records the current step so that a failure message can name it.
 */
using System;
using System.Windows.Forms;
using VelneZa;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using System.IO;
using System.Text.RegularExpressions;

namespace WordExport.CreateWordDocument
{
    public class FullDocument
    {
        /// <summary>
        /// Starts at 6 and grows by one for each image, giving relationship ids "rIdP6", "rIdP7"
        /// and so on. It is an instance field and GetFullDocument never resets it, so a second
        /// export on the same instance continues the numbering.
        /// </summary>
        int m_picId = 6;
        /// <summary>
        /// Static, so all FullDocument instances share it with m_directoryId; GetFullDocument
        /// resets both at its start.
        /// </summary>
        protected static int m_linkId = 0;
        protected static int m_directoryId = 1;
        /// <summary>
        /// Kept in a field so that GetShortFormInfo can cancel the previous translator before it
        /// replaces it with a new one.
        /// </summary>
        LocalDocTranslator m_LocalDocTranslator = new LocalDocTranslator();

        /// <summary>
        /// Each *_Lang array holds the language code at index 0; the abstract and claim arrays hold
        /// a subheading at 1 and the text at 2. The abstract wins over the first claim when both
        /// are in EN or DE. Example: title "FR" and abstract "EN" keeps the English abstract but
        /// still requests a translation when ExportMachineTranslation is on. If that translation
        /// succeeds, it replaces the title and the abstract text.
        /// </summary>
        public void GetShortFormInfo(DataDownload dsRead, ref string sf_title, ref string sf_underheader1, ref string sf_underheader2, ref string sf_shorttext)
        {
            bool bTranslTitle = false;
                                                        
            string[] sf_title_lang = dsRead.Title_Lang;
            // The stored title is used as-is whatever its language; only a successful translation
            // below replaces it.
            sf_title = sf_title_lang[1];
            // A title in a language other than EN or DE is enough to request a translation, even
            // if the abstract or claim is readable.
            if (sf_title_lang[0] != "EN" && sf_title_lang[0] != "DE" 
                && Options.Word.ExportMachineTranslation)
                    bTranslTitle = true;

            string[] sf_abstract_lang = dsRead.Abstract_Lang;
            string[] sf_claims_lang = dsRead.FirstClaim_Lang;
            if (sf_abstract_lang[0] == "EN" || sf_abstract_lang[0] == "DE")
            {
                sf_underheader1 = WordStrings.Abstract;
                sf_underheader2 = sf_abstract_lang[1];
                sf_shorttext = sf_abstract_lang[2];
            }
            else if (sf_claims_lang[0] == "EN" || sf_claims_lang[0] == "DE")
            {
                sf_underheader1 = LngSelect.My.Resources.strings.firstClaim;
                sf_underheader2 = sf_claims_lang[1];
                sf_shorttext = sf_claims_lang[2];
            }
            else
            {
                // Neither text is in EN or DE: the untranslated abstract is kept and the
                // subheading says so, unless a translation below succeeds.
                sf_underheader1 = WordStrings.Abstract;
                sf_underheader2 = "(translation is not available)";
                sf_shorttext = sf_abstract_lang[2];

                if (Options.Word.ExportMachineTranslation)
                    bTranslTitle = true;
            }
            
            if (bTranslTitle)
            {
                // Cancel only sets the old translator's flag; a fresh instance then runs the new
                // request so no earlier result fields are reused.
                m_LocalDocTranslator.Cancel();
                m_LocalDocTranslator = new LocalDocTranslator();

                string strTitle = "", strAbst = "";
                // Blocks until the worker thread ends. The target language is always "EN"; on
                // failure the values chosen above stay in place.
                if (m_LocalDocTranslator.Translate(dsRead.CurrentDocument.DocId, "EN", ref strTitle, ref strAbst))
                {
                    sf_title = strTitle;
                    sf_underheader1 = WordStrings.Abstract;
                    // The subheading marks the replaced abstract as machine translated.
                    sf_underheader2 = "(" + LngSelect.ExtendedInterface.MachineTranslation + ")";
                    sf_shorttext = strAbst;
                }
            }
        }

        /***********************************************************************************************/
        public Body GetFullDocument(DataDownload dsRead, MainDocumentPart mdp)
        {
            // One body collects the output for every document the cursor visits.
            Body body1 = new Body();

            // These helpers are created once per call and shared by all documents in the loop.
            HeaderFooter headerFooter = new HeaderFooter();
            Tables tables = new Tables();
            PDFLink pdfLink = new PDFLink();
            Paragraphs paragraphs = new Paragraphs();
            Highlighting highlighting = new Highlighting();
            Directory directory = new Directory();

            string[] split;
            bool bBreak = false;
            // Running figure/family counter: DocInf receives it before the increment, and
            // PatentFamily can advance it further by ref, so it keeps counting across documents.
            int recFigInFamilyCount = 0;

            // Reset so that each export numbers links and directory entries from the start.
            m_linkId = 0;
            m_directoryId = 1;

            // Updated before each step so the catch block can report which step failed.
            ECreateLevel currentLevel = ECreateLevel.ELevel_CreateDirectory;
            try
            {
                if (Options.Word.ExportDirectory)
                {
                    // A directory is written when CreateDirectory is set or no template is used.
                    // With a template, its header references are removed first, before the
                    // directory's own section header/footer is added.
                    if (Options.Word.CreateDirectory || Options.Word.TemplatePath == "")
                    {
                        body1.Append(directory.CreateDirectory(dsRead.PatentTitle()));

                        if (Options.Word.TemplatePath != "")
                            headerFooter.DeleteHeaderReferences(mdp);
                        body1.Append(new ParagraphProperties(
                            headerFooter.SectionHeaderFooter(LngSelect.LocalisationDb.GetLng(320), "Creation Date: " + DateTime.Now.ToShortDateString() + " - " + Options.Word.Name, mdp)));

                        bBreak = true; // next content must be added on a new page
                    }
                }

                // if no directory is set and a template is selected, there must be a page break between each patent, otherwise pictures will be mixed up
                if (!Options.Word.CreateDirectory &&
                    (Options.Word.TemplatePath != "" && Options.Word.TemplatePath != "") && Options.Word.CreateDirectory == false)
                    body1.Append(BreakPage());

                // The body runs at least once, for the document the cursor is on when called;
                // Next() moves to the following document and ends the loop when it returns false.
                do
                {
                    currentLevel = ECreateLevel.ELevel_Header;

                    // bBreak is false only for the first document when no directory was written,
                    // so every later document starts on a new page.
                    if (bBreak)
                        body1.Append(BreakPage());
                    // Set after the check so the page break precedes every document except
                    // possibly the first.
                    bBreak = true;

                    // Filled only in short-form mode and read again in the short-form section
                    // further down.
                    string sfTitle = "";
                    string sfUnderHeader1 = "";
                    string sfUnderHeader2 = "";
                    string sfShortText = "";
                    if (Options.Word.ExportShortForm)
                    {
                        GetShortFormInfo(dsRead, ref sfTitle, ref sfUnderHeader1, ref sfUnderHeader2, ref sfShortText);
                        // Heading text is "DocNo - title", with an optional link to the document.
                        body1.Append(paragraphs.FillHeader(dsRead.DocNo + " - " + sfTitle, Options.Word.ExportLink, dsRead.GetDocumentLink(), mdp));
                    }
                    else
                        body1.Append(paragraphs.FillHeader(dsRead.DocNo + " - " + dsRead.Title, Options.Word.ExportLink, dsRead.GetDocumentLink(), mdp));
                    body1.Append(BreakLine());

                    currentLevel = ECreateLevel.ELevel_DocInf;
                    body1.Append(tables.DocInf(dsRead, mdp, pdfLink, recFigInFamilyCount));
                    // Incremented after DocInf so the value passed for the first document is 0.
                    recFigInFamilyCount++;

                    currentLevel = ECreateLevel.ELevel_ExportFamily;
                    if (Options.Word.ExportFamily)
                    {
                        body1.Append(BreakLine());
                        body1.Append(paragraphs.UnderHeader(WordStrings.PatentFamily, ""));
                        body1.Append(tables.PatentFamily(dsRead, mdp, pdfLink, ref recFigInFamilyCount));
                    }

                    currentLevel = ECreateLevel.ELevel_ExportAddFields;
                    // Only members that have a value for the field are listed; a field with none
                    // gets no heading at all.
                    foreach (AdditionalField fld in Options.Word.exportFields)
                    {
                        SipPatentMember[] members = dsRead.GetMembersWithAddFieldValue(fld);
                        if (members.Length == 0)
                            continue;

                        body1.Append(BreakLine());
                        body1.Append(paragraphs.ParaNormalText(fld.Name, false, true));
                        foreach(SipPatentMember mem in members)
                        {
                            // Aligns the values by tab width: "EP"+"1234567"+"A1" is 11
                            // characters, so two tabs are used; "US"+"20150123456"+"A1" is 15, so
                            // one tab is used.
                            if (mem.CC.Length + mem.DocNo.Length + mem.KD.Length < 13)
                                body1.Append(paragraphs.ParaNormalText(mem.CC + mem.DocNo + mem.KD + "\t\t " + dsRead.GetAddFieldValue(fld, mem), false, false));
                            else
                                body1.Append(paragraphs.ParaNormalText(mem.CC + mem.DocNo + mem.KD + "\t " + dsRead.GetAddFieldValue(fld, mem), false, false));
                        }
                    }

                    currentLevel = ECreateLevel.ELevel_ExportDocumentComment;
                    if (Options.Word.ExportDocumentComment)
                    {
                        DocumentComment[] comments = dsRead.Comments;
                        bool bCommentsExported = false;
                        if (comments.Length > 0)
                        {
                            body1.Append(BreakLine());
                            body1.Append(paragraphs.UnderHeader(WordStrings.Comments, ""));

                            // Runs once before the loop, ahead of the comparisons below with
                            // LastDocCmtComment, lastFamCmtComment and highValCmtComment.
                            dsRead.SetDocFamHighCmt();
                            foreach (DocumentComment comment in comments)
                            {
                                // A comment is exported if its state is in CmtState, or if
                                // LastDocCmt is set and its text equals one of the three reference
                                // comments.
                                if(Options.Word.CmtState.Contains(dsRead.GetCommentInfo(comment))
                                    || (Options.Word.LastDocCmt && (comment.Comment == dsRead.LastDocCmtComment 
                                                                    || comment.Comment == dsRead.lastFamCmtComment
                                                                    || comment.Comment == dsRead.highValCmtComment)))
                                {
                                    // False is passed for the first exported comment and true for
                                    // every later one.
                                    body1.Append(tables.Comments(dsRead, comment, bCommentsExported));
                                    bCommentsExported = true;
                                }
                            }
                        }
                    }

                    currentLevel = ECreateLevel.ELevel_ExportCorporateAbstract;
                    // The non-short-circuit & evaluates HasCorporateAbstract in every case; for
                    // bools the result is the same as with &&.
                    if (Options.Word.ExportCorporateAbstract & dsRead.HasCorporateAbstract)
                    {
                        body1.Append(BreakLine());
                        body1.Append(paragraphs.UnderHeader(WordStrings.CorporateAbstract,
                        " - " + dsRead.CorporateAbstractLastMod.ToShortDateString()));

                        // With highlighting on, each line becomes its own paragraph and an empty
                        // line becomes a spacing paragraph. Without highlighting, the whole text
                        // is one paragraph. The corporate abstract, claims and description split
                        // on "\n", while the abstract and short form split on "\r\n".
                        split = Regex.Split(dsRead.CorporateAbstract, "\n");
                        if (Options.Word.EnableHighlighting)
                        {
                            foreach (string newtext in split)
                            {
                                if (newtext == "")
                                {
                                    body1.Append(BreakLine());
                                }
                                else
                                {
                                    body1.Append(highlighting.ParaHighlighting(newtext));
                                }
                            }
                        }
                        else
                        {
                            body1.Append(paragraphs.ParaNormalText(dsRead.CorporateAbstract, false, false));
                        }
                    }

                    // Short-form mode replaces the abstract, image, claims and description
                    // sections below.
                    currentLevel = ECreateLevel.ELevel_ExportShortForm;
                    if (Options.Word.ExportShortForm)
                    {
                        body1.Append(BreakLine());
                        body1.Append(paragraphs.UnderHeader(sfUnderHeader1, sfUnderHeader2));

                        split = Regex.Split(sfShortText, "\r\n");
                        // Returns the path of a temporary image file for the index FigureCount, or
                        // null/empty when there is none.
                        string imageFileFolder = dsRead.SaveImageAsTempFileAndReturnFilename(dsRead.FigureCount);
                        // The image is attached to the first non-empty line; empty lines are
                        // skipped here, not turned into spacing paragraphs. A text with no
                        // non-empty line therefore gets no image.
                        bool imageAtFirstParagraph = true;
                        foreach (string newtext in split)
                        {
                            if (newtext != "")
                            {
                                if (imageAtFirstParagraph && (!string.IsNullOrEmpty(imageFileFolder)))
                                {
                                    body1.Append(ImageSettings(imageFileFolder, mdp, newtext, true));
                                    imageAtFirstParagraph = false;
                                }
                                else
                                {
                                    if (Options.Word.EnableHighlighting)
                                    {
                                        body1.Append(highlighting.ParaHighlighting(newtext));
                                    }
                                    else
                                    {
                                        body1.Append(paragraphs.ParaNormalText(newtext, false, false));
                                    }
                               }
                            }
                        }
                    }
                    else
                    {
                        currentLevel = ECreateLevel.ELevel_ExportAbstract;
                        // Abstract holds the subheading at index 0 and the text at 1.
                        if (Options.Word.ExportAbstract && dsRead.Abstract != null)
                        {
                            body1.Append(BreakLine());
                            // with an image the abstract is written together with it below
                            if (!Options.Word.ExportImage || string.IsNullOrEmpty(dsRead.SaveImageAsTempFileAndReturnFilename(dsRead.FigureCount)))
                            {
                                // Written here only when no abstract image will be written; the
                                // image section below writes the abstract together with the image.
                                body1.Append(paragraphs.UnderHeader(WordStrings.Abstract, dsRead.Abstract[0]));

                                split = Regex.Split(dsRead.Abstract[1], "\r\n");
                                if (Options.Word.EnableHighlighting)
                                {
                                    foreach (string newtext in split)
                                    {
                                        if (newtext == "")
                                        {
                                            body1.Append(BreakLine());
                                        }
                                        else
                                        {
                                            body1.Append(highlighting.ParaHighlighting(newtext));
                                        }
                                    }
                                }
                                else
                                {
                                    body1.Append(paragraphs.ParaNormalText(dsRead.Abstract[1], false, false));
                                }
                            }
                        }

                        currentLevel = ECreateLevel.ELevel_ExportImage;
                        // The same image request as above is repeated here to get the path again.
                        if (Options.Word.ExportImage)
                        {
                            string imageFileFolder = dsRead.SaveImageAsTempFileAndReturnFilename(dsRead.FigureCount);
                            if (!string.IsNullOrEmpty(imageFileFolder))
                            {
                                // Without the abstract option or an abstract the image stands alone with no text.
                                // With the option, the abstract header and text are written here
                                // with the image attached to the first non-empty line.
                                if (!Options.Word.ExportAbstract || dsRead.Abstract == null)
                                    body1.Append(ImageSettings(imageFileFolder, mdp, "", true));
                                else
                                {
                                    // True until the first non-empty abstract line has received
                                    // the image.
                                    bool appendImage = true;

                                    body1.Append(paragraphs.UnderHeader(WordStrings.Abstract, dsRead.Abstract[0]));

                                    split = Regex.Split(dsRead.Abstract[1], "\r\n");
                                    if (Options.Word.EnableHighlighting)
                                    {
                                        foreach (string newtext in split)
                                        {
                                            if (newtext == "")
                                            {
                                                body1.Append(BreakLine());
                                            }
                                            else
                                            if (appendImage)
                                            {
                                                // The first non-empty line is written with the image
                                                // instead of going through highlighting.
                                                body1.Append(ImageSettings(imageFileFolder, mdp, newtext, true));
                                                appendImage = false;
                                            }
                                            else
                                            {
                                                body1.Append(highlighting.ParaHighlighting(newtext));
                                            }
                                        }
                                    }
                                    else
                                    {
                                        foreach (string newtext in split)
                                        {
                                            if (newtext == "")
                                            {
                                                body1.Append(BreakLine());
                                            }
                                            else
                                            if (appendImage)
                                            {
                                                body1.Append(ImageSettings(imageFileFolder, mdp, newtext, true));
                                                appendImage = false;
                                            }
                                            else
                                            {
                                                body1.Append(paragraphs.ParaNormalText(newtext, false, false));
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        currentLevel = ECreateLevel.ELevel_ExportClaims;
                        // An empty claim text skips the section, heading included.
                        if (Options.Word.ExportClaims && (dsRead.Claim[1] != ""))
                        {
                            body1.Append(BreakLine());
                            body1.Append(paragraphs.UnderHeader(WordStrings.Claim, dsRead.Claim[0]));

                            split = Regex.Split(dsRead.Claim[1], "\n");
                            if (Options.Word.EnableHighlighting)
                            {
                                foreach (string newtext in split)
                                {
                                    if (newtext == "")
                                    {
                                        body1.Append(BreakLine());
                                    }
                                    else
                                    {
                                        body1.Append(highlighting.ParaHighlighting(newtext));
                                    }
                                }
                            }
                            else
                            {
                                body1.Append(paragraphs.ParaNormalText(dsRead.Claim[1], false, false));
                            }
                        }

                        currentLevel = ECreateLevel.ELevel_ExportDescription;
                        // An empty description text skips the section, heading included.
                        if (Options.Word.ExportDescription && (dsRead.Description[1] != ""))
                        {
                            body1.Append(BreakLine());
                            body1.Append(paragraphs.UnderHeader(WordStrings.Description, dsRead.Description[0]));

                            split = Regex.Split(dsRead.Description[1], "\n");
                            if (Options.Word.EnableHighlighting)
                            {
                                foreach (string newtext in split)
                                {
                                    if (newtext == "")
                                    {
                                        body1.Append(BreakLine());
                                    }
                                    else
                                    {
                                        body1.Append(highlighting.ParaHighlighting(newtext));
                                    }
                                }
                            }
                            else
                            {
                                body1.Append(paragraphs.ParaNormalText(dsRead.Description[1], false, false));
                            }
                        }

                    }

                    currentLevel = ECreateLevel.ELevel_ExportFigures;
                    if (Options.Word.ExportFigures)
                    {

                        // The page break and heading appear only when there are figures.
                        if (dsRead.FigureCount != 0)
                        {
                            body1.Append(BreakPage());
                            body1.Append(paragraphs.UnderHeader(WordStrings.Image, ""));
                        }

                        string picPathFolder = null;

                        // The loop passes recFigureCount - 1, so FigureCount 3 writes figures 0, 1
                        // and 2.
                        for (int recFigureCount = 1; recFigureCount <= dsRead.FigureCount; recFigureCount++)
                        {
                            picPathFolder = dsRead.SaveImageAsTempFileAndReturnFilename(recFigureCount - 1);

                            if(!string.IsNullOrEmpty(picPathFolder))
                            {
                                body1.Append(ImageSettings(picPathFolder, mdp));
                                // The temporary file is deleted once its image part has been
                                // written.
                                File.Delete(picPathFolder);
                            }
                        }
                    }

                    currentLevel = ECreateLevel.ELevel_ExportFooter;
                    // With a directory and either no template or CreateHeader, the section header
                    // shows only DocNo; otherwise the creation date and Options.Word.Name are
                    // added.
                    if (Options.Word.ExportDirectory && ((Options.Word.TemplatePath == "") || (Options.Word.CreateHeader)))
                    {
                        body1.Append(new ParagraphProperties(
                        headerFooter.SectionHeaderFooter(dsRead.DocNo, "", mdp)));
                    }
                    else
                    {
                        body1.Append(new ParagraphProperties(
                        headerFooter.SectionHeaderFooter(dsRead.DocNo, "Creation Date: " + DateTime.Now.ToShortDateString() + " - " + Options.Word.Name, mdp)));
                    }
                } while (dsRead.Next());
            }
            catch (Exception e)
            {
                // The new exception's message carries the failing step name and the original
                // message.
                throw new Exception("Error in function GetFullDocument: CreateLevel = " + currentLevel.ToString() + "\r\n" + e.Message);
            }
            return body1;
        }

        /***********************************************************************************************/
        private Paragraph BreakPage()
        {
            // A paragraph holding only a page break run.
            return new Paragraph(new Run(new Break() { Type = BreakValues.Page }));
        }

        /***********************************************************************************************/
        private Paragraph BreakLine()
        {
            Paragraph paragraph = new Paragraph();

            ParagraphProperties paragraphProperties = new ParagraphProperties();
            paragraphProperties.Append(new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto });
            paragraph.Append(paragraphProperties);

            return paragraph;
        }

        /***********************************************************************************************/
        private Paragraph ImageSettings(string imageFileFolder, MainDocumentPart mdp, string text = null, bool abstPic = false)
        {
            // This placeholder is replaced by the paragraph that GenerateMainDocumentPart returns.
            Paragraph paragraph = new Paragraph();

            Pictures pictures = new Pictures();

            long picWidth = 0;
            long picHeight = 0;

            // Relationship ids must be unique within the main part, which is why m_picId advances
            // after each image.
            ImagePart imagePart = mdp.AddNewPart<ImagePart>("image/jpg", "rIdP" + m_picId.ToString());
            // Fills picWidth and picHeight by ref; these sizes are then passed on to build the
            // drawing paragraph.
            pictures.GenerateImagePart(imagePart, imageFileFolder, ref picWidth, ref picHeight, abstPic);
            paragraph = pictures.GenerateMainDocumentPart(imageFileFolder, picWidth, picHeight, m_picId, text);
            m_picId += 1;

            return paragraph;
        }

        /// <summary>
        /// Runs one server translation on a worker thread while the caller waits in
        /// StartTranslation; results come back through the fields below.
        /// </summary>
        class LocalDocTranslator
        {
            /// <summary>
            /// Set false when the worker starts; Cancel sets it true, which ends the retry loop and
            /// makes the worker return without storing results.
            /// </summary>
            bool m_bCancelled = true;
            /// <summary>
            /// Milliseconds between retries (5 s) and the overall limit (60 s).
            /// </summary>
            int m_CallInterval = 5000;
            int m_TimeLimit = 60000;
            /// <summary>
            /// Volatile because the caller's wait loop reads it while the worker thread clears it;
            /// without that, the loop could miss the update.
            /// </summary>
            volatile bool m_bRunningTranslation = false;
            bool m_bTranslationSuccess = false;
            string m_strTitleT = "";
            string m_strAbstT = "";

            /// <summary>
            /// called synchronous
            /// </summary>
            public bool Translate(long docId, string targetLng, ref string strTitle, ref string strAbst)
            {
                // Returns only after the worker has finished, so the result fields are complete
                // when they are copied.
                StartTranslation(docId, targetLng, true, true);

                strTitle = m_strTitleT;
                strAbst = m_strAbstT;
                return m_bTranslationSuccess;
            }

            void StartTranslation(long docId, string targetLng, bool getTitle, bool getAbst)
            {
                System.Threading.Thread thread = new System.Threading.Thread(() => TranslationThread(docId, targetLng, getTitle, getAbst));
                // Set before Start so the wait loop below cannot exit before the worker has run.
                m_bRunningTranslation = true;
                thread.Start();

                // Holds the calling thread until the worker's finally block clears the flag.
                while (m_bRunningTranslation)
                {
                }
            }

            void TranslationThread(long docId, string targetLng, bool getTitle, bool getAbst)
            {
                try
                {
                    // Results are cleared at the start so a failed or cancelled run returns empty
                    // strings and false.
                    m_bCancelled = false;

                    m_bTranslationSuccess = false;
                    m_strTitleT = "";
                    m_strAbstT = "";

                    DocumentTranslation translation_ = new DocumentTranslation();
                    DateTime sTime = DateTime.Now;
                    // Only the first request asks the server to reload on failure; retries pass
                    // false.
                    bool reloadIfFailed = true;
                    // Each failure with no error message and no cancel waits 5 s and retries.
                    // Example: requests at about 0, 5 … 60 s all fail; the sleep after the last
                    // pushes elapsed time past 60000 ms, ending the loop with ErrMsg "Timeout"
                    // after about 13 requests.
                    while (!GetTranslation(docId, targetLng, ref translation_, reloadIfFailed, getTitle, getAbst))
                    {
                        reloadIfFailed = false;
                        if (!string.IsNullOrEmpty(translation_.ErrMsg) || m_bCancelled)
                        {
                            // translation service is not available
                            break;
                        }

                        System.Threading.Thread.Sleep(m_CallInterval);

                        // Timeout?
                        if ((DateTime.Now - sTime).TotalMilliseconds > m_TimeLimit)
                        {
                            translation_ = new DocumentTranslation();
                            translation_.Status = false;
                            translation_.ErrMsg = "Timeout";
                            break;
                        }
                    }

                    // A cancelled run stores nothing, so Translate returns false and empty
                    // strings.
                    if (m_bCancelled)
                        return;

                    if (translation_.Status)
                    {
                        // Line feeds are turned into carriage returns before storing.
                        translation_.Title = translation_.Title.Replace('\n', '\r');
                        translation_.Abstract = translation_.Abstract.Replace('\n', '\r');

                        // Appends to the empty strings set above, and only for the parts
                        // requested.
                        if (getTitle && (translation_.Title.Length > 0))
                            m_strTitleT += translation_.Title;

                        if (getAbst && (translation_.Abstract.Length > 0))
                            m_strAbstT += translation_.Abstract;

                        m_bTranslationSuccess = true;
                    }
                }
                catch (System.Threading.ThreadAbortException ex)
                {
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    // Runs on every path, including the early return and exceptions, so the
                    // caller's wait always ends.
                    m_bRunningTranslation = false;
               }
            }

            private bool GetTranslation(long docId, string targetLng, ref VelneZa.DocumentTranslation outTrans
                , bool reloadIfFailed, bool getTitle, bool getAbst)
            {
                bool forceReTranslate = false;
                string sMessage = "";
                // A new server translation object is made for each request; forceReTranslate false
                // and an empty message are passed, and the returned Status decides success.
                outTrans = new VelneZa.ServerDocTranslation(VelneZa.User.Login.ActiveUser).GetTranslation(docId, targetLng, reloadIfFailed,
                    getTitle, getAbst, true, forceReTranslate, sMessage);
                return outTrans.Status;
            }

            public void Cancel()
            {
                // Only sets the flag; a running worker sees it at its next loop check or after the
                // loop.
                m_bCancelled = true;
            }
        }

        /// <summary>
        /// Only the names reach output, through ToString in the error message; the numbers do not
        /// follow the order of writing, since ExportShortForm (13) runs between 6 and 7.
        /// </summary>
        enum ECreateLevel
        {
            ELevel_None = -1,
            ELevel_CreateDirectory = 0,
            ELevel_Header = 1,
            ELevel_DocInf = 2,
            ELevel_ExportFamily = 3,
            ELevel_ExportAddFields = 4,
            ELevel_ExportDocumentComment = 5,
            ELevel_ExportCorporateAbstract = 6,
            ELevel_ExportAbstract = 7,
            ELevel_ExportImage = 8,
            ELevel_ExportClaims = 9,
            ELevel_ExportDescription = 10,
            ELevel_ExportFigures = 11,
            ELevel_ExportFooter = 12,
            ELevel_ExportShortForm = 13
        }
    }
}
