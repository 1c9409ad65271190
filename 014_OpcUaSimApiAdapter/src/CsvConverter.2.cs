using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;

public class CsvConverter : TypeConverter
{
    public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
    {
        IEnumerable<string> r = value as IEnumerable<string>;

        // Only string sequences become one line joined by comma-space; anything else, including
        // null, falls through to the base converter.
        if (destinationType == typeof(string) && r != null)
        {
            return string.Join(", ", r);
        }

        return base.ConvertTo(context, culture, value, destinationType);
    }
}
