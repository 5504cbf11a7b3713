// Plain stand-in for MindFusion.Diagramming (the diagram, its nodes and links), written for the calls
// of 024_SIPFamilyChart and 038_SIPCitationTree. A diagram keeps the nodes and links the code
// creates; document units are pixels at zoom 100. Nodes are drawn as boxes with their (styled) text
// and image, links as straight or cascading lines with an arrowhead. Effects are kept, not drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using MindFusion.Drawing;
using Brush = MindFusion.Drawing.Brush;
using Pen = MindFusion.Drawing.Pen;
using SolidBrush = MindFusion.Drawing.SolidBrush;

namespace MindFusion.Diagramming
{
    public struct Thickness
    {
        public float Left, Top, Right, Bottom;
    }

    public enum LinkShape { Polyline, Cascading }

    public enum ArrowHeads { Triangle, PointerArrow }

    /// <summary>Which side ResizeToFitText should keep; the plain nodes here only grow to fit.</summary>
    public enum FitSize { KeepRatio = 0, KeepWidth = 1, KeepHeight = 2, KeepShape = 3 }

    [Flags]
    public enum AdjustmentHandles { Move = 1 }

    /// <summary>What the mouse does in a view. 8 is ScrollingZooming, which 024 sets by number.</summary>
    public enum Behavior { DoNothing = 0, LinkShapes = 1, Design = 2, Magnify = 3, ScrollingZooming = 8 }

    public enum AutoResize { None, AllDirections }

    public sealed class Shape
    {
        internal Shape() { }
    }

    public static class Shapes
    {
        public static Shape Rectangle { get; } = new Shape();
    }

    /// <summary>Where links leave and enter a node; Nothing means the border towards the other end.</summary>
    public sealed class AnchorPattern
    {
        internal readonly bool Vertical;

        AnchorPattern(bool vertical) { Vertical = vertical; }

        public static AnchorPattern TopInBottomOut { get; } = new AnchorPattern(true);
        public static AnchorPattern LeftInRightOut { get; } = new AnchorPattern(false);
    }

    public abstract class NodeEffect { }

    public class GlassEffect : NodeEffect { }

    public class SmoothShadowEffect : NodeEffect { }

    public class AeroEffect : NodeEffect
    {
        public float Opacity { get; set; }
        public Color ShadeColor { get; set; }
    }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(DiagramNode node, MouseButtons mouseButton)
        {
            Node = node;
            MouseButton = mouseButton;
        }

        public DiagramNode Node { get; }
        public MouseButtons MouseButton { get; }
    }

    /// <summary>Items of a diagram in the order they were added; an item is held once.</summary>
    public class ItemCollection<T> : IEnumerable<T> where T : DiagramItem
    {
        internal readonly List<T> List = new List<T>();
        readonly Diagram diagram;

        internal ItemCollection(Diagram diagram) { this.diagram = diagram; }

        public int Count => List.Count;

        public T this[int index] => List[index];

        public void Add(T item)
        {
            if (List.Contains(item)) return;
            List.Add(item);
            item.Parent = diagram;
            diagram.Added(item);
            diagram.OnChanged();
        }

        public bool Contains(T item) => List.Contains(item);

        public IEnumerator<T> GetEnumerator() => List.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => List.GetEnumerator();
    }

    public class Factory
    {
        readonly Diagram diagram;

        internal Factory(Diagram diagram) { this.diagram = diagram; }

        public ShapeNode CreateShapeNode(float x, float y, float width, float height)
        {
            var node = new ShapeNode { Bounds = new RectangleF(x, y, width, height) };
            diagram.Nodes.Add(node);
            return node;
        }

        public DiagramLink CreateDiagramLink(DiagramNode origin, DiagramNode destination)
        {
            var link = new DiagramLink(origin, destination);
            diagram.Links.Add(link);
            return link;
        }
    }

    public class Diagram
    {
        float margin = 10;

        public Diagram()
        {
            Factory = new Factory(this);
            Nodes = new ItemCollection<DiagramNode>(this);
            Links = new ItemCollection<DiagramLink>(this);
        }

        public Factory Factory { get; }
        public ItemCollection<DiagramNode> Nodes { get; }
        public ItemCollection<DiagramLink> Links { get; }
        public Brush BackBrush { get; set; } = new SolidBrush(Color.White);
        public bool EnableEmbossEffects { get; set; }
        /// <summary>
        /// This value is only kept. No expand or collapse buttons are drawn or handled here,
        /// whereas MindFusion shows them on expandable nodes.
        /// </summary>
        public bool NodesExpandable { get; set; }
        public List<NodeEffect> NodeEffects { get; } = new List<NodeEffect>();
        public AutoResize AutoResize { get; set; }

        public event EventHandler<NodeEventArgs> NodeClicked;
        public event EventHandler<NodeEventArgs> NodeDoubleClicked;

        /// <summary>Raised when items are added, removed, moved or restyled; views repaint on it.</summary>
        internal event EventHandler Changed;

        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        internal void Added(DiagramItem item)
        {
            if (item is DiagramLink link)
            {
                link.Origin.OutgoingLinks.Add(link);
                link.Destination.IncomingLinks.Add(link);
            }
        }

        public void ClearAll()
        {
            Nodes.List.Clear();
            Links.List.Clear();
            OnChanged();
        }

        /// <summary>The first link whose Tag equals tag (numbers compare by value).</summary>
        public DiagramLink FindLink(object tag) => Links.FirstOrDefault(l => SameValue(l.Tag, tag));

        /// <summary>The first node whose Tag equals tag (numbers compare by value).</summary>
        public DiagramNode FindNode(object tag) => Nodes.FirstOrDefault(n => SameValue(n.Tag, tag));

        public DiagramNode FindNodeById(object id) => Nodes.FirstOrDefault(n => SameValue(n.Id, id));

        static bool SameValue(object a, object b)
        {
            if (Equals(a, b)) return true;
            if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
            {
                try { return Convert.ToDecimal(a) == Convert.ToDecimal(b); }
                catch (Exception) { return false; }
            }
            return false;
        }

        /// <summary>The topmost visible node, else link, at a document point.</summary>
        public DiagramItem GetItemAt(PointF point, bool excludeLocked)
        {
            for (int i = Nodes.Count - 1; i >= 0; i--)
            {
                var n = Nodes[i];
                if (n.Visible && !(excludeLocked && n.Locked) && n.Bounds.Contains(point)) return n;
            }
            return Links.LastOrDefault(l => l.Visible && !(excludeLocked && l.Locked) && l.IsNear(point));
        }

        internal DiagramNode GetNodeAt(PointF point) => GetItemAt(point, false) as DiagramNode;

        /// <summary>The document's extent follows its items, with this margin around them.</summary>
        public void ResizeToFitItems(float margin, bool onlyVisible)
        {
            // Unlike MindFusion, which resizes the diagram's Bounds to enclose its items, this
            // stub only keeps the margin. ContentBounds is computed again from the visible items
            // on each call, so onlyVisible is ignored.
            this.margin = margin;
            OnChanged();
        }

        /// <summary>The area the visible items cover, with the margin around it.</summary>
        internal RectangleF ContentBounds()
        {
            RectangleF r = RectangleF.Empty;
            foreach (var n in Nodes.Where(n => n.Visible))
                r = r.IsEmpty ? n.Bounds : RectangleF.Union(r, n.Bounds);
            foreach (var l in Links.Where(l => l.Visible))
                foreach (var p in l.Points())
                    r = r.IsEmpty ? new RectangleF(p, SizeF.Empty) : RectangleF.Union(r, new RectangleF(p, new SizeF(0.01f, 0.01f)));
            if (r.IsEmpty) return r;
            r.Inflate(margin, margin);
            return r;
        }

        /// <summary>The whole diagram as a picture, two pixels a document unit.</summary>
        public Bitmap CreateImage()
        {
            const float scale = 2;
            var r = ContentBounds();
            if (r.IsEmpty) r = new RectangleF(0, 0, 10, 10);
            var bmp = new Bitmap((int)Math.Ceiling(r.Width * scale), (int)Math.Ceiling(r.Height * scale));
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.ScaleTransform(scale, scale);
                g.TranslateTransform(-r.X, -r.Y);
                Draw(g, r);
            }
            return bmp;
        }

        internal void Draw(Graphics g, RectangleF area)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            using (var back = BackBrush?.Create(area))
                if (back != null) g.FillRectangle(back, area);
            foreach (var l in Links.List.ToArray()) if (l.Visible) l.Draw(g);
            foreach (var n in Nodes.List.ToArray()) if (n.Visible) n.Draw(g);
        }

        internal void RaiseNodeClicked(DiagramNode node, MouseButtons button) => NodeClicked?.Invoke(this, new NodeEventArgs(node, button));

        internal void RaiseNodeDoubleClicked(DiagramNode node, MouseButtons button) => NodeDoubleClicked?.Invoke(this, new NodeEventArgs(node, button));

        /// <summary>A font for text that has none of its own.</summary>
        internal static readonly Font DefaultFont = new Font("Arial", 10, GraphicsUnit.World);

        /// <summary>Graphics to measure text in document units.</summary>
        internal static readonly Graphics Measure = Graphics.FromImage(new Bitmap(1, 1));
    }

    public abstract class DiagramItem
    {
        string text = "";
        bool visible = true;
        Pen pen;
        Brush brush;

        public Diagram Parent { get; internal set; }
        public object Id { get; set; }
        public object Tag { get; set; }
        public string ToolTip { get; set; } = "";
        public Brush TextBrush { get; set; }
        public bool Locked { get; set; }

        public string Text { get => text; set { text = value ?? ""; Changed(); } }
        public bool Visible { get => visible; set { visible = value; Changed(); } }
        public Pen Pen { get => pen; set { pen = value; Changed(); } }
        public Brush Brush { get => brush; set { brush = value; Changed(); } }

        internal void Changed() => Parent?.OnChanged();

        internal abstract void Draw(Graphics g);

        internal Color TextColor => TextBrush?.MainColor ?? Color.Black;
    }

    public abstract class DiagramNode : DiagramItem
    {
        RectangleF bounds = new RectangleF(0, 0, 40, 30);

        public RectangleF Bounds { get => bounds; set { bounds = value; Changed(); } }
        public List<DiagramLink> IncomingLinks { get; } = new List<DiagramLink>();
        public List<DiagramLink> OutgoingLinks { get; } = new List<DiagramLink>();
        public bool IgnoreLayout { get; set; }
        public bool Obstacle { get; set; }
        public AdjustmentHandles EnabledHandles { get; set; } = AdjustmentHandles.Move;
        public AnchorPattern AnchorPattern { get; set; }

        /// <summary>Values layouts read, keyed by trait (e.g. MindFusion.Layout.SwimlaneLayoutTraits.Lane).</summary>
        public Dictionary<object, object> LayoutTraits { get; } = new Dictionary<object, object>();

        public RectangleF GetBounds() => bounds;

        public void Move(float x, float y) => Bounds = new RectangleF(x, y, bounds.Width, bounds.Height);

        public void Resize(float width, float height) => Bounds = new RectangleF(bounds.X, bounds.Y, width, height);

        /// <summary>Links of the node take their ends from its current place again.</summary>
        public void ReassignAnchorPoints()
        {
            foreach (var l in IncomingLinks.Concat(OutgoingLinks).ToArray()) l.ReassignAnchorPoints();
        }

        internal PointF Center => new PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2);
    }

    public class ShapeNode : DiagramNode
    {
        Image image;

        public Shape Shape { get; set; } = Shapes.Rectangle;
        public bool EnableStyledText { get; set; }
        public bool PolygonalTextLayout { get; set; }
        public bool Transparent { get; set; }
        public bool RotateText { get; set; }
        public Font Font { get; set; }
        public StringFormat TextFormat { get; set; }
        public Thickness TextPadding { get; set; }
        public Image Image { get => image; set { image = value; Changed(); } }
        public ImageAlign ImageAlign { get; set; }

        Font UsedFont => Font ?? Diagram.DefaultFont;

        public void ResizeToFitText() => ResizeToFitText(FitSize.KeepRatio);

        /// <summary>
        /// Grows the node until its text (unwrapped), padding and image fit; a node that already
        /// holds its text keeps its size, whichever side fit names.
        /// </summary>
        public void ResizeToFitText(FitSize fit)
        {
            var size = StyledText.Measure(Text, EnableStyledText, UsedFont);
            float w = size.Width + TextPadding.Left + TextPadding.Right + (image != null ? image.Width + 2 : 0);
            float h = size.Height + TextPadding.Top + TextPadding.Bottom;
            var b = Bounds;
            Bounds = new RectangleF(b.X, b.Y, Math.Max(w, b.Width), Math.Max(h, b.Height));
        }

        internal override void Draw(Graphics g)
        {
            var b = Bounds;
            if (!Transparent)
            {
                using (var fill = (Brush ?? new SolidBrush(Color.White)).Create(b)) g.FillRectangle(fill, b);
                using (var p = Pen?.Create() ?? new System.Drawing.Pen(Color.Black, 0)) g.DrawRectangle(p, b.X, b.Y, b.Width, b.Height);
            }
            var textArea = new RectangleF(b.X + TextPadding.Left, b.Y + TextPadding.Top,
                b.Width - TextPadding.Left - TextPadding.Right, b.Height - TextPadding.Top - TextPadding.Bottom);
            if (image != null)
            {
                float iy = b.Y + (b.Height - image.Height) / 2;
                float ix = ImageAlign == ImageAlign.MiddleRight ? b.Right - image.Width - 2 : b.X + (b.Width - image.Width) / 2;
                g.DrawImage(image, ix, iy, image.Width, image.Height);
                if (ImageAlign == ImageAlign.MiddleRight) textArea.Width -= image.Width + 2;
            }
            // The text is laid out line by line without wrapping, so a line longer than the text
            // area runs past it. MindFusion wraps node text inside the node's bounds.
            StyledText.Draw(g, Text, EnableStyledText, UsedFont, TextColor, textArea, TextFormat);
        }
    }

    public class DiagramLink : DiagramItem
    {
        bool fixedPoints;

        internal DiagramLink(DiagramNode origin, DiagramNode destination)
        {
            Origin = origin;
            Destination = destination;
        }

        public DiagramNode Origin { get; }
        public DiagramNode Destination { get; }
        public LinkShape Shape { get; set; }
        public Pen HeadPen { get; set; }
        public Brush HeadBrush { get; set; }
        public Brush ShadowBrush { get; set; }
        public float HeadShapeSize { get; set; } = 5;
        /// <summary>
        /// This value is ignored when drawing: this stub always fills a triangle at the
        /// destination. MindFusion draws the named head, such as a pointer arrow for PointerArrow.
        /// </summary>
        public ArrowHeads HeadShape { get; set; }
        public float ShadowOffsetX { get; set; }
        public float ShadowOffsetY { get; set; }
        /// <summary>
        /// This value is only kept and never read. MindFusion routes such a link around obstacle
        /// nodes, while this stub draws it between its anchor points, or through ControlPoints
        /// after UpdateFromPoints.
        /// </summary>
        public bool AutoRoute { get; set; }

        /// <summary>Points the caller sets; UpdateFromPoints makes the link follow them.</summary>
        public List<PointF> ControlPoints { get; } = new List<PointF>();

        public void UpdateFromPoints(bool updateGroups, bool updateSegments)
        {
            // The updateGroups and updateSegments arguments are ignored here, whereas MindFusion
            // uses them to move attached items and to update the link's segment count. With fewer
            // than two control points, the link keeps following its nodes.
            fixedPoints = ControlPoints.Count >= 2;
            Changed();
        }

        /// <summary>The link's ends follow its nodes again.</summary>
        public void ReassignAnchorPoints()
        {
            fixedPoints = false;
            Changed();
        }

        /// <summary>The points the link runs through, from origin to destination.</summary>
        internal PointF[] Points()
        {
            if (fixedPoints) return ControlPoints.ToArray();
            var from = Origin.Center;
            var to = Destination.Center;
            var o = Origin.Bounds;
            var d = Destination.Bounds;
            PointF a, z;
            bool vertical;
            if (Origin.AnchorPattern != null)
            {
                vertical = Origin.AnchorPattern.Vertical;
                a = vertical ? new PointF(from.X, o.Bottom) : new PointF(o.Right, from.Y);
            }
            else
            {
                vertical = Math.Abs(to.Y - from.Y) >= Math.Abs(to.X - from.X);
                a = BorderPoint(o, to);
            }
            if (Destination.AnchorPattern != null)
                z = Destination.AnchorPattern.Vertical ? new PointF(to.X, d.Top) : new PointF(d.Left, to.Y);
            else
                z = BorderPoint(d, from);
            if (Shape != LinkShape.Cascading) return new[] { a, z };
            return vertical
                ? new[] { a, new PointF(a.X, (a.Y + z.Y) / 2), new PointF(z.X, (a.Y + z.Y) / 2), z }
                : new[] { a, new PointF((a.X + z.X) / 2, a.Y), new PointF((a.X + z.X) / 2, z.Y), z };
        }

        /// <summary>Where the line from the rectangle's centre towards a point leaves the rectangle.</summary>
        static PointF BorderPoint(RectangleF r, PointF towards)
        {
            var c = new PointF(r.X + r.Width / 2, r.Y + r.Height / 2);
            float dx = towards.X - c.X, dy = towards.Y - c.Y;
            if (dx == 0 && dy == 0) return c;
            float sx = dx == 0 ? float.MaxValue : (r.Width / 2) / Math.Abs(dx);
            float sy = dy == 0 ? float.MaxValue : (r.Height / 2) / Math.Abs(dy);
            float s = Math.Min(Math.Min(sx, sy), 1);
            return new PointF(c.X + dx * s, c.Y + dy * s);
        }

        internal bool IsNear(PointF p)
        {
            var pts = Points();
            for (int i = 1; i < pts.Length; i++)
                if (Distance(p, pts[i - 1], pts[i]) <= 3) return true;
            return false;
        }

        static float Distance(PointF p, PointF a, PointF b)
        {
            float dx = b.X - a.X, dy = b.Y - a.Y;
            float len = dx * dx + dy * dy;
            float t = len == 0 ? 0 : Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len));
            float x = a.X + t * dx - p.X, y = a.Y + t * dy - p.Y;
            return (float)Math.Sqrt(x * x + y * y);
        }

        internal override void Draw(Graphics g)
        {
            if (!Origin.Visible || !Destination.Visible) return;
            var pts = Points();
            if (pts.Length < 2) return;
            using (var p = Pen?.Create() ?? new System.Drawing.Pen(Color.Black, 0))
                g.DrawLines(p, pts);
            // Arrowhead at the destination, along the last segment.
            PointF tip = pts[pts.Length - 1], before = pts[pts.Length - 2];
            float dx = tip.X - before.X, dy = tip.Y - before.Y;
            float len = (float)Math.Sqrt(dx * dx + dy * dy);
            if (len > 0)
            {
                float s = HeadShapeSize, ux = dx / len, uy = dy / len;
                var head = new[]
                {
                    tip,
                    new PointF(tip.X - ux * s - uy * s / 2, tip.Y - uy * s + ux * s / 2),
                    new PointF(tip.X - ux * s + uy * s / 2, tip.Y - uy * s - ux * s / 2),
                };
                var color = HeadBrush?.MainColor ?? HeadPen?.Brush?.MainColor ?? Pen?.Brush?.MainColor ?? Color.Black;
                using (var fill = new System.Drawing.SolidBrush(color)) g.FillPolygon(fill, head);
            }
            if (Text.Length > 0)
            {
                int i = (pts.Length - 1) / 2;
                var mid = new PointF((pts[i].X + pts[i + 1].X) / 2, (pts[i].Y + pts[i + 1].Y) / 2);
                using (var b = new System.Drawing.SolidBrush(TextColor))
                    g.DrawString(Text, Diagram.DefaultFont, b, mid);
            }
        }
    }

    /// <summary>
    /// Text with the tags &lt;b&gt;, &lt;i&gt;, &lt;u&gt; and &lt;color=#RRGGBB&gt; (each with its closing
    /// tag), laid out line by line without wrapping.
    /// </summary>
    static class StyledText
    {
        sealed class Run
        {
            public string Text;
            public FontStyle Style;
            public Color? Color;
        }

        static List<List<Run>> Parse(string text, bool styled)
        {
            var lines = new List<List<Run>>();
            var style = FontStyle.Regular;
            Color? color = null;
            foreach (var line in text.Replace("\r\n", "\n").Split('\n'))
            {
                var runs = new List<Run>();
                int i = 0;
                while (i < line.Length)
                {
                    int lt = styled ? line.IndexOf('<', i) : -1;
                    int gt = lt >= 0 ? line.IndexOf('>', lt) : -1;
                    if (lt < 0 || gt < 0)
                    {
                        runs.Add(new Run { Text = line.Substring(i), Style = style, Color = color });
                        break;
                    }
                    if (lt > i) runs.Add(new Run { Text = line.Substring(i, lt - i), Style = style, Color = color });
                    string tag = line.Substring(lt + 1, gt - lt - 1).Trim().ToLowerInvariant();
                    if (tag == "b") style |= FontStyle.Bold;
                    else if (tag == "/b") style &= ~FontStyle.Bold;
                    else if (tag == "i") style |= FontStyle.Italic;
                    else if (tag == "/i") style &= ~FontStyle.Italic;
                    else if (tag == "u") style |= FontStyle.Underline;
                    else if (tag == "/u") style &= ~FontStyle.Underline;
                    else if (tag.StartsWith("color=")) color = ParseColor(tag.Substring(6));
                    else if (tag == "/color") color = null;
                    else runs.Add(new Run { Text = line.Substring(lt, gt - lt + 1), Style = style, Color = color });
                    i = gt + 1;
                }
                lines.Add(runs);
            }
            return lines;
        }

        static Color? ParseColor(string s)
        {
            s = s.Trim().TrimStart('#');
            try { return Color.FromArgb(255, Convert.ToInt32(s.Substring(0, 2), 16), Convert.ToInt32(s.Substring(2, 2), 16), Convert.ToInt32(s.Substring(4, 2), 16)); }
            catch (Exception) { return null; }
        }

        static readonly StringFormat Format = MakeFormat();

        static StringFormat MakeFormat()
        {
            var f = (StringFormat)StringFormat.GenericTypographic.Clone();
            f.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces | StringFormatFlags.NoWrap;
            return f;
        }

        static float LineHeight(Font font) => font.GetHeight(Diagram.Measure);

        static float Width(List<Run> line, Font font)
        {
            float w = 0;
            foreach (var r in line)
                using (var f = new Font(font, font.Style | r.Style))
                    w += Diagram.Measure.MeasureString(r.Text, f, PointF.Empty, Format).Width;
            return w;
        }

        internal static SizeF Measure(string text, bool styled, Font font)
        {
            var lines = Parse(text, styled);
            return new SizeF(lines.Count == 0 ? 0 : lines.Max(l => Width(l, font)) + 1, lines.Count * LineHeight(font));
        }

        internal static void Draw(Graphics g, string text, bool styled, Font font, Color color, RectangleF area, StringFormat format)
        {
            var lines = Parse(text, styled);
            float lh = LineHeight(font);
            float y = area.Y;
            var vertical = format?.LineAlignment ?? StringAlignment.Near;
            if (vertical == StringAlignment.Center) y += (area.Height - lines.Count * lh) / 2;
            else if (vertical == StringAlignment.Far) y += area.Height - lines.Count * lh;
            foreach (var line in lines)
            {
                float x = area.X;
                var horizontal = format?.Alignment ?? StringAlignment.Near;
                if (horizontal != StringAlignment.Near)
                {
                    float free = area.Width - Width(line, font);
                    x += horizontal == StringAlignment.Center ? free / 2 : free;
                }
                foreach (var r in line)
                {
                    using (var f = new Font(font, font.Style | r.Style))
                    using (var b = new System.Drawing.SolidBrush(r.Color ?? color))
                    {
                        g.DrawString(r.Text, f, b, x, y, Format);
                        x += g.MeasureString(r.Text, f, PointF.Empty, Format).Width;
                    }
                }
                y += lh;
            }
        }
    }
}

namespace MindFusion.Layout
{
    /// <summary>Keys of DiagramNode.LayoutTraits that the swimlane layout reads.</summary>
    public enum SwimlaneLayoutTraits { Lane, Track }
}
