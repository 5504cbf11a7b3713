// Plain stand-in for MindFusion.Diagramming.WinForms.DiagramView, written for the calls of
// 024_SIPFamilyChart and 038_SIPCitationTree: a control that draws its diagram at a zoom factor
// (percent) and scroll position. Dragging moves a node (Design and LinkShapes behaviour, unlocked
// nodes) or else pans; the wheel scrolls, Ctrl+wheel zooms; clicks raise the diagram's node events.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MindFusion.Diagramming.WinForms
{
    public class DiagramView : Control
    {
        Diagram diagram;
        float zoom = 100;
        bool repaintPosted;
        readonly ToolTip toolTip = new ToolTip();
        DiagramItem hovered;

        // Mouse drag state: where it started (client), the node being moved, whether it moved.
        Point downAt;
        PointF lastDoc;
        DiagramNode dragged;
        bool down, moved;

        public DiagramView()
        {
            DoubleBuffered = true;
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
            BackColor = Color.White;
        }

        public Diagram Diagram
        {
            get => diagram;
            set
            {
                if (diagram != null) diagram.Changed -= DiagramChanged;
                diagram = value;
                if (diagram != null) diagram.Changed += DiagramChanged;
                Invalidate();
            }
        }

        public Behavior Behavior { get; set; } = Behavior.Design;
        /// <summary>
        /// ShowScrollbars is only stored in this stub and no scrollbars are ever drawn, unlike
        /// MindFusion's DiagramView, which shows scroll bars when it is true; scrolling here
        /// happens only by dragging, the wheel or ScrollTo.
        /// </summary>
        public bool ShowScrollbars { get; set; }
        /// <summary>
        /// AutoScrollAmount is only stored in this stub: dragging a node towards the edge of the
        /// control does not scroll the view, unlike MindFusion's DiagramView, which auto-scrolls by
        /// this amount.
        /// </summary>
        public float AutoScrollAmount { get; set; }
        public bool UpdateTextOnZoom { get; set; }
        public float ScrollX { get; private set; }
        public float ScrollY { get; private set; }

        /// <summary>In percent: 100 draws one document unit as one pixel.</summary>
        public float ZoomFactor
        {
            get => zoom;
            set
            {
                zoom = Math.Max(1, Math.Min(2000, value));
                Invalidate();
            }
        }

        public void ZoomIn() => ZoomFactor = zoom * 1.25f;

        public void ZoomOut() => ZoomFactor = zoom / 1.25f;

        public void ScrollTo(float x, float y)
        {
            ScrollX = x;
            ScrollY = y;
            Invalidate();
        }

        /// <summary>Zooms so that the whole diagram fits the control, centred.</summary>
        public void ZoomToFit()
        {
            var r = diagram?.ContentBounds() ?? RectangleF.Empty;
            if (r.IsEmpty || ClientSize.Width < 1 || ClientSize.Height < 1) return;
            float s = Math.Min(ClientSize.Width / r.Width, ClientSize.Height / r.Height);
            zoom = s * 100;
            ScrollTo(r.X - (ClientSize.Width / s - r.Width) / 2, r.Y - (ClientSize.Height / s - r.Height) / 2);
        }

        public PointF ClientToDoc(Point point) => new PointF(point.X * 100 / zoom + ScrollX, point.Y * 100 / zoom + ScrollY);

        void DiagramChanged(object sender, EventArgs e)
        {
            if (IsDisposed || !IsHandleCreated || repaintPosted) return;
            repaintPosted = true;
            BeginInvoke((MethodInvoker)(() => { repaintPosted = false; Invalidate(); }));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.Clear(BackColor);
            if (diagram == null) return;
            float s = zoom / 100;
            e.Graphics.ScaleTransform(s, s);
            e.Graphics.TranslateTransform(-ScrollX, -ScrollY);
            var visible = new RectangleF(ScrollX, ScrollY, ClientSize.Width / s, ClientSize.Height / s);
            var content = diagram.ContentBounds();
            diagram.Draw(e.Graphics, content.IsEmpty ? visible : RectangleF.Union(content, visible));
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            down = true;
            moved = false;
            downAt = e.Location;
            lastDoc = ClientToDoc(e.Location);
            var node = diagram?.GetNodeAt(lastDoc);
            bool editing = Behavior == Behavior.Design || Behavior == Behavior.LinkShapes;
            dragged = editing && node != null && !node.Locked && (node.EnabledHandles & AdjustmentHandles.Move) != 0 ? node : null;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            var doc = ClientToDoc(e.Location);
            if (down && (moved || Math.Abs(e.X - downAt.X) + Math.Abs(e.Y - downAt.Y) > 3))
            {
                moved = true;
                if (dragged != null)
                {
                    var b = dragged.Bounds;
                    dragged.Move(b.X + doc.X - lastDoc.X, b.Y + doc.Y - lastDoc.Y);
                    dragged.ReassignAnchorPoints();
                    lastDoc = doc;
                }
                else
                {
                    ScrollTo(ScrollX - (doc.X - lastDoc.X), ScrollY - (doc.Y - lastDoc.Y));
                    lastDoc = ClientToDoc(e.Location);
                }
            }
            else if (!down && diagram != null)
            {
                var item = diagram.GetItemAt(doc, false);
                if (item != hovered)
                {
                    hovered = item;
                    toolTip.SetToolTip(this, item?.ToolTip ?? "");
                }
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            bool click = down && !moved;
            down = false;
            dragged = null;
            if (!click || diagram == null) return;
            var node = diagram.GetNodeAt(ClientToDoc(e.Location));
            if (node != null) diagram.RaiseNodeClicked(node, e.Button);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var node = diagram?.GetNodeAt(ClientToDoc(e.Location));
            if (node != null) diagram.RaiseNodeDoubleClicked(node, e.Button);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if ((ModifierKeys & Keys.Control) != 0)
            {
                if (e.Delta > 0) ZoomIn(); else ZoomOut();
                return;
            }
            float step = -e.Delta / 120f * 40 * 100 / zoom;
            if ((ModifierKeys & Keys.Shift) != 0) ScrollTo(ScrollX + step, ScrollY);
            else ScrollTo(ScrollX, ScrollY + step);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (diagram != null) diagram.Changed -= DiagramChanged;
                toolTip.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
