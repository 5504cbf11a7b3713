// Plain stand-in for System.Windows.Forms.CustomTabControl, an outside closable tab control that
// 038_SIPCitationTree's tree window uses; written from that window's calls. A standard TabControl
// that, while ShowTabCloser is on, draws a closer on each tab; clicking it raises TabClosing and
// removes the tab unless a handler cancels. The style settings are kept; the tabs are drawn plainly.
using System.ComponentModel;
using System.Drawing;

namespace System.Windows.Forms
{
    public enum TabStyle { Default, Chrome }

    /// <summary>Look of the tabs; only ShowTabCloser, CloserColor, TextColor and Padding are used.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class TabStyleProvider
    {
        readonly CustomTabControl owner;
        bool showTabCloser;
        Point padding = new Point(6, 3);

        internal TabStyleProvider(CustomTabControl owner) { this.owner = owner; }

        public Color BorderColor { get; set; }
        public Color BorderColorHot { get; set; }
        public Color BorderColorSelected { get; set; }
        public Color CloserColor { get; set; } = Color.DarkGray;
        public Color CloserColorActive { get; set; } = Color.Black;
        public bool FocusTrack { get; set; }
        public bool HotTrack { get; set; }
        public ContentAlignment ImageAlign { get; set; }
        public float Opacity { get; set; } = 1;
        public int Overlap { get; set; }
        public int Radius { get; set; }
        public Color TextColor { get; set; } = SystemColors.ControlText;
        public Color TextColorDisabled { get; set; } = SystemColors.ControlDark;
        public Color TextColorSelected { get; set; } = SystemColors.ControlText;

        /// <summary>Room around a tab's text; the closer adds its own room on the right.</summary>
        public Point Padding
        {
            get => padding;
            set { padding = value; owner.ApplyStyle(); }
        }

        public bool ShowTabCloser
        {
            get => showTabCloser;
            set { showTabCloser = value; owner.ApplyStyle(); }
        }
    }

    public class CustomTabControl : TabControl
    {
        const int CloserSize = 9;

        public CustomTabControl()
        {
            DisplayStyleProvider = new TabStyleProvider(this);
        }

        public TabStyle DisplayStyle { get; set; } = TabStyle.Default;

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public TabStyleProvider DisplayStyleProvider { get; }

        /// <summary>Raised when a tab's closer is clicked, before the tab is removed.</summary>
        public event EventHandler<TabControlCancelEventArgs> TabClosing;

        internal void ApplyStyle()
        {
            if (DisplayStyleProvider == null) return;
            bool closer = DisplayStyleProvider.ShowTabCloser;
            DrawMode = closer ? TabDrawMode.OwnerDrawFixed : TabDrawMode.Normal;
            var p = DisplayStyleProvider.Padding;
            Padding = new Point(p.X + (closer ? CloserSize : 0), p.Y);
        }

        Rectangle CloserRect(int index)
        {
            var r = GetTabRect(index);
            return new Rectangle(r.Right - CloserSize - 4, r.Top + (r.Height - CloserSize) / 2, CloserSize, CloserSize);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            base.OnDrawItem(e);
            if (e.Index < 0 || e.Index >= TabPages.Count) return;
            var page = TabPages[e.Index];
            bool selected = e.Index == SelectedIndex;
            var s = DisplayStyleProvider;
            var text = Enabled ? (selected ? s.TextColorSelected : s.TextColor) : s.TextColorDisabled;
            var r = e.Bounds;
            TextRenderer.DrawText(e.Graphics, page.Text, Font, new Rectangle(r.X + 2, r.Y, r.Width - CloserSize - 8, r.Height), text,
                TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            var c = CloserRect(e.Index);
            using (var pen = new Pen(selected ? s.CloserColorActive : s.CloserColor, 1.5f))
            {
                e.Graphics.DrawLine(pen, c.Left, c.Top, c.Right, c.Bottom);
                e.Graphics.DrawLine(pen, c.Left, c.Bottom, c.Right, c.Top);
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (!DisplayStyleProvider.ShowTabCloser || e.Button != MouseButtons.Left) return;
            for (int i = 0; i < TabPages.Count; i++)
            {
                if (!CloserRect(i).Contains(e.Location)) continue;
                var page = TabPages[i];
                var args = new TabControlCancelEventArgs(page, i, false, TabControlAction.Deselecting);
                TabClosing?.Invoke(this, args);
                if (!args.Cancel && !IsDisposed) TabPages.Remove(page);
                return;
            }
        }
    }
}
