/*
 * Exposes interface captions as static read-only properties, each fetching its text from
 * LocalisationDb by a fixed numeric id. No text is cached here, so every read returns the text of
 * whichever language list is loaded at that moment, and after LocalisationDb.Reload the new texts
 * show. The first caption read can trigger the lazy load inside LocalisationDb.GetLng. Some
 * captions are lowercased, and Utility also gets its first letter capitalised when German is
 * selected.
 */
using INavOptions;
using Microsoft.VisualBasic;

namespace LngSelect
{
    public class ExtendedInterface
    {
        // Methods
        private ExtendedInterface()
        {
        }

        // Properties
        public static string Abstract
        {
            // A missing id gives an empty string, and a failed lazy load gives "Error" rather than
            // an exception.
            get { return LocalisationDb.GetLng(0x51L); }
        }

        public static string AdditionalField
        {
            get { return LocalisationDb.GetLng(1582L); }
        }

        public static string Applicant
        {
            get { return LocalisationDb.GetLng(120L); }
        }

        public static string Claims
        {
            get { return LocalisationDb.GetLng(2235L); }
        }


        public static string Comment
        {
            get { return LocalisationDb.GetLng(66L); }
        }


        public static string CorporateAbstract
        {
            get { return LocalisationDb.GetLng(2429L); }
        }

        public static string Dead
        {
            get { return LocalisationDb.GetLng(0x2b9L); }
        }

        public static string Description
        {
            get { return LocalisationDb.GetLng(0x41L); }
        }

        public static string DetailsView
        {
            get { return LocalisationDb.GetLng(2412L); }
        }

        public static string Elapsed
        {
            get { return LocalisationDb.GetLng(2484L); }
        }

        public static string Filed
        {
            get { return LocalisationDb.GetLng(2419L); }
        }

        public static string Granted
        {
            get { return LocalisationDb.GetLng(0x2b8L); }
        }

        public static string Inventor
        {
            get { return LocalisationDb.GetLng(0x33cL); }
        }

        public static string Language
        {
            // Unlike the other properties, this reads SelectedLng directly and does not go through
            // GetLng, so it triggers no loading and needs a list that is already loaded.
            get { return LocalisationDb.SelectedLng; }
        }

        public static string LastModified
        {
            get { return LocalisationDb.GetLng(2426L); }
        }

        public static string MachineTranslation
        {
            get { return LocalisationDb.GetLng(2578L); }
        }

        public static string NotAvailable
        {
            get { return LocalisationDb.GetLng(0x2bbL); }
        }

        public static string NotRelevant
        {
            // ToLower uses the current culture's casing rules, so the stored capitalisation of
            // this text is discarded.
            get { return LocalisationDb.GetLng(2416L).ToLower(); }
        }

        public static string NotSpecified
        {
            get { return LocalisationDb.GetLng(0x2b7L).ToLower(); }
        }

        public static string Next
        {
            get { return LocalisationDb.GetLng(0x95L).ToLower(); }
        }

        public static string Previous
        {
            get { return LocalisationDb.GetLng(148L).ToLower(); }
        }

        public static string Of
        {
            get { return LocalisationDb.GetLng(0x88L); }
        }

        public static string Opposition
        {
            get { return LocalisationDb.GetLng(2483L); }
        }

        public static string PatentFamily
        {
            get { return LocalisationDb.GetLng(0x9fL); }
        }

        public static string PatentStatus
        {
            get { return LocalisationDb.GetLng(2421L); }
        }

        public static string Published
        {
            get { return LocalisationDb.GetLng(0x4dL); }
        }

        public static string Read
        {
            get { return LocalisationDb.GetLng(2414L).ToLower(); }
        }

        public static string Select
        {
            get { return LocalisationDb.GetLng(0x2fL); }
        }

        public static string UnRead
        {
            get { return LocalisationDb.GetLng(2415L).ToLower(); }
        }

        public static string Utility
        {
            get
            {
                // This comparison is exact and case-sensitive against the language code as it was
                // passed to Load, so a value such as "de" or " DE" still loads the German column
                // but skips this branch.
                if (LocalisationDb.SelectedLng == "DE")
                {
                    // The whole text is lowercased before its first character is raised, so "ABC"
                    // becomes "abc" and then "Abc".
                    char[] chArray = LocalisationDb.GetLng(0x2baL).ToLower().ToCharArray();
                    // An unknown id yields an empty string, and indexing chArray[0] on it would
                    // fail, so this returns early.
                    if (chArray.Length == 0)
                    {
                        return "";
                    }
                    return (Strings.UCase(chArray[0]).ToString() + new string(chArray, 1, chArray.Length - 1));
                }
                // Every other language returns the stored text unchanged.
                return LocalisationDb.GetLng(0x2baL);
            }
        }
    }
}
