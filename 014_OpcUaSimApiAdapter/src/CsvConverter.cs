using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// Converts string collections to comma separated strings.
    /// </summary>
    public class CsvConverter : System.ComponentModel.TypeConverter
    {
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            IEnumerable<string> values = value as IEnumerable<string>;
            // Only string collections converted to string are joined, for example ["a","b"]
            // becomes "a, b". Anything else, including null, goes to the base converter.
            if (destinationType == typeof(string) && values != null)
            {
                return string.Join(", ", values);
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}
