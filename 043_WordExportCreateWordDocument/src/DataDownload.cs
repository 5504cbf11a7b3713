using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using VelneZa;
using VelneZa.DocDataDownload;

namespace WordExport
{
    /// <summary>
    /// The documents of a Word export and their data, read from the server (process 128) in one
    /// request; figures come from the image server when they are exported. A cursor: it stands on
    /// the first document, Next moves on; the properties answer for the current document. Texts
    /// are asked for in English, the language the export translates into.
    /// </summary>
    public class DataDownload
    {
        const DownloadParameter Asked = DownloadParameter.Image | DownloadParameter.FullText | DownloadParameter.Applicant
            | DownloadParameter.Inventor | DownloadParameter.IPC | DownloadParameter.Family | DownloadParameter.Biblio
            | DownloadParameter.Comment | DownloadParameter.DocCmtStat | DownloadParameter.AddFldVal;

        private readonly Document[] m_docs;
        private int m_pos;
        private List<Image> m_figures;

        public string LastDocCmtComment = "";
        public string lastFamCmtComment = "";
        public string highValCmtComment = "";

        public DataDownload(int[] docIds)
        {
            m_docs = docIds.Select(id => new Document(id, Asked)).ToArray();
            if (m_docs.Length > 0 && !DataDownloader.Download(m_docs, "EN", true))
                throw new Exception("The document data could not be read from the server.");
        }

        public Document CurrentDocument => m_docs[m_pos];

        /// <summary>Moves to the next document; false after the last.</summary>
        public bool Next()
        {
            if (m_pos + 1 >= m_docs.Length) return false;
            m_pos++;
            m_figures = null;
            return true;
        }

        /// <summary>"DocNo - Title" of every document, the entries of the table of contents.</summary>
        public List<string> PatentTitle() => m_docs.Select(d => DocNoOf(d) + " - " + TextOf(d, DownloadParameter.Title).Text).ToList();

        T Value<T>(Document d, DownloadParameter p) where T : DownloadValue =>
            d.Values.TryGetValue(p, out DownloadValue v) ? v as T : null;

        FullTextValue TextOf(Document d, DownloadParameter p) => Value<FullTextValue>(d, p) ?? new FullTextValue("", p);

        static string DocNoOf(Document d) => d.CC + d.DocNo + d.KD;

        /// <summary>The member of the current document in its family (empty when the family is unknown).</summary>
        SipPatentMember Member => Family.TryGetValue(CurrentDocument.DocId, out SipPatentMember m) ? m : new SipPatentMember();

        Dictionary<long, SipPatentMember> Family => Value<FamilyValue>(CurrentDocument, DownloadParameter.Family)?.List ?? new Dictionary<long, SipPatentMember>();

        BiblioValue Biblio => Value<BiblioValue>(CurrentDocument, DownloadParameter.Biblio)
            ?? new BiblioValue(DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, 0, "", "", "", DateTime.MinValue);

        public string CC => CurrentDocument.CC;
        public string No => CurrentDocument.DocNo;
        public string KD => CurrentDocument.KD;
        public string DocNo => DocNoOf(CurrentDocument);
        public string CCDocNoKD => CC + " " + No + " " + KD;

        /// <summary>The patent viewer's page of the document.</summary>
        public string GetDocumentLink() => "http://www.patentportal.example/13_Data/PatentViewer.aspx?typ=1&ff=&d=" + CurrentDocument.DocId;

        public string Title => TextOf(CurrentDocument, DownloadParameter.Title).Text;
        public string[] Title_Lang => new[] { Lg(DownloadParameter.Title), Title };

        /// <summary>Subheader and text of a part; the subheader names the family member the text is taken from.</summary>
        string[] Part(DownloadParameter p)
        {
            FullTextValue t = TextOf(CurrentDocument, p);
            string from = t.OrgDocNO != "" ? "(" + t.OrgCC + " " + t.OrgDocNO + " " + t.OrgKD + ")" : "";
            return new[] { from, t.Text };
        }

        string Lg(DownloadParameter p) => TextOf(CurrentDocument, p).Lg.ToUpper();

        /// <summary>Subheader and text of the abstract; null without one.</summary>
        public string[] Abstract => TextOf(CurrentDocument, DownloadParameter.Abstract).Text == "" ? null : Part(DownloadParameter.Abstract);
        public string[] Abstract_Lang => new[] { Lg(DownloadParameter.Abstract) }.Concat(Part(DownloadParameter.Abstract)).ToArray();
        public string[] Claim => Part(DownloadParameter.Claims);
        public string[] Description => Part(DownloadParameter.Description);

        /// <summary>Language, subheader and the first claim (the claims' first line).</summary>
        public string[] FirstClaim_Lang
        {
            get
            {
                string[] c = Part(DownloadParameter.Claims);
                string first = c[1].Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault() ?? "";
                return new[] { Lg(DownloadParameter.Claims), c[0], first };
            }
        }

        public string[] Applicants => Names(DownloadParameter.Applicant);
        public string[] Inventors => Names(DownloadParameter.Inventor);
        string[] Names(DownloadParameter p) => Value<AppInvValue>(CurrentDocument, p)?.List.Values.ToArray() ?? new string[0];

        public IPCValue IPC => Value<IPCValue>(CurrentDocument, DownloadParameter.IPC);

        public DateTime Published => Biblio.Published;
        public DateTime Filed => Biblio.Filed;
        public string ApplicationNo => (Biblio.AppCC + " " + Biblio.AppDocNo + " " + Biblio.AppKD).Trim();
        public string PrioNo => (Biblio.PrioCC + " " + Biblio.PrioAppNo + " " + Biblio.PrioKD).Trim();
        public DateTime PrioDate => Biblio.PrioFiled;
        public string LegalStatus => SipPatentMember.GetLsName(Biblio.LegalState);

        /// <summary>End of the opposition period, "-" where none applies.</summary>
        public string OppositionDate
        {
            get
            {
                DateTime d = SipPatentMember.GetOpposition(Biblio.Published, CC, KD);
                return d.Ticks == 0 ? "-" : d.ToShortDateString();
            }
        }

        /// <summary>The family members in their order, at most max; rest counts the others.</summary>
        public SipPatentMember[] GetFamSorted(int max, ref int rest)
        {
            List<SipPatentMember> members = Family.Values.OrderBy(m => m).ToList();
            rest = Math.Max(0, members.Count - max);
            return members.Take(max).ToArray();
        }

        /// <summary>Family members that have a value in the field.</summary>
        public SipPatentMember[] GetMembersWithAddFieldValue(AdditionalField fld) =>
            Family.Values.Where(m => GetAddFieldValue(fld, m) != "").OrderBy(m => m).ToArray();

        public string GetAddFieldValue(AdditionalField fld, SipPatentMember mem) =>
            mem.AddFldData?.FirstOrDefault(v => v.FldId == fld.Id && v.DocId == mem.DocId)?.Value ?? "";

        /// <summary>The comments of the family's documents, oldest first.</summary>
        public DocumentComment[] Comments =>
            Family.Values.Where(m => m.DocCmtCmtList != null).SelectMany(m => m.DocCmtCmtList.Values)
                .GroupBy(c => c.CmtId).Select(g => g.First()).OrderBy(c => c.CrDate).ToArray();

        /// <summary>The status text of a comment.</summary>
        public string GetCommentInfo(DocumentComment comment)
        {
            DocCmtStatusList states = Member.DocCmtStatList;
            return states != null && states.TryGetValue(comment.StatId, out DocCmtStatus s) ? s.Text : "";
        }

        /// <summary>Finds the last comment of the document, the last of the family and the one with the highest status value.</summary>
        public void SetDocFamHighCmt()
        {
            DocumentComment[] all = Comments;
            DocCmtStatusList states = Member.DocCmtStatList ?? new DocCmtStatusList();
            LastDocCmtComment = all.Where(c => c.DocId == CurrentDocument.DocId).OrderBy(c => c.LMod).LastOrDefault()?.Comment ?? "";
            lastFamCmtComment = all.OrderBy(c => c.LMod).LastOrDefault()?.Comment ?? "";
            highValCmtComment = all.OrderBy(c => states.TryGetValue(c.StatId, out DocCmtStatus s) ? s.Value : int.MinValue).LastOrDefault()?.Comment ?? "";
        }

        CommentValue Corporate => Value<CommentValue>(CurrentDocument, DownloadParameter.Comment);
        public bool HasCorporateAbstract => Corporate != null && Corporate.Comment != "";
        public string CorporateAbstract => Corporate?.Comment ?? "";
        public DateTime CorporateAbstractLastMod => Corporate?.LMod ?? DateTime.MinValue;

        /// <summary>The figures of the current document (from the image server, when figures are exported).</summary>
        List<Image> Figures
        {
            get
            {
                if (m_figures == null)
                {
                    m_figures = new List<Image>();
                    if (Options.Word.ExportFigures)
                        foreach (var page in SimpleInterface.GetImageServer().GetFigures(CurrentDocument.DocId).Pages ?? new VelneZa.PatDownload.ImagePage[0])
                            m_figures.Add(Image.FromStream(new MemoryStream(page.ImageData)));
                }
                return m_figures;
            }
        }

        public int FigureCount => Figures.Count;

        /// <summary>
        /// Saves figure index (0 to FigureCount - 1), or with index FigureCount the document's
        /// main image, as a JPEG file in the temp folder; null where there is none.
        /// </summary>
        public string SaveImageAsTempFileAndReturnFilename(int index)
        {
            Image img = index < FigureCount ? Figures[index] : Value<ImageValue>(CurrentDocument, DownloadParameter.Image)?.Image;
            if (img == null) return null;
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".jpg");
            img.Save(file, ImageFormat.Jpeg);
            return file;
        }
    }
}
