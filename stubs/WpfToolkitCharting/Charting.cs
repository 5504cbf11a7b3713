// Plain stand-in for the WPF toolkit's charting controls (Chart, PieSeries), outside code that 005's
// user dashboard (UserDashboardControl.xaml, code-behind AdminDashboardControl.xaml.vb) uses;
// written from those files, with only the members they name. A Chart holds its series on one area;
// a PieSeries draws one slice per item of its ItemsSource, sized by the item's DependentValuePath
// member and named (tooltip) by its IndependentValuePath member, and with IsSelectionEnabled raises
// SelectionChanged with the item of the slice clicked.
namespace System.Windows.Controls.DataVisualization.Charting
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Collections.Specialized;
    using System.Linq;
    using System.Windows.Controls.Primitives;
    using System.Windows.Input;
    using System.Windows.Markup;
    using System.Windows.Media;

    /// <summary>
    /// In this stub a Chart only stacks its series in one grid cell and draws nothing else, whereas
    /// the toolkit's Chart also draws a title, a legend and axes.
    /// </summary>
    [ContentProperty("Series")]
    public class Chart : Border
    {
        private readonly Grid _area = new Grid();

        public Chart()
        {
            Child = _area;
            Series = new SeriesCollection(_area);
        }

        /// <summary>
        /// Only PieSeries can be added here; the toolkit's Chart.Series takes any ISeries.
        /// </summary>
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
        private static readonly Brush[] Palette =
            { Brushes.SteelBlue, Brushes.Orange, Brushes.SeaGreen, Brushes.IndianRed, Brushes.MediumPurple, Brushes.Goldenrod, Brushes.Teal, Brushes.Gray };

        public static readonly DependencyProperty ItemsSourceProperty = DependencyProperty.Register(
            "ItemsSource", typeof(IEnumerable), typeof(PieSeries), new FrameworkPropertyMetadata(null, OnItemsSourceChanged));

        private object _selected;

        public IEnumerable ItemsSource
        {
            get { return (IEnumerable)GetValue(ItemsSourceProperty); }
            set { SetValue(ItemsSourceProperty, value); }
        }

        public string DependentValuePath { get; set; }

        public string IndependentValuePath { get; set; }

        public bool IsSelectionEnabled { get; set; }

        public event SelectionChangedEventHandler SelectionChanged;

        private static void OnItemsSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var series = (PieSeries)d;
            if (e.OldValue is INotifyCollectionChanged oldItems) oldItems.CollectionChanged -= series.ItemsChanged;
            if (e.NewValue is INotifyCollectionChanged newItems) newItems.CollectionChanged += series.ItemsChanged;
            series.InvalidateVisual();
        }

        private void ItemsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            Dispatcher.BeginInvoke(new Action(InvalidateVisual));
        }

        /// <summary>
        /// In this stub a value path is one public property name read by reflection, giving null
        /// when there is no such property, and an empty path gives the item itself; the toolkit
        /// binds the path as a Binding, so nested paths work there and not here.
        /// </summary>
        private static object Member(object item, string path)
        {
            return string.IsNullOrEmpty(path) ? item : item.GetType().GetProperty(path)?.GetValue(item);
        }

        // The items with their slice's start and sweep angle (degrees, clockwise from the top).
        private List<Tuple<object, double, double>> Slices()
        {
            var items = ItemsSource == null ? new List<object>() : ItemsSource.Cast<object>().ToList();
            var values = items.Select(i => Math.Max(0.0, Convert.ToDouble(Member(i, DependentValuePath) ?? 0))).ToList();
            double total = values.Sum(), start = 0;
            var slices = new List<Tuple<object, double, double>>();
            for (int i = 0; i < items.Count && total > 0; i++)
            {
                double sweep = values[i] / total * 360;
                slices.Add(Tuple.Create(items[i], start, sweep));
                start += sweep;
            }
            return slices;
        }

        private Point At(double angle, double radius, Point centre)
        {
            double rad = angle * Math.PI / 180;
            return new Point(centre.X + radius * Math.Sin(rad), centre.Y - radius * Math.Cos(rad));
        }

        protected override void OnRender(DrawingContext dc)
        {
            var centre = new Point(ActualWidth / 2, ActualHeight / 2);
            double radius = Math.Max(0, Math.Min(ActualWidth, ActualHeight) / 2 - 2);
            var slices = Slices();
            for (int i = 0; i < slices.Count; i++)
            {
                var pen = new Pen(Equals(slices[i].Item1, _selected) ? Brushes.Black : Brushes.White, 1);
                var brush = Palette[i % Palette.Length];
                if (slices[i].Item3 >= 359.99)
                {
                    dc.DrawEllipse(brush, pen, centre, radius, radius);
                    continue;
                }
                var figure = new PathFigure { StartPoint = centre, IsClosed = true };
                figure.Segments.Add(new LineSegment(At(slices[i].Item2, radius, centre), true));
                figure.Segments.Add(new ArcSegment(At(slices[i].Item2 + slices[i].Item3, radius, centre), new Size(radius, radius), 0,
                    slices[i].Item3 > 180, SweepDirection.Clockwise, true));
                dc.DrawGeometry(brush, pen, new PathGeometry(new[] { figure }));
            }
        }

        private object ItemAt(Point p)
        {
            var centre = new Point(ActualWidth / 2, ActualHeight / 2);
            double radius = Math.Min(ActualWidth, ActualHeight) / 2 - 2;
            Vector v = p - centre;
            if (v.Length > radius) return null;
            double angle = (Math.Atan2(v.X, -v.Y) * 180 / Math.PI + 360) % 360;
            return Slices().FirstOrDefault(s => angle >= s.Item2 && angle < s.Item2 + s.Item3)?.Item1;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var item = ItemAt(e.GetPosition(this));
            ToolTip = item == null ? null : Member(item, IndependentValuePath) + ": " + Member(item, DependentValuePath);
        }

        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);
            var item = ItemAt(e.GetPosition(this));
            if (!IsSelectionEnabled || item == null || Equals(item, _selected)) return;
            var removed = _selected == null ? new object[0] : new[] { _selected };
            _selected = item;
            InvalidateVisual();
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(Selector.SelectionChangedEvent, removed, new[] { item }));
        }
    }
}
