using MelbeFen.AutoMode.ViewModel;
using System;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using C1.WPF;
using C1.WPF.DateTimeEditors;
using System.Globalization;

namespace MelbeFen.AutoMode.View
{
    /// <summary>
    /// Interaction logic for AutoModeView.xaml
    /// </summary>
    public partial class AutoModeView : Window
    {
        private AutoModeViewModel _autoModeViewModel;

        public AutoModeView(AutoModeViewModel autoModeViewModel)
        {
            InitializeComponent();
            //setting the datacontext to the view model
            DataContext = autoModeViewModel;
            _autoModeViewModel = autoModeViewModel;
            //Size adjustment according to aspect
            SizeToContent = SizeToContent.Manual;
            // The inner "TextBox" template part exists only once the template is applied, so the
            // arrow-key hook is attached on Loaded and not right after InitializeComponent. The
            // Loaded handler named in the XAML also runs on this event and adds its own
            // TextChanged hook.
            startDate.Loaded += (s, e) => (startDate.Template.FindName("TextBox", startDate) as C1MaskedTextBox).PreviewKeyDown += StartMaskedTextBox_PreviewKeyDown;
            // The end date box gets the same Loaded hook as the start date box, pointing at its
            // own arrow-key handler.
            endDate.Loaded += (s, e) => (endDate.Template.FindName("TextBox", endDate) as C1MaskedTextBox).PreviewKeyDown += EndMaskedTextBox_PreviewKeyDown;
        }
        /// <summary>
        /// Up and down keys in the start date text box change the date by one day
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StartMaskedTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Up || e.Key == Key.Down)
            {
                // Arrow stepping needs a selected date. With none selected, the key is passed on
                // unchanged.
                if (startDate.SelectedDate.HasValue)
                {
                    // Handling the key stops the masked box from also moving its caret or segment.
                    e.Handled = true;
                    switch (e.Key)
                    {
                        case Key.Up:
                            // Up moves the date forward by one whole day.
                            startDate.Increment(TimeSpan.FromDays(1));
                            break;
                        case Key.Down:
                            startDate.Decrement(TimeSpan.FromDays(1));
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Up and down keys in the end date text box change the date by one day
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void EndMaskedTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Up || e.Key == Key.Down)
            {
                if (endDate.SelectedDate.HasValue)
                {
                    e.Handled = true;
                    switch (e.Key)
                    {
                        case Key.Up:
                            endDate.Increment(TimeSpan.FromDays(1));
                            break;
                        case Key.Down:
                            endDate.Decrement(TimeSpan.FromDays(1));
                            break;
                    }
                }
            }

        }
        /// <summary>
        /// Undo and redo disable on the window
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {

            // Undo and Redo are switched off on the date and time editors. Handling the preview
            // event stops the inner text box from enabling them.
            if (e.Command == ApplicationCommands.Undo || e.Command == ApplicationCommands.Redo)
            {
                e.CanExecute = false;
                e.Handled = true;
            }
        }

        /// <summary>
        /// numbers are accepted only in these textboxes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NumberValidationTextBox(object sender, TextCompositionEventArgs e)
        {
            // Any text containing a non-digit is rejected. This checks only text input events, so
            // text arriving by other routes is not filtered here.
            Regex regex = new Regex("[^0-9]+");
            e.Handled = regex.IsMatch(e.Text);
        }

        /// <summary>
        /// Got focus for the first recurrence radio button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioButton_GotFocus(object sender, RoutedEventArgs e)
        {

        }

        private void radioButton1_GotFocus_1(object sender, RoutedEventArgs e)
        {
            // Focusing this radio button fixes Cancel at tab position 17.
            btnCancel.TabIndex = 17;
        }

        /// <summary>
        /// Got focus for the third recurrence radio button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioButton2_GotFocus(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// Checks the daily time radio button when the recurrence fields are filled
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioButton3_GotFocus(object sender, RoutedEventArgs e)
        {
            // The daily time option is checked only when the day, hours and week fields all hold
            // text. Otherwise focusing it leaves the choice unchanged.
            if (!string.IsNullOrEmpty(txtRecurDay.Text) && !string.IsNullOrEmpty(txtEveryHours.Text) && !string.IsNullOrEmpty(txtRecurWeek.Text))
            {
                radioButton3.IsChecked = true;
            }
        }

        private void radioButton4_GotFocus(object sender, RoutedEventArgs e)
        {
            // The hourly option is checked on focus only when the recur-day field has text.
            if (!string.IsNullOrEmpty(txtRecurDay.Text))
            {
                radioButton4.IsChecked = true;
            }
        }

        private void txtEveryHours_GotFocus_1(object sender, RoutedEventArgs e)
        {
            // Editing the hours value implies the "every X hours" option, so it is selected.
            radioButton4.IsChecked = true;
        }

        /// <summary>
        /// c1timeditor gotfocus
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void C1TimeEditor_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focusing the daily time editor selects the matching "at time" option.
            radioButton3.IsChecked = true;
        }

        /// <summary>
        /// startDate_CalendarClosed method for moving focus to starttimetextbox
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void startDate_CalendarClosed(object sender, RoutedEventArgs e)
        {
            // When the calendar closes, focus moves to the next control, the start time editor, so
            // entry can go on from the keyboard.
            startDate.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
        }

        /// <summary>
        /// End Date-Movement when calendar closes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void endDate_CalendarClosed(object sender, RoutedEventArgs e)
        {
            // After the end calendar closes, focus moves on in tab order to the end time editor.
            endDate.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
        }

        /// <summary>
        /// Last cancel tab index
        /// </summary>
        public int LastCancelTabIndex { get; set; }

        /// <summary>
        /// Preview key down for chkautomode enable while pressing tab 
        /// and shift tab
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void chkAutoModeEnable_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Tab)
            {
                // Shift+Tab on the first control should wrap to Cancel. Setting its TabIndex to 99
                // makes Cancel the highest index, so it is reached first when moving backwards.
                // The old index is saved so it can be put back.
                if (Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift))
                {
                    LastCancelTabIndex = btnCancel.TabIndex;
                    btnCancel.TabIndex = 99;
                }
            }
        }

        /// <summary>
        /// Got Focus for cancel button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_GotFocus(object sender, RoutedEventArgs e)
        {
            // The value 99 only marks the temporary Shift+Tab wrap set in
            // chkAutoModeEnable_PreviewKeyDown. Once Cancel has focus, its normal tab position is
            // restored.
            if (btnCancel.TabIndex == 99)
            {
                btnCancel.TabIndex = LastCancelTabIndex;
            }
        }

        /// <summary>
        /// Preview Mouse Left ButtonDown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Mouse-down comes before Click, so the view model sees this static flag already set
            // while it handles the cancel.
            AutoModeViewModel.IsCallFromCancelButton = true;
        }

        /// <summary>
        /// Preview Key Down for StartDate
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void startDate_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // While Alt is held, WPF reports the key as Key.System, so the real key is read from
            // SystemKey. Alt+F commits the typed text before any access-key action runs.
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                startDate.FinalizeEditing();
            }
            // While the calendar drop-down is open, Enter is left to the calendar and does not
            // confirm the window.
            if (e.Key == Key.Return && !startDate.IsDropDownOpen)
            {
                if (!string.IsNullOrEmpty(startDate.ToString()))
                {
                    // The typed text is committed before OnOK, so the view model reads the edited
                    // date and not the previous one.
                    startDate.FinalizeEditing();
                    // Each confirm path passes the same Monday check box and day-of-month text box
                    // to OnOK.
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    // Marking Enter handled stops it from also reaching a default button or other
                    // handlers.
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Endtime textbox - FinalizeEditing
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void endTime_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                endTime_FinaliseEditing();
            }
            if (e.Key == Key.Return)
            {
                // The cast expects Enter to come from the inner masked text box. The handler reads
                // the raw text because Value may not be updated yet.
                if (!string.IsNullOrEmpty((e.OriginalSource as C1MaskedTextBox).Text))
                {
                    // The edit is finalised first so the editor's Value holds the typed time when
                    // OnOK reads it.
                    endTime_FinaliseEditing();
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Endtime key preview
        /// </summary>
        private void endTime_FinaliseEditing()
        
        {
            var c1maskedTextBox = endTime.Template.FindName("TextBox", endTime) as C1MaskedTextBox;
            // The formats are parsed with the invariant culture, so "tt" matches only AM or PM.
            // Both 24-hour and 12-hour text is accepted, with or without leading zeros.
            string[] formats = { "HH:mm:ss",
                     "HH:mm:ss tt", "hh:mm:ss tt",
                "h:m:s tt","hh:mm:ss","h:m:s"};
            DateTime result;
            if (!DateTime.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result))
            {
                // The typed text matched none of the formats, so the box text is rebuilt from the
                // editor's last committed Value. For example, "25:00:00" fails to parse, and a
                // Value of 9h5m becomes "09:05:00" again. With no committed Value, the text is left as typed.
                if (endTime.Value.HasValue)
                {
                    var oldTimeOfDay = endTime.Value.Value;
                    // Adding the TimeSpan to DateTime.MinValue and taking TimeOfDay drops any day
                    // part, so the text is always written in the "hh:mm:ss" form.
                    c1maskedTextBox.Text = new DateTime().Add(oldTimeOfDay).TimeOfDay.ToString();
                }
            }
            else
            {
                // Only the time of day is kept. The date part that TryParseExact fills in is
                // thrown away.
                endTime.Value = result.TimeOfDay;
            }
        }

        /// <summary>
        /// To Enter or shift plus enter in the end date the same function will call
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void endDate_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                endDate.FinalizeEditing();
            }
            if (e.Key == Key.Return && !endDate.IsDropDownOpen)
            {
                if (!string.IsNullOrEmpty(endDate.ToString()))
                {
                    endDate.FinalizeEditing();
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// StartTime - Calling textbox profiling
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void startTime_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                startTime_FinaliseEditing();
            }
            if (e.Key == Key.Return)
            {
                if (!string.IsNullOrEmpty((e.OriginalSource as C1MaskedTextBox).Text))
                {
                    startTime_FinaliseEditing();
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// StartTime - FinalizeEditing
        /// </summary>
        private void startTime_FinaliseEditing()
        {
            var c1maskedTextBox = startTime.Template.FindName("TextBox", startTime) as C1MaskedTextBox;
            string[] formats = { "HH:mm:ss",
                     "HH:mm:ss tt", "hh:mm:ss tt",
                "h:m:s tt","hh:mm:ss","h:m:s"};
            DateTime result;
            if (!DateTime.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result))
            {
                if (startTime.Value.HasValue)
                {
                    var oldTimeOfDay = startTime.Value.Value;
                    c1maskedTextBox.Text = new DateTime().Add(oldTimeOfDay).TimeOfDay.ToString();
                }
            }
            else
            {
                startTime.Value = result.TimeOfDay;
            }
        }

        /// <summary>
        /// Time Picker - calling from time text box profiling
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timepickerDaily_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                timepickerDaily_FinalizeEditing();
            }
            if (e.Key == Key.Return)
            {
                if (!string.IsNullOrEmpty((e.OriginalSource as C1MaskedTextBox).Text))
                {
                    timepickerDaily_FinalizeEditing();
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Time Picker - FinalizeEditing method
        /// </summary>
        private void timepickerDaily_FinalizeEditing()
        {
            var c1maskedTextBox = timepickerDaily.Template.FindName("TextBox", timepickerDaily) as C1MaskedTextBox;
            string[] formats = { "HH:mm:ss",
                     "HH:mm:ss tt", "hh:mm:ss tt",
                "h:m:s tt","hh:mm:ss","h:m:s"};
            DateTime result;
            if (!DateTime.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result))
            {
                if (timepickerDaily.Value.HasValue)
                {
                    var oldTimeOfDay = timepickerDaily.Value.Value;
                    c1maskedTextBox.Text = new DateTime().Add(oldTimeOfDay).TimeOfDay.ToString();
                }
            }
            else
            {
                timepickerDaily.Value = result.TimeOfDay;
            }
        }

        /// <summary>
        /// PreviewKeyDown for timepickerWeekly
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timePikerWeekly_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                timePikerWeekly_FinalizeEditing();
            }
            if (e.Key == Key.Return)
            {
                if (!string.IsNullOrEmpty((e.OriginalSource as C1MaskedTextBox).Text))
                {
                    timePikerWeekly_FinalizeEditing();
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// PreviewKeyDown for timepickerWeekly using FinalizeEditing
        /// </summary>
        private void timePikerWeekly_FinalizeEditing()
        {
            var c1maskedTextBox = timePikerWeekly.Template.FindName("TextBox", timePikerWeekly) as C1MaskedTextBox;
            string[] formats = { "HH:mm:ss",
                     "HH:mm:ss tt", "hh:mm:ss tt",
                "h:m:s tt","hh:mm:ss","h:m:s"};
            DateTime result;
            if (!DateTime.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result))
            {
                if (timePikerWeekly.Value.HasValue)
                {
                    var oldTimeOfDay = timePikerWeekly.Value.Value;
                    c1maskedTextBox.Text = new DateTime().Add(oldTimeOfDay).TimeOfDay.ToString();
                }
            }
            else
            {
                timePikerWeekly.Value = result.TimeOfDay;
            }
        }
        /// <summary>
        /// Calling time textbox 'Profiling' - using PreviewKeyDown function for TimePickerMonthly
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timePickerMonthly_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.F)
            {
                timePickerMonthly_FinalizeEditing();
            }
            if (e.Key == Key.Return)
            {
                if (!string.IsNullOrEmpty((e.OriginalSource as C1MaskedTextBox).Text))
                {
                    timePickerMonthly_FinalizeEditing();
                    _autoModeViewModel.OnOK(new SelectedField() { MondayChkBox = chkMonday, MonthTextBox = txtDayOfMonth });
                    e.Handled = true;
                }
            }
        }
        /// <summary>
        /// PreviewKeyDown function for TimePickerMonthly using FinalizeEditing
        /// </summary>
        private void timePickerMonthly_FinalizeEditing()
        {
            var c1maskedTextBox = timePickerMonthly.Template.FindName("TextBox", timePickerMonthly) as C1MaskedTextBox;
            string[] formats = { "HH:mm:ss",
                     "HH:mm:ss tt", "hh:mm:ss tt",
                "h:m:s tt","hh:mm:ss","h:m:s"};
            DateTime result;
            if (!DateTime.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result))
            {
                if (timePickerMonthly.Value.HasValue)
                {
                    var oldTimeOfDay = timePickerMonthly.Value.Value;
                    c1maskedTextBox.Text = new DateTime().Add(oldTimeOfDay).TimeOfDay.ToString();
                }
            }
            else
            {
                timePickerMonthly.Value = result.TimeOfDay;
            }
        }

        /// <summary>
        /// Loaded method for setting the contextmenu for the disable the undo and redo button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void startDate_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = startDate.Template.FindName("TextBox", startDate) as C1MaskedTextBox;
            // The inner masked text box would otherwise show its own context menu. Copying the
            // outer control's menu keeps Undo and Redo out of the right-click menu as well.
            c1maskedTextBox.ContextMenu = startDate.ContextMenu;
            // TextChanged is hooked on the inner box because the picker does not expose its raw
            // text changes.
            c1maskedTextBox.TextChanged += StartDateMaskedTextBox_TextChanged;
        }

        /// <summary>
        /// TextChanged for startdate - when we enter the time wrongly it will
        /// change to the passed date 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StartDateMaskedTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            var c1maskedTextBox = sender as C1MaskedTextBox;
            string[] formats = { @"hh\:mm\:ss", @"h\:m\:s", @"hh\:mm\:ss tt" };
            TimeSpan result;
            // This checks whether the date box text reads as a time, such as "9:5:0". It uses the
            // current culture, and the "tt" form includes no escaped space.
            bool isValidTime = TimeSpan.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.CurrentCulture, TimeSpanStyles.None, out result);
            if (isValidTime)
            {
                // A time typed into the date box is replaced by the selected date in the picker's
                // CustomFormat. This expects SelectedDate to have a value whenever the text parses
                // as a time.
                c1maskedTextBox.Text = (startDate.SelectedDate.Value).Date.ToString(startDate.CustomFormat);
            }
        }

        /// <summary>
        /// Date selection - End Date
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void endDate_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = endDate.Template.FindName("TextBox", endDate) as C1MaskedTextBox;
            c1maskedTextBox.ContextMenu = endDate.ContextMenu;
            c1maskedTextBox.TextChanged += EndDateMaskedTextBox_TextChanged;
        }

        /// <summary>
        /// End Date TextChanged - when we enter the wrong time it will
        /// change the entered time into the selected date 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void EndDateMaskedTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            var c1maskedTextBox = sender as C1MaskedTextBox;
            string[] formats = { @"hh\:mm\:ss", @"h\:m\:s", @"hh\:mm\:ss tt" };
            TimeSpan result;
            bool isValidTime = TimeSpan.TryParseExact(c1maskedTextBox.Text, formats, CultureInfo.CurrentCulture, TimeSpanStyles.None, out result);
            if (isValidTime)
            {
                // The selected end date is written back using startDate's CustomFormat.
                c1maskedTextBox.Text = (endDate.SelectedDate.Value).Date.ToString(startDate.CustomFormat);
            }
        }

        /// <summary>
        /// Loaded function for setting the contextmenu for the disable the undo and redo button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void startTime_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = startTime.Template.FindName("TextBox", startTime) as C1MaskedTextBox;
            c1maskedTextBox.ContextMenu = startTime.ContextMenu;
        }

        /// <summary>
        /// Loaded function for endtime - 
        /// setting the contextmenu for the disable the undo and redo button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void endTime_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = endTime.Template.FindName("TextBox", endTime) as C1MaskedTextBox;
            c1maskedTextBox.ContextMenu = endTime.ContextMenu;
        }

        /// <summary>
        /// Timepickermonthly Loaded function for setting the 
        /// contextmenu for the disable the undo and redo button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timePickerMonthly_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = timePickerMonthly.Template.FindName("TextBox", timePickerMonthly) as C1MaskedTextBox;
            c1maskedTextBox.ContextMenu = timePickerMonthly.ContextMenu;
        }

        /// <summary>
        /// Timepickerdaily Loaded function for setting the 
        /// contextmenu for the disable the undo and redo button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timepickerDaily_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = timepickerDaily.Template.FindName("TextBox", timepickerDaily) as C1MaskedTextBox;
            c1maskedTextBox.ContextMenu = timepickerDaily.ContextMenu;
        }

        /// <summary>
        /// TimePickerWeekly Loaded Function for setting the contextmenu for the disable the undo and redo button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timePikerWeekly_Loaded(object sender, RoutedEventArgs e)
        {
            var c1maskedTextBox = timePikerWeekly.Template.FindName("TextBox", timePikerWeekly) as C1MaskedTextBox;
            c1maskedTextBox.ContextMenu = timePikerWeekly.ContextMenu;
        }

        /// <summary>
        /// This method is used to prevent the left and right keys on the radio button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioButton_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Left and Right would move the checked state between radio buttons in the group. They
            // are blocked so that only explicit selection changes the recurrence.
            if ((e.Key == Key.Left) || (e.Key == Key.Right))
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Eventhandler for handling the navigation keys for some of the Controls in Automode window
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void control_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Arrow keys are swallowed on these check boxes and buttons so they cannot move focus
            // outside the Tab order.
            if ((e.Key == Key.Left) || (e.Key == Key.Right) || (e.Key == Key.Up) || (e.Key == Key.Down))
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// This method is used to prevent the horizontal and up keys on the radio button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void daily_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // This control is the top of its radio pair, so Up and the sideways keys are blocked
            // and only Down is left to move between the pair.
            if ((e.Key == Key.Left) || (e.Key == Key.Right) || (e.Key == Key.Up))
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// This method is used to prevent the horizontal and down keys on the radio button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void monthly_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // This control is the bottom of its radio pair, so Down and the sideways keys are
            // blocked and only Up is left.
            if ((e.Key == Key.Left) || (e.Key == Key.Right) || (e.Key == Key.Down))
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Got focus for every X minutes combo box
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbEveryXMinutes_GotFocus(object sender, RoutedEventArgs e)
        {
            // Choosing minutes belongs to the "every X hours" option, so that option is selected.
            radioButton4.IsChecked = true;
        }
    }
}
