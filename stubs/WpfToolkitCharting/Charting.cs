// Plain stand-in for the WPF toolkit's charting controls (Chart, PieSeries), outside code that 005's
// user dashboard (AdminDashboardControl.2.xaml, code-behind AdminDashboardControl.xaml.vb) uses;
// written from those files, with only the members they name. A Chart holds its series on one area;
// a PieSeries takes the IsSelectionEnabled setting and the SelectionChanged handler of the XAML.
// The dashboard's XAML binds no items to the pie, so the series draws nothing.
namespace System.Windows.Controls.DataVisualization.Charting
{
    using System.Collections.ObjectModel;
    using System.Windows.Markup;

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
        public bool IsSelectionEnabled { get; set; }

        public event SelectionChangedEventHandler SelectionChanged;
    }
}
