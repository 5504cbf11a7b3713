/*
 * Loads one language column of the lng table into an id-to-text dictionary and serves lookups
 * through a single static list held by LocalisationDb. LanguageListSimple.Load chooses the DE or
 * EN column, sets the resource culture and fills the dictionary. Its GetLng returns an empty
 * string for unknown ids or for a list that never loaded. LocalisationDb.GetLng creates the list
 * on first use from the option settings, Load fills it only when it is absent, and Reload always
 * replaces it.
 */
using Common.Diagnostics;
using static Common.Data.Database;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace LngSelect
{
    public class LanguageListSimple
    {
        /// <summary>
        /// Stays null until a connection succeeds, which GetLng relies on to detect an unloaded
        /// list.
        /// </summary>
        protected Dictionary<long, string> m_lngDict;
        /// <summary>
        /// Holds the code exactly as given to Load, without trimming or lowercasing.
        /// </summary>
        protected string m_lng;

        public string Lng
        {
            get { return m_lng; }
        }

        public void Load(string dbPath, string lng)
        {
            string sqlCmd;
            // Only "de", after trimming and lowercasing, selects German; any other value,
            // including an empty one, selects English.
            if (lng.Trim().ToLower().Equals("de"))
            {
                sqlCmd = "select ID, DE as val from lng";
                // The culture is set before connecting, so it changes even when the connection
                // fails.
                My.Resources.strings.Culture = CultureInfo.GetCultureInfo("de-DE");
            }
            else
            {
                sqlCmd = "select ID, EN as val from lng";
                My.Resources.strings.Culture = CultureInfo.GetCultureInfo("en-US");
            }
            Connector basicDatabase = new Connector();
            // If the connection fails, both fields keep their previous values, which on a fresh
            // instance leaves Lng null.
            if (basicDatabase.Connect(dbPath, true))
            {
                m_lngDict = new Dictionary<long, string>();
                m_lng = lng;

                RecordSet rec = null;
                rec = basicDatabase.GetRecordSet(sqlCmd);
                while (rec.ReadNext())
                {
                    long id = rec.get_ValNum("id");
                    string val = rec.get_ValStr("val");

                    // When an id appears twice, the later row overwrites the earlier one.
                    if (m_lngDict.ContainsKey(id))
                    {
                        m_lngDict[id] = val;
                    }
                    else
                    {
                        m_lngDict.Add(id, val);
                    }
                }

                rec.Close();
                basicDatabase.Close();
            }
        }

        public string GetLng(long lngid)
        {
            try
            {
                if (m_lngDict == null) 
                { 
                    // This is thrown into the method's own catch block, so the error is reported
                    // and an empty string is returned instead of propagating.
                    throw new System.InvalidOperationException(); 
                }

                else if (m_lngDict.ContainsKey(lngid))
                {
                    return m_lngDict[lngid];
                }       
                else
                {
                    return "";
                }
            }
            catch (Exception message)
            {
                ErrorReporting.ReportError(message);
                return "";
            }
        }
    }


    public class LocalisationDb
    {
        private static LanguageListSimple m_lngList = null;
        /// <summary>
        /// This dereferences the list without loading it, so it needs a prior load.
        /// </summary>
        public static string SelectedLng
        {
            get
            {
                return m_lngList.Lng;
            }
        }

        public static bool IsLoaded
        {
            get
            {
                if (m_lngList == null)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
        }

        public static string GetLng(long id)
        {
            // Id 0 returns an empty string without triggering a load.
            if (id == 0)
            {
                return "";
            }

            if (m_lngList == null)
            {
                try
                {
                    m_lngList = new LanguageListSimple();
                    m_lngList.Load(INavOptions.ExtendedInterface.Default.LanguageDbPath, INavOptions.InavUserIni.Instance.Language);
                    // A null Lng means the connection failed; clearing the list makes the next
                    // call retry, while this call returns "Error".
                    if (m_lngList.Lng == null)
                    {
                        m_lngList = null;
                        return "Error";        // not localised yet
                    }
                }
                catch (Exception)
                {
                    m_lngList = null;
                    return "Error";        // not localised yet
                }              
            }
            return m_lngList.GetLng(id); 
        }

        /// <summary>
        /// Takes "id:text", for example "2867:Document Link"; the text after the first colon is
        /// given when the id has no text.
        /// </summary>
        public static string GetLng(string idAndText)
        {
            // For "12:Save", the text stored for id 12 is returned, or "Save" if it is empty.
            // Without a colon, Substring(0, -1) throws, and a non-numeric prefix makes long.Parse
            // throw.
            int colon = idAndText.IndexOf(':');
            string text = GetLng(long.Parse(idAndText.Substring(0, colon)));
            return text.Length > 0 ? text : idAndText.Substring(colon + 1);
        }

        protected static string GetLngA(long id)
        {
            try
            {
                // Any exception is reported, and its message is returned in place of the text.
                return LocalisationDb.GetLng(id);
            }
            catch (Exception message)
            {
                ErrorReporting.ReportError(message);
                return message.Message;
            }
        }

        public static void Load(string dbPath)
        {
            // This does nothing if a list already exists, including one created lazily by GetLng.
            if (m_lngList == null)
            {
                m_lngList = new LanguageListSimple();
                m_lngList.Load(dbPath, INavOptions.InavUserIni.Instance.Language);
            }
        }

        public static void Reload(string dbPath)
        {
            // If the connection fails, the replacement stays in place with a null dictionary, so
            // lookups return an empty string and GetLng no longer retries the load.
            m_lngList = new LanguageListSimple();
            m_lngList.Load(dbPath, INavOptions.InavUserIni.Instance.Language);
        }
    }
}
