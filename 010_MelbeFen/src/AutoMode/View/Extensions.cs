/*
 * Extension methods that move a C1DatePicker's selected date forward or back by a TimeSpan and
 * write the result back to the picker.
 */
using C1.WPF.DateTimeEditors;
using System;

namespace MelbeFen.AutoMode.View
{
    public static class Extensions
    {
        public static void Increment(this C1DatePicker datePicker, TimeSpan time)
        {
            // SelectedDate is nullable, so .Value throws InvalidOperationException when no date is
            // selected. A result outside the DateTime range throws instead of clamping.
            datePicker.SelectedDate = datePicker.SelectedDate.Value + time;
        }

        public static void Decrement(this C1DatePicker datePicker, TimeSpan time)
        {
            datePicker.SelectedDate = datePicker.SelectedDate.Value - time;
        }
    }
}
