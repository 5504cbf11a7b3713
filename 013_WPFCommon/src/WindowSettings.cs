using System.Windows.Media;

namespace WPFCommon
{
    /// <summary>
    /// Look shared by the program's WPF windows, e.g. Background="{x:Static WPFCommon:WindowSettings.background}".
    /// </summary>
    public static class WindowSettings
    {
        public static readonly Brush background = System.Windows.SystemColors.ControlBrush;
    }
}
