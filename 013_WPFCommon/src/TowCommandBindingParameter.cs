using System.Windows;

namespace WPFCommon
{
    /// <summary>
    /// Two values handed to a command as one CommandParameter, both bindable in XAML, e.g.
    /// &lt;WPFCommon:TowCommandBindingParameter Property1="{Binding}" Property2="{Binding DataContext, ElementName=task}"/&gt;.
    /// A Freezable, so its bindings see the data context of the element that holds it.
    /// </summary>
    public class TowCommandBindingParameter : Freezable
    {
        public static readonly DependencyProperty Property1Property =
            DependencyProperty.Register("Property1", typeof(object), typeof(TowCommandBindingParameter));
        public static readonly DependencyProperty Property2Property =
            DependencyProperty.Register("Property2", typeof(object), typeof(TowCommandBindingParameter));

        public object Property1
        {
            get { return GetValue(Property1Property); }
            set { SetValue(Property1Property, value); }
        }

        public object Property2
        {
            get { return GetValue(Property2Property); }
            set { SetValue(Property2Property, value); }
        }

        protected override Freezable CreateInstanceCore()
        {
            return new TowCommandBindingParameter();
        }
    }
}
