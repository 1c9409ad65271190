using System;
using System.Globalization;
using System.Windows.Data;

namespace MelbeFen.AutoMode.View
{
    /// <summary>
    /// Checks a radio button of the auto-mode dialog while the bound enum value has the name
    /// given as ConverterParameter, and sets that value when the radio button gets checked.
    /// </summary>
    public class EnumToBooleanConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value != null && value.ToString() == (string)parameter;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return true.Equals(value) ? Enum.Parse(targetType, (string)parameter) : Binding.DoNothing;
        }
    }
}
