using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using LngSelect;


namespace cSearchConverter.Common
{
	/// <summary>
	/// Builds the search XML for one column from a user's free-text query. xmlSrch keeps its
	/// content between calls, so each call appends to the same document.
	/// </summary>
	public class Parse
	{
		/// <summary>
		/// Set to true when a "not" operator appears in the query. CreateSrchXml resets it to false
		/// at the start of each query.
		/// </summary>
		public bool usingNot = false;
		private bool stpWrdMsgDone = false;
		/// <summary>
		/// Written only by FindQoute: true when every quote sign has a closing partner.
		/// </summary>
		private bool dblQoute = false;

		// #################### XML ####################
		public xmlSearch xmlSrch = new xmlSearch();

		/// <summary>
		/// When true, RemoveSpecChar keeps "§", "&amp;" and "+" in search words instead of turning
		/// them into spaces.
		/// </summary>
		public bool isAss = false;
        

		public enum SearchType
		{
			srchBool = 1,
			srchEasy = 2
		}

		// #################### Constructor ####################

		public Parse()
		{
		}

		//  #################### Parser ####################
		// Only called from the easy search
		public void CreateXmlEty(string etyNme)
		{
			// Lower-cases the entry name before it goes into the XML.
			etyNme = Strings.LCase(etyNme); // Must be lower case for xml output
			xmlSrch.CreateRootEntry(etyNme);
		}

        /// <summary>
        /// Creats an xml from invtory search condition
        /// </summary>
		public void CreateAssInvXml(string txt, string colName)
		{
			// Supports division licenses and other weird situations (if more vals than allowed).
			xmlSrch.AddCol(colName, 0, xmlSearch.compareType.xsDefault);
			// Writes the whole text as one value, with no parsing, stop-word check or character
			// stripping.
			xmlSrch.AddVal(txt, 1, xmlSearch.compareType.xsDefault);
			xmlSrch.CloseCol();
		}

		// SPECIAL SERACH CONDITION CONVERTER
        public void CreateSrchXml(string txt, string colName, SearchType srchType, 
		    xmlSearch.compareType cmpType = xmlSearch.compareType.xsDefault, bool ignoreStopWrd = false)
		{
			// The flag would otherwise carry over from an earlier query on the same instance.
			usingNot = false; // Make sure it is never uses for a new query         

			// Determine which query type and parse it
			string srch = preparseSrch(txt);
            // Gets the cleaned text, so GetStr never sees line breaks or double spaces.
            CrtSrch(srch, colName, cmpType, ignoreStopWrd);
		}

		// Repleaces returns and repeated spaces.
		private string preparseSrch(string txt)
		{
			string str = txt;
			// CrLf has to be replaced before the single Cr and Lf. Otherwise one line break would
			// turn into two spaces.
			str = Strings.Replace(str, Constants.vbCrLf, " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
			str = Strings.Replace(str, Constants.vbCr, " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
			str = Strings.Replace(str, Constants.vbLf, " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

			// Each pass halves the runs of spaces, so the loop repeats until none are left. For
			// example, "a    b" becomes "a  b" and then "a b".
			while (Strings.InStr(1, str, "  ", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
				str = Strings.Replace(str, "  ", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

			str = Strings.Trim(str);
			return str;
		}

		// Converts condition to xml
		private void CrtSrch(string txt, string colName, xmlSearch.compareType cmpType = xmlSearch.compareType.xsDefault, bool ignoreStopWrd=false)
		{
			bool isBrk = false;
			int fctLvl = 0;
			bool isFct = false;

			// When no comparison is given, every value is written as a LIKE comparison.
			if (cmpType == xmlSearch.compareType.xsDefault)
			{
				cmpType = xmlSearch.compareType.xsLike;
			}

			// Control that search is not ending with and or not
			string orgTxt = Strings.LCase(txt); //Not pretty, but a quick way
			// An operator with nothing after it is rejected. The leading space means a word that
			// only ends in "or", such as "color", does not match. A query that is just "and" has
			// no space, so it is caught later by the first-condition check.
			if (Operators.CompareString(Strings.Right(orgTxt, 4), " and", false) == 0 | Operators.CompareString(Strings.Right(orgTxt, 3), " or", false) == 0 | Operators.CompareString(Strings.Right(orgTxt, 4), " not", false) == 0)
			{
				throw new Exception(GetText(1798));
			}          
          
			// Control that there is an even number of qoutes
			FindQoute(txt, "\"");
			// FindQoute has already set dblQoute, so its return value is not needed here.
			if (dblQoute == false)
			{
				throw new Exception(GetText(1799));
			}

			// ###### Check if there are any and / or / not operators, if not an and is added between the words.     
			bool isHv_Ops = true;
			orgTxt = Strings.LCase(txt);
			string cond;
			int pos = 1;
			while (pos <= Strings.Len(orgTxt))
			{
				// GetStr moves pos forward itself, so this loop always ends.
				cond = GetStr(orgTxt, ref pos);
				if (Operators.CompareString(cond, "and", false) == 0 | Operators.CompareString(cond, "or", false) == 0 | Operators.CompareString(cond, "not", false) == 0)
				{
					isHv_Ops = false;
				}
			}
			// ###### Check end

			// Remove possible invBreakReturns
			string mCrLf = Constants.vbCrLf;
			string mLf = Constants.vbLf;
			txt = Strings.Replace(txt, mCrLf, " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
			txt = Strings.Replace(txt, mLf, " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
			txt = Strings.LCase(txt);
		
			// Only zero versus non-zero is used. Zero means the first condition, which may not be
			// an operator, and no "and" is added in front of it.
			long cCnt = 0; // Counts the number of conditions given, to check avainst the not implementation
			pos = 1;
			xmlSrch.AddCol(colName, 0, xmlSearch.compareType.xsDefault);
			while (pos <= Strings.Len(txt))
			{
				// Reset for every token, so the check after the loop looks only at the last token.
				// It passes only when that token was a value or a ")".
				isBrk = false; // Collects if there are any brackets
				cond = GetStr(txt, ref pos);

				// All single ' or replaced with '', to work in sql 
				cond = Strings.Replace(cond, "'", "''", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
				// ReplaceWildcard also turns the special characters into spaces and "?" into "_".
				if (Operators.CompareString(cond, ",", false) != 0)
					cond = ReplaceWildcard(ref cond);

				if (cond == null)
				{
					// Do nothing
				}
				else
				{
					// A query may not start with an operator.
					if (cCnt == 0 & (Operators.CompareString(cond, "and", false) == 0 | Operators.CompareString(cond, "or", false) == 0 | Operators.CompareString(cond, "not", false) == 0))
					{
						throw new Exception(GetText(1800));
					}

					// Add an and to condition where there are spaces and no und operators
					if (!(cCnt == 0) & isHv_Ops)
					{
						xmlSrch.AddOp("and", pos);
					}

					cCnt = cCnt + 1;
					switch (cond)
					{
						case "(":
							// fctLvl counts the brackets opened inside a "near" function. The
							// function is closed when they are balanced again.
							if (isFct) // Inside a function
							{
								fctLvl = fctLvl + 1;
							}
							xmlSrch.AddBrk(pos);
							break;
						case ")":
							isBrk = true;
							xmlSrch.CloseBrk();
							if (isFct)
							{
								fctLvl = fctLvl - 1;
								if (fctLvl == 0)
								{
									xmlSrch.CloseFct();
									// isFct is cleared only when the function's brackets are balanced.
									isFct = false;
								}
							}
							break;
						case "and":
						case "not":
						case "or":
						case ",":
							if (Operators.CompareString(cond, "not", false) == 0)
							{
								usingNot = true;
							}
							xmlSrch.AddOp(cond, pos);
							break;
						case "near":
							isFct = true;
							xmlSrch.AddFct(cond, pos);
							break;
						default: // anything else
							isBrk = true;

							// Check for wildcards with only one other char left
							if (Strings.Len(cond) == 2 & Strings.InStr(cond, "*", Microsoft.VisualBasic.CompareMethod.Binary) >= 1)
							{
								throw new Exception(GetText(379) + " " + Constants.vbCrLf + "> " + cond + " <");
							}                      

							// Check for stop words
							if (!ignoreStopWrd  && StoppWordList.IsStpWrd(cond) && !isFct)
							{
								throw new Exception(GetText(381) + cond + GetText(382));
							}
							xmlSrch.AddVal(cond, pos, cmpType);
							break;
					}
				}
			}

			// If no conditions where written.
			xmlSrch.CloseCol();
			// Raised after CloseCol, so the column is already closed in xmlSrch when this
			// exception is thrown.
			if (isBrk == false)
			{
				throw new Exception(GetText(383) + " " + GetText(384));
			}
		}

		// Returns the word for the position pos
		// Brackets and commas are returned as single words.
		private string GetStr(string cond, ref int pos)
		{
			int t;
			string str = "";
			// Check for spaces
			while (Operators.CompareString(Strings.Mid(cond, pos, 1), " ", false) == 0)
			{
				pos = pos + 1;
			}

			// Get word between " "
			if (Operators.CompareString(Strings.Mid(cond, pos, 1), Strings.Chr(34).ToString(), false) == 0)
			{
				t = Strings.InStr(pos + 1, cond, Strings.Chr(34).ToString(), Microsoft.VisualBasic.CompareMethod.Binary); // The end of this word
				if (t == 0)
				{
					t = Strings.Len(cond);
				}
				// For example, "\"red car\" x" with pos 1 gives t = 9, returns "red car" and sets
				// pos to 10.
				str = Strings.Mid(cond, pos + 1, t - pos - 1);
				pos = t + 1;
				return str;
			}

			// Find the next space
			int c = Strings.Len(cond);
			int startPos = pos; // Need to figure out how much was kut off
				
				for (t = startPos; t <= c; t++)
				{
					string tc = Strings.Mid(cond, t,1);
					switch (tc)
					{
						case " ":
							str = Strings.Mid(cond, pos, t - pos);
							str = Strings.Trim(str);
							pos = t + 1;
							return str;
						case "(":
						case ")":
						case ",":
							// A bracket or comma at the start of a token becomes its own
							// one-character token. Otherwise the word before it is returned, and
							// pos stays on the bracket so it is read on the next call. For
							// example, "abc)" gives "abc" and then ")".
							if (t == pos) // It is the first
							{
								str = Strings.Mid(cond, pos,1);
								pos = t + 1;
							}
							else
							{
								str = Strings.Mid(cond, pos, t - pos);
								pos = t;
							}
							str = Strings.Trim(str);
							return str;
					}
				}

				// Catch a single word string with no spaces.
				str = Strings.Trim(str);
				// The for loop has already moved t past the end, so pos ends beyond the text and
				// the caller's loop stops.
				str = Strings.Mid(cond, pos);
			pos = t + 1;

			return str;
		}

        // Remove all special chars except [ because * may have been replaced
        private string RemoveSpecChar(string txt)
        {
			// These files are added to the xslt file as well
            txt = Strings.Replace(txt, ",", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "!", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            
            if (!isAss)
                txt = Strings.Replace(txt, "§", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            
            txt = Strings.Replace(txt, "$", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

            // Extra for invblHv for since analysis code has them
            if (!isAss)
                txt = Strings.Replace(txt, "&", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

            // Further
            txt = Strings.Replace(txt, "#", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "%", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "/", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "=", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "'", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "<", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, ">", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "|", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, ";", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, ".", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, ":", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            txt = Strings.Replace(txt, "_", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
            if (!isAss)
                txt = Strings.Replace(txt, "+", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

            return txt;
        }

		// #################### GET xml ####################

        public string GetSource()
        {
            return xmlSrch.GetSource();
        }

        public void SetSource(string xmlSrc)
        {
            xmlSrch.SetSource(xmlSrc);
        }

		// Replaces wild cards from ? to _
		private string ReplaceWildcard(ref string txt)
		{
			// Special characters are removed before "?" becomes "_". This way the "_" made here
			// survives, while a typed "_" has already turned into a space.
			txt = RemoveSpecChar(txt);
			txt = Strings.Replace(txt, "?", "_", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

			return txt;
		}

		// Checks that the qoute signs come in pairs.
		private bool FindQoute(string txt, string qoute)
		{
			dblQoute = true; // Default
			
			// Find first qoute sign
			int start = Strings.InStr(txt, qoute, Microsoft.VisualBasic.CompareMethod.Binary);
			if (start == 0)
			{
				dblQoute = true;
				return false;
			}
			// Find next qoute sign
			int slutQt = Strings.InStr(start + 1, txt, qoute, Microsoft.VisualBasic.CompareMethod.Binary); // Ska vara denna som inte existerar
			if (slutQt == 0)
			{
				dblQoute = false;
				return false;
			}

			// Kollar efter fler qoutes i strängen
			FindQoute(Strings.Mid(txt, slutQt + 1), qoute);
			return dblQoute;
		}

        /// <summary>
        /// Helper fucntion (class not derived from a combaseclass)
        /// </summary>
        private string GetText(long inLgId)
        {
            // The numbers are text ids for user messages in the current language.
            return LocalisationDb.GetLng(inLgId);
        }
		// #################### foundation ####################
		public string Source
		{
			get
			{
				return this.GetSource();
			}
		}

		public override string ToString()
		{
			return this.GetSource();
		}

		// Returns an xml where only the first field / or/ and is defined
		// Created for use in DepList to show parts of the query
		public string GetFirstFieldXml()
		{
			return xmlSrch.GetFirstFieldXml();
		}
	}
}
