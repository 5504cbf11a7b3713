using System.Collections.Generic;
using BELTETO.TextHighlighting;
using VelneZa;

namespace WordExport
{
    /// <summary>
    /// The choices of the Word export, set in FormWordExport and read while the document is
    /// written.
    /// </summary>
    public static class Options
    {
        public static WordOptions Word { get; } = new WordOptions();
    }

    public class WordOptions
    {
        /// <summary>A Word template to fill; empty writes a document of its own.</summary>
        public string TemplatePath { get; set; } = "";
        /// <summary>The name in the footer line ("Creation Date: ... - Name").</summary>
        public string Name { get; set; } = "";

        public bool ExportDirectory { get; set; }
        public bool CreateDirectory { get; set; }
        public bool CreateHeader { get; set; }
        public bool CreateFooter { get; set; }
        public bool ExportShortForm { get; set; }
        public bool ExportLink { get; set; }
        public bool PDFLink { get; set; }

        public bool ExportDocNo { get; set; } = true;
        public bool ExportApplNo { get; set; } = true;
        public bool ExportPriority { get; set; } = true;
        public bool ExportLegalStatus { get; set; } = true;
        public bool ExportApplicants { get; set; } = true;
        public bool ExportInventors { get; set; } = true;
        public bool ExportIpc { get; set; } = true;
        public bool ExportCpc { get; set; }
        public bool ExportFamily { get; set; } = true;
        /// <summary>At most this many family members are listed; the rest are counted.</summary>
        public int MaxPatFamCnt { get; set; } = 20;

        public bool ExportAbstract { get; set; } = true;
        public bool ExportImage { get; set; }
        public bool ExportClaims { get; set; }
        public bool ExportDescription { get; set; }
        public bool ExportFigures { get; set; }
        public bool ExportCorporateAbstract { get; set; }
        public bool ExportMachineTranslation { get; set; }

        /// <summary>The additional fields whose values are written.</summary>
        public List<AdditionalField> exportFields { get; set; } = new List<AdditionalField>();
        public bool ExportDocumentComment { get; set; }
        /// <summary>Comments with one of these statuses (status texts) are written.</summary>
        public List<string> CmtState { get; set; } = new List<string>();
        /// <summary>Also the last comment of the document and of the family and the highest-valued one.</summary>
        public bool LastDocCmt { get; set; }

        public bool EnableHighlighting { get; set; }
        /// <summary>The highlighting schema; null follows the default schema.</summary>
        public Schema TextHighlightingSchema { get; set; }
    }
}
