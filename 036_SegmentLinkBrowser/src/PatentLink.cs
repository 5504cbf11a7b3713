using System;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SegmentLinkBrowser
{
    class PatentLink
    {
        public string GetPatentUrl(string patLink)
        {
            StringBuilder url = new StringBuilder("http://www.patentviewer.example/13_Data/PatentViewer.aspx?typ=1&AspxAutoDetectCookieSupport=1");

            string[] temp = null;
            string cc = "";
            string docNo = "";
            string kd = "";

            if (patLink.Contains("?family"))
            {
                url.Append("&ff=");
                patLink = patLink.Replace("?family", "");
            }

            temp = patLink.Replace("patent://", "").Split(' ');
            cc = temp[0];
            docNo = temp[1];

            if (temp.Length > 2)
            {
                kd = temp[2];                
            }

            url.Append("&cc=" + cc + "&docno=" + docNo);

            if (kd.Length > 0)
            {
                url.Append("&kd=" + kd);
            }

            return url.ToString();
        }

        public string GetPatentLink(string patNo, bool family = false)
        {
            StringBuilder link = new StringBuilder("patent://");

            //country code
            if (!patNo.Substring(2).StartsWith(" "))
            {
                // With "XY123A1", this step inserts a space after the first two characters to give
                // "XY 123A1", and the kind step below then gives "XY 123 A1".
                patNo = patNo.Insert(2, " ");
            }

            //kind
            if (Regex.IsMatch(patNo.Substring(patNo.Length - 2), "^[A-z]\\d$") &&
                !patNo.Substring(patNo.Length - 3).StartsWith(" "))
            {
                // Only a letter followed by one digit is split off as the kind, so "XY 123 B" is
                // left as typed.
                patNo = patNo.Insert(patNo.Length - 2, " ");
            }

            link.Append(patNo);
            if (family)
            {
                link.Append("?family");
            }

            return link.ToString();

        }
    }
}
