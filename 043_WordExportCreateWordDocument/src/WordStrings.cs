/*
 * Gives the export's headings and labels. Most of them are read from the localized strings
 * resource each time, so they follow the current language. Claim, Description, IPC, CPC and
 * PDFLink stay fixed in English.
 */
using strings = LngSelect.My.Resources.strings;

namespace WordExport
{
    /// <summary>
    /// Headings and labels of the Word export, in the program's language where it has them.
    /// </summary>
    public static class WordStrings
    {
        public static string Abstract => strings.@abstract;
        public static string Applicant => strings.applicant;
        /// <summary>
        /// The plural is made by appending "s" to the localized singular.
        /// </summary>
        public static string ApplicantPlural => strings.applicant + "s";
        public static string Inventor => strings.inventor;
        public static string InventorPlural => strings.inventor + "s";
        public static string Claim => "Claims";
        public static string Description => "Description";
        public static string Comments => strings.comment;
        public static string CorporateAbstract => strings.corporateAbst;
        public static string Image => strings.image;
        public static string IPC => "IPC";
        public static string CPC => "CPC";
        public static string LegalStatus => strings.legalStatus;
        /// <summary>
        /// Uses the same text as LegalStatus.
        /// </summary>
        public static string LegalStatusFamily => strings.legalStatus;
        public static string OppositionDate => strings.OppositionDate;
        public static string PDFLink => "PDF";
        public static string PubNo => strings.documentNumber;
        public static string PubDate => strings.publishedDate;
        /// <summary>
        /// Joins two localized labels as number followed by the date in parentheses, for example
        /// "documentNumber (publishedDate)" in the current language's words.
        /// </summary>
        public static string PubNoDate => strings.documentNumber + " (" + strings.publishedDate + ")";
        public static string AppNoDate => strings.applicationNumber + " (" + strings.filingDate + ")";
        public static string PrioNoDate => strings.priority + " (" + strings.priorityDate + ")";
        public static string FilingDate => strings.filingDate;
        public static string PatentFamily => strings.patentFamily;

        /// <summary>The line that counts the family members left out.</summary>
        public static string More(int count) => "+ " + count + " " + strings.famMember;
    }
}
