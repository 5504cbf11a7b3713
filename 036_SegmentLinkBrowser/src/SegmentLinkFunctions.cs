/*
 * Static helpers for segment links that forward to the shared SegmentLinkEditor.Default and attach
 * a display icon to each link returned. GetLinkImage produces a System.Drawing bitmap, which
 * WPFCommon.ImageConverter turns into a WPF image source. Only the list query catches exceptions;
 * adding, editing, deleting and GetSgtPms let them reach the caller.
 */
using System;
using VelneZa;
using Common.Diagnostics;
using Common.Dialogs;
using WPFCommon;
using System.Drawing;


namespace SegmentLinkBrowser
{
    public class SegmentLinkFunctions
    {

        public static int GetSgtPms(int sgtId)
        {
            return SegmentLinkEditor.Default.GetSgtPms(sgtId);
        }
        /// <summary>
        /// Gets all links for a segment.
        /// </summary>
        /// <param name="sgtId">SgtId.</param>
        /// <returns>SegmentLink[].</returns>
        public static SegmentLink[] GetAllLinksForSegment(int sgtId)
        {
            SegmentLink[] links = null;
            try
            {                
                // If the query throws, null is returned. If icon conversion throws partway
                // through, the fetched array is still returned after the dialog, and the remaining
                // links have no icon.
                links = SegmentLinkEditor.Default.GetSegmentLinks(sgtId);

                foreach (SegmentLink link in links)
                {
                    link.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(GetLinkImage(link.DocPath));
                }
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                SipDialog.Show(ex.Message);
            }

            return links;
        }

        public static SegmentLink AddLink(int sgtId, string[] infos)
        {   
            SegmentLink link = SegmentLinkEditor.Default.CreateSegmentLink(sgtId, infos);
            // The editor may return null; in that case no icon is set and null is passed on.
            if (link != null) link.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(GetLinkImage(link.DocPath));

            return link;
        }

        public static SegmentLink EditLink(string[] infos, long linkId)
        {
            SegmentLink link = SegmentLinkEditor.Default.UpdateLink(infos, linkId);
            if (link != null) link.Icon = WPFCommon.ImageConverter.ConvertImgToImageSource(GetLinkImage(link.DocPath));

            return link;
        }

        public static void DeleteLink(long linkId)
        {
            SegmentLinkEditor.Default.DeleteLink(linkId);
        }

        public static Bitmap GetLinkImage(string docPath)
        {
            // Only mail links get a built-in image here. Patent and web addresses go to the shell
            // lookup, which falls back to the generic document image if it throws.
            if (docPath.StartsWith("mailto:"))
            {
                return Properties.Resources.mail;
            }
            else
            {
                try
                {
                    return IconReader.GetFileIcon(docPath, IconReader.IconSize.Small, false).ToBitmap();
                }
                catch (Exception ex)
                {
                    ErrorReporting.ReportError(ex);
                    return Properties.Resources.document;
                } 
            }
        }
    }
}
