using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows.Markup;

namespace WPFCommon
{
    /// <summary>
    /// Header text beside a fixed word (oldLng) in the language of the user interface: inLng when it
    /// is German, neutralLng otherwise, e.g. "Aktion" + " (kontextmenu)". Used in XAML as a markup
    /// extension: Converter={WPFCommon:LngWidthFormatConverter oldLng='Aktion', neutralLng='ContextMenu', inLng='kontextmenu'}.
    /// The bound value (the header's width) only triggers the conversion.
    /// </summary>
    public class LngWidthFormatConverter : MarkupExtension, IValueConverter
    {
        public string oldLng { get; set; }
        public string neutralLng { get; set; }
        public string inLng { get; set; }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return this;
        }

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string word = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName == "de" ? inLng : neutralLng;
            if (string.IsNullOrEmpty(word) || string.Equals(word, oldLng, StringComparison.OrdinalIgnoreCase))
                return "";
            return " (" + word + ")";
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
