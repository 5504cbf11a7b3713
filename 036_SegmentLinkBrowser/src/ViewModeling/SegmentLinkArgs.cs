using VelneZa;
using System;

namespace SegmentLinkBrowser.ViewModeling
{
    /// <summary>
    /// Carries the link returned by add or edit. A null link tells the browser to reload the full
    /// list.
    /// </summary>
    public class SegmentLinkArgs : EventArgs
    {
        public SegmentLink segmentLink { get; set; }
    }

    /// <summary>
    /// Raised by the add/edit dialog with the link the server returned.
    /// </summary>
    public delegate void SegmentLinkEventHandler(object sender, SegmentLinkArgs e);
}
