// Plain stand-in for the WPF toolkit's charting controls (Chart, PieSeries), outside code that 005's
// user dashboard (AdminDashboardControl.2.xaml, code-behind AdminDashboardControl.xaml.vb) uses;
// written from those files. A Chart holds its series on one area; a PieSeries draws one slice per
// item of ItemsSource, sized by the item's DependentValuePath value, with a legend of the
// IndependentValuePath values, and, when IsSelectionEnabled, a click on a slice selects its item
// and raises SelectionChanged with that item added.
namespace System.Windows.Controls.DataVisualization.Charting
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Collections.Specialized;
    using System.Globalization;
    using System.Windows.Controls.Primitives;
    using System.Windows.Input;
    using System.Windows.Markup;
    using System.Windows.Media;

    [ContentProperty("Series")]
    public class Chart : Border
    {
        private readonly Grid _area = new Grid();

        public Chart()
        {
            Child = _area;
            Series = new SeriesCollection(_area);
        }

        public Collection<PieSeries> Series { get; }

        private sealed class SeriesCollection : Collection<PieSeries>
        {
            private readonly Grid _area;

            public SeriesCollection(Grid area)
            {
                _area = area;
            }

            protected override void InsertItem(int index, PieSeries item)
            {
                base.InsertItem(index, item);
                _area.Children.Insert(index, item);
            }

            protected override void SetItem(int index, PieSeries item)
            {
                _area.Children.RemoveAt(index);
                base.SetItem(index, item);
                _area.Children.Insert(index, item);
            }

            protected override void RemoveItem(int index)
            {
                base.RemoveItem(index);
                _area.Children.RemoveAt(index);
            }

            protected override void ClearItems()
            {
                base.ClearItems();
                _area.Children.Clear();
            }
        }
    }

    public class PieSeries : FrameworkElement
    {
        public static readonly DependencyProperty ItemsSourceProperty = DependencyProperty.Register(
            "ItemsSource", typeof(IEnumerable), typeof(PieSeries),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender,
                (d, e) => ((PieSeries)d).OnItemsSourceChanged(e.OldValue as IEnumerable, e.NewValue as IEnumerable)));

        public static readonly DependencyProperty DependentValuePathProperty = DependencyProperty.Register(
            "DependentValuePath", typeof(string), typeof(PieSeries),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender));

        public static readonly DependencyProperty IndependentValuePathProperty = DependencyProperty.Register(
            "IndependentValuePath", typeof(string), typeof(PieSeries),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender));

        private static readonly Brush[] Palette =
        {
            Brushes.SteelBlue, Brushes.IndianRed, Brushes.YellowGreen, Brushes.MediumPurple,
            Brushes.Orange, Brushes.CadetBlue, Brushes.Goldenrod, Brushes.Sienna,
        };

        private readonly List<Slice> _slices = new List<Slice>();
        private object _selectedItem;
        private Point _center;
        private double _radius;

        public IEnumerable ItemsSource
        {
            get { return (IEnumerable)GetValue(ItemsSourceProperty); }
            set { SetValue(ItemsSourceProperty, value); }
        }

        public string DependentValuePath
        {
            get { return (string)GetValue(DependentValuePathProperty); }
            set { SetValue(DependentValuePathProperty, value); }
        }

        public string IndependentValuePath
        {
            get { return (string)GetValue(IndependentValuePathProperty); }
            set { SetValue(IndependentValuePathProperty, value); }
        }

        public bool IsSelectionEnabled { get; set; }

        public event SelectionChangedEventHandler SelectionChanged;

        private void OnItemsSourceChanged(IEnumerable oldItems, IEnumerable newItems)
        {
            var oldNotifier = oldItems as INotifyCollectionChanged;
            if (oldNotifier != null) oldNotifier.CollectionChanged -= OnItemsChanged;
            var newNotifier = newItems as INotifyCollectionChanged;
            if (newNotifier != null) newNotifier.CollectionChanged += OnItemsChanged;
        }

        private void OnItemsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // The source may be filled from a worker thread.
            Dispatcher.BeginInvoke(new Action(InvalidateVisual));
        }

        /// <summary>Reads a property path such as "Count" or "Task.Name" from an item.</summary>
        private static object ReadPath(object item, string path)
        {
            if (string.IsNullOrEmpty(path)) return item;
            foreach (var name in path.Split('.'))
            {
                if (item == null) return null;
                var property = item.GetType().GetProperty(name);
                if (property == null) return null;
                item = property.GetValue(item, null);
            }
            return item;
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            return new Size(double.IsInfinity(availableSize.Width) ? 200 : 0,
                            double.IsInfinity(availableSize.Height) ? 150 : 0);
        }

        protected override void OnRender(DrawingContext dc)
        {
            _slices.Clear();
            var values = new List<KeyValuePair<object, double>>();
            double total = 0;
            if (ItemsSource != null)
            {
                foreach (var item in ItemsSource)
                {
                    double value;
                    try
                    {
                        value = Convert.ToDouble(ReadPath(item, DependentValuePath), CultureInfo.InvariantCulture);
                    }
                    catch (Exception ex) when (ex is FormatException || ex is InvalidCastException)
                    {
                        value = 0;
                    }
                    if (value > 0)
                    {
                        values.Add(new KeyValuePair<object, double>(item, value));
                        total += value;
                    }
                }
            }
            // Transparent background so a click anywhere in the area reaches this element.
            dc.DrawRectangle(Brushes.Transparent, null, new Rect(RenderSize));
            if (total <= 0) return;

            double legendWidth = Math.Min(RenderSize.Width / 2, 140);
            double radius = Math.Max(0, Math.Min(RenderSize.Width - legendWidth, RenderSize.Height) / 2 - 4);
            var center = new Point(radius + 4, RenderSize.Height / 2);
            var typeface = new Typeface(SystemFonts.MessageFontFamily, FontStyles.Normal, FontWeights.Normal, FontStretches.Normal);
            double start = 0;
            for (int i = 0; i < values.Count; i++)
            {
                double sweep = values[i].Value / total * 360;
                var brush = Palette[i % Palette.Length];
                bool selected = ReferenceEquals(values[i].Key, _selectedItem);
                dc.DrawGeometry(brush, new Pen(selected ? Brushes.Black : Brushes.White, selected ? 2 : 1),
                                MakeSlice(center, radius, start, sweep));
                _slices.Add(new Slice { Item = values[i].Key, Start = start, Sweep = sweep });
                start += sweep;

                double y = 4 + i * 16;
                dc.DrawRectangle(brush, null, new Rect(RenderSize.Width - legendWidth, y + 2, 10, 10));
                var label = string.Format(CultureInfo.CurrentCulture, "{0} ({1})",
                                          ReadPath(values[i].Key, IndependentValuePath), values[i].Value);
                dc.DrawText(new FormattedText(label, CultureInfo.CurrentCulture, FlowDirection.LeftToRight,
                                              typeface, 11, Brushes.Black, 1.0),
                            new Point(RenderSize.Width - legendWidth + 14, y));
            }
            _center = center;
            _radius = radius;
        }

        private static Geometry MakeSlice(Point center, double radius, double start, double sweep)
        {
            if (sweep >= 360) return new EllipseGeometry(center, radius, radius);
            var figure = new PathFigure { StartPoint = center, IsClosed = true };
            figure.Segments.Add(new LineSegment(PointAt(center, radius, start), true));
            figure.Segments.Add(new ArcSegment(PointAt(center, radius, start + sweep), new Size(radius, radius), 0,
                                               sweep > 180, SweepDirection.Clockwise, true));
            var geometry = new PathGeometry();
            geometry.Figures.Add(figure);
            return geometry;
        }

        /// <summary>Angle 0 points up, growing clockwise.</summary>
        private static Point PointAt(Point center, double radius, double angle)
        {
            double rad = angle * Math.PI / 180;
            return new Point(center.X + radius * Math.Sin(rad), center.Y - radius * Math.Cos(rad));
        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            if (!IsSelectionEnabled) return;
            var p = e.GetPosition(this);
            double dx = p.X - _center.X, dy = p.Y - _center.Y;
            if (Math.Sqrt(dx * dx + dy * dy) > _radius) return;
            double angle = Math.Atan2(dx, -dy) * 180 / Math.PI;
            if (angle < 0) angle += 360;
            foreach (var slice in _slices)
            {
                if (angle >= slice.Start && angle < slice.Start + slice.Sweep)
                {
                    if (ReferenceEquals(slice.Item, _selectedItem)) return;
                    var removed = _selectedItem == null ? new object[0] : new[] { _selectedItem };
                    _selectedItem = slice.Item;
                    InvalidateVisual();
                    SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(Selector.SelectionChangedEvent, removed, new[] { slice.Item }));
                    return;
                }
            }
        }

        private sealed class Slice
        {
            public object Item;
            public double Start;
            public double Sweep;
        }
    }
}
