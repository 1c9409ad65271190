/*
 * Packs the fourteen values of a multi-binding into one SetFocusToField object, so the header and
 * footer check boxes and text boxes travel as a single value. Conversion works in one direction
 * only.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace MelbeFen.HeaderFooterSettings.ViewModel
{
    public class ControlsToSelectedFeildConverter : IMultiValueConverter
    {
        /// <summary>
        /// Each value's position decides its property: header insert, left, center and right come
        /// first, then the footer in the same order, with each check box before its text box. Fewer
        /// than fourteen values throws when indexed.
        /// </summary>
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            var setFocusToField = new SetFocusToField
            {
                    InsertHeaderCheckBox = values[0],
                    LeftHeaderCheckBox = values[1],
                    LeftHeaderTextBox = values[2],
                    CenterHeaderCheckBox = values[3],
                    CenterHeaderTextBox =  values[4],
                    RightHeaderCheckBox  =  values[5],
                    RightHeaderTextBox = values[6],
                    InsertFooterCheckBox = values[7],
                    LeftFooterCheckBox = values[8],
                    LeftFooterTextBox = values[9],
                    CenterFooterCheckBox = values[10],
                    CenterFooterTextBox = values[11],
                    RightFooterCheckBox = values[12],
                    RightFooterTextBox = values[13]
            };
            return setFocusToField;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
                // Target-to-source updates are refused, so the binding using this converter has to
                // be one-way.
                throw new NotSupportedException();
        }

    }

    /// <summary>
    /// Plain holder whose properties are typed Object, so any bound value can be stored whether or
    /// not it is a control.
    /// </summary>
    public class SetFocusToField
    {
        public Object InsertHeaderCheckBox { get; set; }
        public Object LeftHeaderCheckBox { get; set; }
        public Object LeftHeaderTextBox { get; set; }
        public Object CenterHeaderCheckBox { get; set; }
        public Object CenterHeaderTextBox { get; set; }
        public Object RightHeaderCheckBox { get; set; }
        public Object RightHeaderTextBox { get; set; }
        public Object InsertFooterCheckBox { get; set; }
        public Object LeftFooterCheckBox { get; set; }
        public Object LeftFooterTextBox { get; set; }
        public Object CenterFooterCheckBox { get; set; }
        public Object CenterFooterTextBox { get; set; }
        public Object RightFooterCheckBox { get; set; }
        public Object RightFooterTextBox { get; set; }

    }
}
