// Plain stand-in for MindFusion.Drawing (pens and brushes of diagram items), written for the calls
// of 024_SIPFamilyChart and 038_SIPCitationTree; each turns into a GDI+ pen or brush when drawn.
using System;
using System.Drawing;

namespace MindFusion.Drawing
{
    public abstract class Brush
    {
        /// <summary>The colour a pen or text drawn with this brush takes.</summary>
        internal abstract Color MainColor { get; }

        internal abstract System.Drawing.Brush Create(RectangleF area);
    }

    public class SolidBrush : Brush
    {
        public SolidBrush(Color color) { Color = color; }

        public Color Color { get; set; }

        internal override Color MainColor => Color;

        internal override System.Drawing.Brush Create(RectangleF area) => new System.Drawing.SolidBrush(Color);
    }

    public class LinearGradientBrush : Brush
    {
        readonly Color color1, color2;
        readonly float angle;

        public LinearGradientBrush(Color color1, Color color2, float angle)
        {
            this.color1 = color1;
            this.color2 = color2;
            this.angle = angle;
        }

        internal override Color MainColor => color1;

        internal override System.Drawing.Brush Create(RectangleF area)
        {
            if (area.Width < 1 || area.Height < 1) return new System.Drawing.SolidBrush(color1);
            return new System.Drawing.Drawing2D.LinearGradientBrush(area, color1, color2, angle);
        }
    }

    public class Pen
    {
        public Pen(Brush brush) : this(brush, 0) { }

        public Pen(Brush brush, float width)
        {
            Brush = brush;
            Width = width;
        }

        public Brush Brush { get; set; }

        /// <summary>In document units; 0 draws one pixel wide at any zoom.</summary>
        public float Width { get; set; }

        internal System.Drawing.Pen Create() => new System.Drawing.Pen(Brush?.MainColor ?? Color.Black, Width);
    }

    /// <summary>Where a node's image sits inside the node.</summary>
    public enum ImageAlign
    {
        Center,
        MiddleRight,
    }
}
