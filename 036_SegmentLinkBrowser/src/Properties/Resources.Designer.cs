namespace SegmentLinkBrowser.Properties
{
    /// <summary>
    /// Strongly typed access to the link browser's resources (Properties/Resources.resx).
    /// </summary>
    internal sealed class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new global::System.Resources.ResourceManager("SegmentLinkBrowser.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Drawing.Bitmap mail
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("mail"); }
        }

        internal static global::System.Drawing.Bitmap document
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("document"); }
        }

        internal static global::System.Drawing.Bitmap script
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("script"); }
        }

        internal static global::System.Drawing.Bitmap document_globe
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("document_globe"); }
        }

        internal static global::System.Drawing.Icon InvNav
        {
            get { return (global::System.Drawing.Icon)ResourceManager.GetObject("InvNav"); }
        }
    }
}
