/*
 * Plain data for one row of the document link list, filled by
 * DocumentLinkBrowserViewModel.FillLinkList. CCDocNoKd stays null when its lookup failed.
 */
using System;
using WPFCommon;
using System.Drawing;

namespace SegmentLinkBrowser.ViewModeling.DocumentLink
{
    public class DocumentLinkRow 
    {
        public Image Img { get; set; }
        public string CCDocNoKd { get; set; }
        public string Title { get; set; }
        public DateTime AddAt { get; set; }
        public string AddFrom { get; set; }
        public DateTime ChangedAt { get; set; }
        public string ChangedFrom { get; set; }
        public string Info { get; set; }
        public string Link { get; set; }
        public int linkid { get; set; }
        public int docid { get; set; }
    }
}
