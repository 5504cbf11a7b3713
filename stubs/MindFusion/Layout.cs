// Plain stand-in for MindFusion.Diagramming.Layout, written for the calls of 024_SIPFamilyChart and
// 038_SIPCitationTree: simple layered, grid and swimlane arrangements of the nodes that do not
// ignore layout. Nodes never overlap; IgnoreNodeSize, SplitLayers, SplitGraph, RandomSeed,
// Iterations and CustomSortOrder are kept but do not change the result.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using MindFusion.Layout;

namespace MindFusion.Diagramming.Layout
{
    public enum Orientation { Horizontal, Vertical }

    public class LayoutStatistics
    {
        public Dictionary<DiagramNode, int> NodeLayerIndices { get; } = new Dictionary<DiagramNode, int>();
    }

    static class Arranging
    {
        internal static List<DiagramNode> Nodes(Diagram d) => d.Nodes.Where(n => !n.IgnoreLayout).ToList();

        internal static float Along(RectangleF r, bool vertical) => vertical ? r.Height : r.Width;

        internal static float Across(RectangleF r, bool vertical) => vertical ? r.Width : r.Height;

        /// <summary>Places a node by its position along the flow and across it.</summary>
        internal static void Place(DiagramNode n, bool vertical, float along, float across)
        {
            if (vertical) n.Move(across, along); else n.Move(along, across);
        }
    }

    /// <summary>
    /// Layers follow the links (a node sits one layer after the deepest node linking to it); layers
    /// run top to bottom (Vertical) or left to right (Horizontal), ordered once by the positions of
    /// the nodes that link into them, and centred on each other.
    /// </summary>
    public class LayeredLayout
    {
        public Orientation Orientation { get; set; } = Orientation.Vertical;
        public float NodeDistance { get; set; } = 20;
        public float LayerDistance { get; set; } = 20;
        public bool SplitLayers { get; set; }
        public bool IgnoreNodeSize { get; set; }
        public SizeF Margins { get; set; } = new SizeF(5, 5);
        public LayoutStatistics Statistics { get; private set; } = new LayoutStatistics();

        public bool Arrange(Diagram diagram)
        {
            var nodes = Arranging.Nodes(diagram);
            var set = new HashSet<DiagramNode>(nodes);
            var links = diagram.Links.Where(l => set.Contains(l.Origin) && set.Contains(l.Destination) && l.Origin != l.Destination).ToList();
            var layer = nodes.ToDictionary(n => n, n => 0);
            // Longest path from the sources; at most one pass a node, so a cycle ends too.
            for (int pass = 0; pass < nodes.Count; pass++)
            {
                bool changed = false;
                foreach (var l in links)
                    if (layer[l.Destination] < layer[l.Origin] + 1 && layer[l.Origin] + 1 < nodes.Count)
                    {
                        layer[l.Destination] = layer[l.Origin] + 1;
                        changed = true;
                    }
                if (!changed) break;
            }
            var layers = nodes.GroupBy(n => layer[n]).OrderBy(g => g.Key).Select(g => g.ToList()).ToList();
            for (int i = 1; i < layers.Count; i++)
            {
                var above = layers[i - 1];
                var current = layers[i];
                double Key(DiagramNode n)
                {
                    var from = n.IncomingLinks.Where(l => above.Contains(l.Origin)).Select(l => (double)above.IndexOf(l.Origin)).ToList();
                    return from.Count > 0 ? from.Average() : current.IndexOf(n);
                }
                layers[i] = current.OrderBy(Key).ToList();
            }

            bool vertical = Orientation == Orientation.Vertical;
            var widths = layers.Select(ls => ls.Sum(n => Arranging.Across(n.Bounds, vertical)) + NodeDistance * (ls.Count - 1)).ToList();
            float widest = widths.Count > 0 ? widths.Max() : 0;
            float along = vertical ? Margins.Height : Margins.Width;
            Statistics = new LayoutStatistics();
            for (int i = 0; i < layers.Count; i++)
            {
                float across = (vertical ? Margins.Width : Margins.Height) + (widest - widths[i]) / 2;
                float thickness = layers[i].Max(n => Arranging.Along(n.Bounds, vertical));
                foreach (var n in layers[i])
                {
                    Arranging.Place(n, vertical, along + (thickness - Arranging.Along(n.Bounds, vertical)) / 2, across);
                    across += Arranging.Across(n.Bounds, vertical) + NodeDistance;
                    Statistics.NodeLayerIndices[n] = i;
                }
                along += thickness + LayerDistance;
            }
            diagram.OnChanged();
            return true;
        }
    }

    /// <summary>
    /// Nodes in square cells of GridSize (larger where a node is larger), row by row, in the order a
    /// walk along the links meets them, so that linked nodes come near each other.
    /// </summary>
    public class GridLayout
    {
        public float GridSize { get; set; } = 100;
        public int RandomSeed { get; set; }
        public int Iterations { get; set; }
        public bool SplitGraph { get; set; }
        public SizeF Margins { get; set; } = new SizeF(5, 5);

        public bool Arrange(Diagram diagram)
        {
            var nodes = Arranging.Nodes(diagram);
            if (nodes.Count == 0) return true;
            var set = new HashSet<DiagramNode>(nodes);
            var order = new List<DiagramNode>();
            foreach (var start in nodes)
            {
                if (order.Contains(start)) continue;
                var queue = new Queue<DiagramNode>();
                queue.Enqueue(start);
                order.Add(start);
                while (queue.Count > 0)
                {
                    var n = queue.Dequeue();
                    foreach (var m in n.OutgoingLinks.Select(l => l.Destination).Concat(n.IncomingLinks.Select(l => l.Origin)))
                        if (set.Contains(m) && !order.Contains(m))
                        {
                            order.Add(m);
                            queue.Enqueue(m);
                        }
                }
            }
            int columns = (int)Math.Ceiling(Math.Sqrt(order.Count));
            float cellW = Math.Max(GridSize, order.Max(n => n.Bounds.Width) + 20);
            float cellH = Math.Max(GridSize, order.Max(n => n.Bounds.Height) + 20);
            for (int i = 0; i < order.Count; i++)
            {
                var b = order[i].Bounds;
                order[i].Move(Margins.Width + (i % columns) * cellW + (cellW - b.Width) / 2,
                              Margins.Height + (i / columns) * cellH + (cellH - b.Height) / 2);
            }
            diagram.OnChanged();
            return true;
        }
    }

    /// <summary>
    /// Lanes by the node's Lane trait in ascending order: columns left to right (Horizontal) or rows
    /// top to bottom (Vertical). In a lane the nodes stack across it by Track (nodes without one
    /// first), NodeDistance apart between tracks and a quarter of it within a track.
    /// </summary>
    public class SwimlaneLayout
    {
        public Orientation Orientation { get; set; } = Orientation.Horizontal;
        public float NodeDistance { get; set; } = 20;
        public float LaneDistance { get; set; } = 20;
        public SizeF Margins { get; set; } = new SizeF(5, 5);
        public bool CustomSortOrder { get; set; }

        static int Trait(DiagramNode n, SwimlaneLayoutTraits t, int none) =>
            n.LayoutTraits.TryGetValue(t, out var v) && v != null ? Convert.ToInt32(v) : none;

        public bool Arrange(Diagram diagram)
        {
            var nodes = Arranging.Nodes(diagram);
            // Lanes run along x for Horizontal: the lane's width is across the flow of its stack.
            bool stackDown = Orientation == Orientation.Horizontal;
            float laneAt = stackDown ? Margins.Width : Margins.Height;
            foreach (var lane in nodes.GroupBy(n => Trait(n, SwimlaneLayoutTraits.Lane, 0)).OrderBy(g => g.Key))
            {
                var stack = lane.Select((n, i) => (n, i)).OrderBy(x => Trait(x.n, SwimlaneLayoutTraits.Track, -1)).ThenBy(x => x.i).Select(x => x.n).ToList();
                float laneSize = stack.Max(n => stackDown ? n.Bounds.Width : n.Bounds.Height);
                float at = stackDown ? Margins.Height : Margins.Width;
                for (int i = 0; i < stack.Count; i++)
                {
                    var n = stack[i];
                    var b = n.Bounds;
                    if (i > 0)
                        at += Trait(n, SwimlaneLayoutTraits.Track, -1) == Trait(stack[i - 1], SwimlaneLayoutTraits.Track, -1) ? NodeDistance / 4 : NodeDistance;
                    if (stackDown) n.Move(laneAt + (laneSize - b.Width) / 2, at);
                    else n.Move(at, laneAt + (laneSize - b.Height) / 2);
                    at += stackDown ? b.Height : b.Width;
                }
                laneAt += laneSize + LaneDistance;
            }
            diagram.OnChanged();
            return true;
        }
    }
}
