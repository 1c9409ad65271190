/*
 * Backs the auto-mode scheduling dialog. It loads the saved schedule from a shared settings store
 * into working objects and checks numeric text boxes as focus moves between controls. From the
 * chosen daily, weekly or monthly interval it works out the next run times, and on OK it writes
 * everything back to the auto-mode settings file and starts the timer. The field lastControl
 * remembers the last numeric text box touched, and most focus and mode-switch handlers first
 * re-run areTextBoxValuesValid on it, so one bad value can hold up navigation. Start and end are
 * edited as separate date and time parts and must be joined into StartDateTime and EndDateTime
 * before any scheduling step reads them.
 */
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using MelbeFen.AutoMode.View;
using MelbeFen.Helper;
using MelbeFen.Properties;
using MelbeFen.Service;
using Logger;
using Model.Configuration;
using System;
using System.ComponentModel;
using System.IO;
using System.Management;
using System.Security.Principal;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Utilities;
using MelbeFen.MainWindow.ViewModel;

namespace MelbeFen.AutoMode.ViewModel
{
    /// <summary>
    /// Most bound properties have no field of their own. They read and write the working objects
    /// ObjAutoModeSettings, ObjWeeks and ObjAutoModeConfig, so the view sees a change only when a
    /// setter or a later RaisePropertyChanged call announces it.
    /// </summary>
    public class AutoModeViewModel : ViewModelBase
    {
        /// <summary>
        /// Matches any run of non-digit characters, so IsMatch returning true means the text must
        /// be refused. "12" passes, while "1a", "-3" and "1.5" all match and are rejected by the
        /// Recur...Changed handlers.
        /// </summary>
        Regex regex = new Regex("[^0-9]+");
        /// <summary>
        /// The last numeric TextBox handed in by lostTextBoxFocus or a Recur...Changed handler. It
        /// is null until then. The checks compare GetType() with typeof(TextBox) exactly, so a
        /// control derived from TextBox counts as "no pending text box" and skips validation.
        /// </summary>
        TextBox lastControl = null;
        /// <summary>
        /// Set to SelectedIntervalMode at the end of each validation pass while auto mode is on.
        /// The show...CommandSection and check...RadioBtn handlers put the mode back to this value
        /// when the user tries to switch modes while the last text box is empty.
        /// </summary>
        private IntervalMode lastIntervalMode;
        private ICustomDialogService dialogService;
        /// <summary>
        /// Set to true by CancelWindow and OnClosing. Once it is true, areTextBoxValuesValid
        /// returns true at once, so focus changes during closing raise no range warnings.
        /// </summary>
        private bool IsWindowClose = false;
        /// <summary>
        /// Cleared just before each single-recurrence check and set to true by those checks when no
        /// run would fall before the end time. performValidationAndSaveSettings reports success
        /// only while it stays false.
        /// </summary>
        private bool isSingleRecurence = false;
        private int defaultbuttonTabIndex;
        private int okButtonTabIndex;
        private int cancelButtonTabIndex;
        /// <summary>
        /// Static, so it is shared by every instance of this view model. While it is true,
        /// areTextBoxValuesValid skips its checks. That method clears it on every call, so one
        /// setting suppresses exactly one validation pass, and the constructor also clears it.
        /// </summary>
        private static bool isCallFromCancelButton = false;
        private TimeSpan endTime;
        private DateTime endDate;
        private TimeSpan startTime;
        private DateTime startDate;
        private int customTimeRadioButtonTabIndex;
        private int everyXHoursRadioButtonTabIndex;
        private int everyXHoursTextBoxTabIndex;
        private int customeTimePickerTabIndex;

        /// <summary>
        /// Turning auto mode on is always accepted. Turning it off is accepted only when there is
        /// no pending text box or the pending value passes areTextBoxValuesValid; otherwise the
        /// stored flag stays true. The setter raises no change notification itself.
        /// </summary>
        public bool AutoModeEnable
        {
            get
            {
                return ObjAutoModeSettings.AutoModeEnable;
            }
            set
            {
                if (value == false)
                {
                    if (lastControl == null || lastControl.GetType() != typeof(TextBox))
                    {
                        ObjAutoModeSettings.AutoModeEnable = value;
                    }
                    else if (areTextBoxValuesValid())
                    {
                        ObjAutoModeSettings.AutoModeEnable = value;
                    }
                }
                else
                {
                    ObjAutoModeSettings.AutoModeEnable = value;
                }

            }
        }
        public DateTime StartDateTime
        {
            get
            {
                return ObjAutoModeSettings.StartDateTime;
            }
            set
            {
                ObjAutoModeSettings.StartDateTime = value;
            }
        }
        public DateTime EndDateTime
        {
            get
            {
                return ObjAutoModeSettings.EndDateTime;
            }
            set
            {
                ObjAutoModeSettings.EndDateTime = value;
            }
        }
        /// <summary>
        /// Raises a notification because the code itself sets this property when it puts back
        /// lastIntervalMode, and the interval radio buttons must follow that reverted value.
        /// </summary>
        public IntervalMode SelectedIntervalMode
        {
            get
            {
                return ObjAutoModeSettings.SelectedIntervalMode;
            }
            set
            {
                ObjAutoModeSettings.SelectedIntervalMode = value;
                RaisePropertyChanged("SelectedIntervalMode");
            }
        }
        /// <summary>
        /// Changed by CustomTimeRadioButtonChecked and EveryXHoursRadioButtonChecked. It picks the
        /// branch in dailyInterval, in the daily part of areTextBoxValuesValid and in both
        /// tab-order methods.
        /// </summary>
        public DailyIntervalMode DailyIntervalMode
        {
            get
            {
                return ObjAutoModeSettings.DailyIntervalMode;
            }
            set
            {
                ObjAutoModeSettings.DailyIntervalMode = value;
                RaisePropertyChanged("DailyIntervalMode");
            }
        }
        /// <summary>
        /// Used by both daily modes. In Recur mode it is the day step between runs. In EveryXHours
        /// mode, crossing midnight adds RecurNoOfDays - 1 extra days. The text box range check
        /// accepts 1 to 999.
        /// </summary>
        public int RecurNoOfDays
        {
            get
            {
                return ObjAutoModeSettings.RecurNoOfDays;
            }
            set
            {
                ObjAutoModeSettings.RecurNoOfDays = value;
            }
        }
        /// <summary>
        /// The time of day used by Recur daily runs, by every weekly day and by monthly runs. The
        /// EveryXHours daily mode does not read it.
        /// </summary>
        public TimeSpan RunAtTime
        {
            get
            {
                return ObjAutoModeSettings.RunAtTime;
            }
            set
            {
                ObjAutoModeSettings.RunAtTime = value;
            }
        }
        public int EveryXHours
        {
            get
            {
                return ObjAutoModeSettings.EveryXHours;
            }
            set
            {
                ObjAutoModeSettings.EveryXHours = value;
            }
        }
        /// <summary>
        /// Stored minutes are turned into this property's value on load (getSettings maps 15, 30
        /// and 45 to 1, 2 and 3) and turned back on save (setProperties maps them back). Code that
        /// sets it directly must use the same 0 to 3 range.
        /// </summary>
        public int EveryXMinutes
        {
            get
            {
                return ObjAutoModeSettings.EveryXMinutes;
            }
            set
            {
                ObjAutoModeSettings.EveryXMinutes = value;
                RaisePropertyChanged("EveryXMinutes");
            }
        }
        /// <summary>
        /// Named RecurXWeeks for binding but backed by RecurNoOfWeek. Notifications must use
        /// "RecurXWeeks" for the view to refresh, and the text box range check accepts 1 to 52.
        /// </summary>
        public int RecurXWeeks
        {
            get
            {
                return ObjAutoModeSettings.RecurNoOfWeek;
            }
            set
            {
                ObjAutoModeSettings.RecurNoOfWeek = value;
            }
        }
        /// <summary>
        /// The seven day flags read and write ObjWeeks, a separate object from
        /// ObjAutoModeSettings.Weeks. setProperties attaches ObjWeeks to the settings only when
        /// auto mode is enabled.
        /// </summary>
        public bool Monday
        {
            get
            {
                return ObjWeeks.Monday;
            }
            set
            {
                ObjWeeks.Monday = value;
            }
        }
        public bool Tuesday
        {
            get
            {
                return ObjWeeks.Tuesday;
            }
            set
            {
                ObjWeeks.Tuesday = value;
            }
        }
        public bool Wednesday
        {
            get
            {
                return ObjWeeks.Wednesday;
            }
            set
            {
                ObjWeeks.Wednesday = value;
            }
        }
        public bool Thursday
        {
            get
            {
                return ObjWeeks.Thursday;
            }
            set
            {
                ObjWeeks.Thursday = value;
            }
        }
        public bool Friday
        {
            get
            {
                return ObjWeeks.Friday;
            }
            set
            {
                ObjWeeks.Friday = value;
            }
        }
        public bool Saturday
        {
            get
            {
                return ObjWeeks.Saturday;
            }
            set
            {
                ObjWeeks.Saturday = value;
            }
        }
        public bool Sunday
        {
            get
            {
                return ObjWeeks.Sunday;
            }
            set
            {
                ObjWeeks.Sunday = value;
            }
        }
        /// <summary>
        /// A value of 29, 30 or 31 is treated as "last day of the month" by monthlyInterval and by
        /// the OK check, which also sets RunOnLastDayOfMonth. The text box range check accepts 1 to
        /// 31.
        /// </summary>
        public int DayOfMonth
        {
            get
            {
                return ObjAutoModeSettings.DayOfMonth;
            }
            set
            {
                ObjAutoModeSettings.DayOfMonth = value;
            }
        }
        /// <summary>
        /// Backed by NoOfMonths. monthlyInterval uses it as the month step, and the text box range
        /// check accepts 1 to 12.
        /// </summary>
        public int RecurXMonth
        {
            get
            {
                return ObjAutoModeSettings.NoOfMonths;
            }
            set
            {
                ObjAutoModeSettings.NoOfMonths = value;
            }
        }
        /// <summary>
        /// Plain auto-properties with no notification of their own. The show...CommandSection
        /// methods set exactly one grid to Visible and then raise all three names by hand.
        /// </summary>
        public Visibility DailyGridVisibility { get; set; } = Visibility.Hidden;
        public Visibility WeeklyGridVisibility { get; set; } = Visibility.Hidden;
        public Visibility MonthlyGridVisibility { get; set; } = Visibility.Hidden;
        /// <summary>
        /// Filled once by setDateFormatUsingCulture from the constructor, for the date pickers to
        /// bind to.
        /// </summary>
        public string CulutureWiseDateFormat { get; set; }
        public string CulutureWiseTimeFormat { get; set; }

        #region TabIndex
        /// <summary>
        /// None of the tab-index setters notify. reArrangeTabIndexes and CancelButtonGotFocus
        /// assign a whole set and then raise every name, and the value 99 pushes controls of hidden
        /// sections to the end of the tab order.
        /// </summary>
        public int CancelButtonTabIndex
        {
            get
            {
                return cancelButtonTabIndex;
            }
            set
            {
                cancelButtonTabIndex = value;
            }
        }
        public int DefaultButtonTabIndex
        {
            get
            {
                return defaultbuttonTabIndex;
            }
            set
            {
                defaultbuttonTabIndex = value;
            }
        }
        public int OkButtonTabIndex
        {
            get
            {
                return okButtonTabIndex;
            }
            set
            {
                okButtonTabIndex = value;
            }
        }
        public int WeeklyButtonTabIndex
        {
            get
            {
                return weeklyButtonTanIndex;
            }
            set
            {
                weeklyButtonTanIndex = value;
            }
        }
        public int MonthlyButtonTabIndex
        {
            get
            {
                return monthlyButtonTabIndex;
            }
            set
            {
                monthlyButtonTabIndex = value;
            }
        }
        public int CustomTimeRadioButtonTabIndex
        {
            get
            {
                return customTimeRadioButtonTabIndex;
            }
            set
            {
                customTimeRadioButtonTabIndex = value;
            }
        }
        public int EveryXHoursRadioButtonTabIndex
        {
            get
            {
                return everyXHoursRadioButtonTabIndex;
            }
            set
            {
                everyXHoursRadioButtonTabIndex = value;
            }
        }
        public int EveryXHoursTextBoxTabIndex
        {
            get
            {
                return everyXHoursTextBoxTabIndex;
            }
            set
            {
                everyXHoursTextBoxTabIndex = value;
            }
        }
        public int DailyButtonTabIndex
        {
            get
            {
                return dailyButtonTabIndex;
            }
            set
            {
                dailyButtonTabIndex = value;
            }
        }
        public int EveryXMinutesComboTabIndex
        {
            get
            {
                return everyXMinutesComboTabIndex;
            }
            set
            {
                everyXMinutesComboTabIndex = value;
            }
        }
        #endregion

        #region XAMInputFields
        /// <summary>
        /// The date and time halves that the pickers edit. They are plain fields without
        /// notification. getSettings and updateAllProperties split StartDateTime and EndDateTime
        /// into them, and the lost-focus handlers, updateTimerControl and
        /// performValidationAndSaveSettings join them again, keeping whole seconds only.
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return startDate;
            }
            set
            {
                startDate = value;
            }
        }
        public TimeSpan StartTime
        {
            get
            {
                return startTime;
            }
            set
            {
                startTime = value;
            }
        }
        public DateTime EndDate
        {
            get
            {
                return endDate;
            }
            set
            {
                endDate = value;
            }
        }
        public TimeSpan EndTime
        {
            get
            {
                return endTime;
            }
            set
            {
                endTime = value;
            }
        }
        #endregion

        #region CustomTimeRadioButton & TimeXAML
        public int CustomTimePickerTabIndex
        {
            get
            {
                return customeTimePickerTabIndex;
            }
            set
            {
                customeTimePickerTabIndex = value;
            }
        }
        #endregion
        private int monthlyButtonTabIndex = 5;
        /// <summary>
        /// A public static wrapper, so code outside this instance can make the next validation pass
        /// be skipped (for example, cancelling while a text box still holds a bad value).
        /// areTextBoxValuesValid clears it afterwards.
        /// </summary>
        public static bool IsCallFromCancelButton
        {
            get
            {
                return isCallFromCancelButton;
            }
            set
            {
                isCallFromCancelButton = value;
            }
        }

        /// <summary>
        /// Set to a different left inset for the en-US and ja-JP monthly layouts in
        /// showMonthlyCommandSection. Other languages leave the previous value.
        /// </summary>
        public Thickness MonthlyTimePickerMargin { get; set; }

        /// <summary>
        /// Only one of these stacks is made visible, and only in monthly mode according to the
        /// selected language. The daily and weekly sections hide both.
        /// </summary>
        public Visibility StackforJapanese { get; set; } = Visibility.Hidden;
        public Visibility StackforEnglish { get; set; } = Visibility.Hidden;

        #region RelayCommands       
        /// <summary>
        /// The constructor assigns every command once. Their public setters let the view or a test
        /// replace them, but nothing in this class does.
        /// </summary>
        public ICommand CommandDaily { get; set; }
        public ICommand CommandWeekly { get; set; }
        public ICommand CommandMonthly { get; set; }
        public ICommand CommandGotFocusDaily { get; set; }
        public ICommand CommandGotFocusWeekly { get; set; }
        public ICommand CommandGotFocusMonthly { get; set; }
        public ICommand DefaultSettingsCommand { get; set; }
        public ICommand LostFocusCommand { get; set; }
        public ICommand ShortcutCommand { get; set; }
        public ICommand ShortcutCommandForEndDate { get; set; }
        public ICommand CancelButtonCommand { get; set; }
        public ICommand ClosingCommand { get; set; }
        public ICommand CommandCancelButtonGotFocus { get; set; }
        public ICommand CommandCustomTimeRadioButtonGotFocus { get; set; }
        public ICommand CommandEveryXHoursRadioButtonGotFocus { get; set; }
        public ICommand RecurDayCommand { get; set; }
        public ICommand RecurEveryXHoursCommand { get; set; }
        public ICommand RecurEveryXMinutesCommand { get; set; }
        public ICommand RecurEveryWeekCommand { get; set; }
        public ICommand RecurDayOfMonthCommand { get; set; }
        public ICommand RecurEveryMonthCommand { get; set; }
        public ICommand CommandStartDateLostFocus { get; set; }
        public ICommand CommandStartTimeLostFocus { get; set; }
        public ICommand CommandEndDateLostFocus { get; set; }
        public ICommand CommandEndTimeLostFocus { get; set; }
        public ICommand CommandDefaultButtonGotFocus { get; set; }
        public ICommand CommandGotFocus { get; set; }
        public ICommand TimePreviewMouseLeftButtonDownCommand { get; set; }
        public ICommand CommandCustomTimeRadioButtonChecked { get; set; }
        public ICommand CommandEveryXHoursRadioButtonChecked { get; set; }
        public ICommand EveryXMinutesGotFocusCommand { get; set; }
        public ICommand CommonGotFocusCommand { get; set; }
        #endregion

        RelayCommand<SelectedField> _okCommand;

        /// <summary>
        /// Each read of the getter builds a new RelayCommand around OnOK and overwrites _okCommand.
        /// The SelectedField parameter carries the dialog's controls so validation can move focus
        /// to the field at fault.
        /// </summary>
        public RelayCommand<SelectedField> OkButtonCommand
        {
            get
            {
                _okCommand = new RelayCommand<SelectedField>(OnOK);
                return _okCommand;
            }
        }

        /// <summary>
        /// Created fresh on each OK press whose input or output folder is on a network path, and
        /// passed to the service-account dialog. OnOK then reads its CancelPressed flag.
        /// </summary>
        private ServiceSettingsViewModel serviceSettingsViewModel;
        /// <summary>
        /// Last accepted values for each numeric field. When a check fails, the model value is
        /// restored from these, and they are updated only after a value passes.
        /// </summary>
        private int previousEveryXHour;
        private int previousEveryXMinutes;
        private int PreviousRecurNoOfDays;
        private int PreviousRecurXWeeks;
        private int previousDayOfMonth;
        private int previousRecurXMonth;
        private DialogService serviceSettingdialogService;
        private int weeklyButtonTanIndex = 5;
        private int dailyButtonTabIndex = 5;
        private int everyXMinutesComboTabIndex;
        /// <summary>
        /// Cleared at the start of OnOK and set to true only at the end of a fully passing
        /// performValidationAndSaveSettings run. It is the only signal OnOK has that saving may go
        /// on.
        /// </summary>
        private bool isValidationSusccessful;
        /// <summary>
        /// Holds the computed next run times: NextExecutionTime for daily and monthly modes, and
        /// one per weekday for weekly mode. These are copied into the shared store by
        /// setProperties.
        /// </summary>
        public Model.Configuration.AutoModeConfig ObjAutoModeConfig = new Model.Configuration.AutoModeConfig();
        /// <summary>
        /// The working copy of the schedule that the bound properties read and write. setProperties
        /// puts this object into the shared store.
        /// </summary>
        public Model.Configuration.AutoModeSettings ObjAutoModeSettings = new Model.Configuration.AutoModeSettings();
        public Model.Configuration.Weeks ObjWeeks = new Model.Configuration.Weeks();


        /// <summary>
        /// The order of steps matters. Commands are wired first, then getSettings fills the working
        /// objects, then the date format is chosen, and then setInterval computes the first
        /// next-run times. setInterval also shows the right section and tab order, since
        /// lastControl is still null at that point.
        /// </summary>
        public AutoModeViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;

            //Relay Commands
            CommandDaily = new RelayCommand(showDailyCommandSection);
            CommandWeekly = new RelayCommand(showWeeklyCommandSection);
            CommandMonthly = new RelayCommand(showMonthlyCommandSection);
            CommandGotFocusDaily = new RelayCommand<RadioButton>(checkDailyRadioBtn);
            CommandGotFocusWeekly = new RelayCommand<RadioButton>(checkWeeklyRadioBtn);
            CommandGotFocusMonthly = new RelayCommand<RadioButton>(checkMonthlyRadioBtn);
            DefaultSettingsCommand = new RelayCommand(restoreDefault);
            LostFocusCommand = new RelayCommand<object>(lostTextBoxFocus);
            ShortcutCommand = new RelayCommand<C1.WPF.DateTimeEditors.C1DatePicker>(StartDateTimeShortCut);
            ShortcutCommandForEndDate = new RelayCommand<C1.WPF.DateTimeEditors.C1DatePicker>(EndDateTimeShortCut);
            CancelButtonCommand = new RelayCommand(CancelWindow);
            ClosingCommand = new RelayCommand<CancelEventArgs>(OnClosing);
            CommandCancelButtonGotFocus = new RelayCommand(CancelButtonGotFocus);
            CommandCustomTimeRadioButtonGotFocus = new RelayCommand(CustomTimeRadioBtnControlGotFocus);
            CommandEveryXHoursRadioButtonGotFocus = new RelayCommand(EveryXHoursRadioButtonGotFocus);
            RecurDayCommand = new RelayCommand<TextBox>(RecurDayChanged);
            RecurEveryXHoursCommand = new RelayCommand<TextBox>(RecurEveryXHoursChanged);
            RecurEveryXMinutesCommand = new RelayCommand<ComboBox>(RecurEveryXMinutesChanged);
            RecurEveryWeekCommand = new RelayCommand<TextBox>(RecurEveryWeekChanged);
            RecurDayOfMonthCommand = new RelayCommand<TextBox>(RecurDayOfMonthChanged);
            RecurEveryMonthCommand = new RelayCommand<TextBox>(RecurEveryXMonthChanged);
            CommandStartDateLostFocus = new RelayCommand(startDateLostFocus);
            CommandStartTimeLostFocus = new RelayCommand(startTimeLostFocus);
            CommandEndDateLostFocus = new RelayCommand(endDateLostFocus);
            CommandEndTimeLostFocus = new RelayCommand(endTimeLostFocus);
            CommandGotFocus = new RelayCommand<object>(GotFocusEventHandler);
            TimePreviewMouseLeftButtonDownCommand = new RelayCommand<object>(TimeValueChangedEventHandler);
            CommandCustomTimeRadioButtonChecked = new RelayCommand(CustomTimeRadioButtonChecked);
            CommandEveryXHoursRadioButtonChecked = new RelayCommand(EveryXHoursRadioButtonChecked);
            EveryXMinutesGotFocusCommand = new RelayCommand(EveryXMinutesGotFocus);
            CommonGotFocusCommand = new RelayCommand<object>(CommonGotFocus);

            // setInterval must run after getSettings because it reads StartDateTime, the interval
            // mode and the recurrence counts that getSettings has just loaded.
            getSettings();
            setDateFormatUsingCulture();
            setInterval();
            // Clears any static cancel flag left by an earlier dialog instance, so the first
            // validation in this dialog is not skipped.
            AutoModeViewModel.IsCallFromCancelButton = false;
            lastControl = null;
            // Overrides the index that reArrangeTabIndexes gave the Cancel button during
            // setInterval. No notification is raised, so the value holds until the next
            // rearrangement.
            CancelButtonTabIndex = 100;
        }

        /// <summary>
        /// Fills the working objects from the shared auto-mode store. The settings file is read
        /// only when the store has no cached data and the file exists. If the store is still null
        /// after that, the first property read throws, and the catch logs it, leaving the working
        /// objects at their constructed defaults.
        /// </summary>
        private void getSettings()
        {
            try
            {
                if (ToolAutoModeSettingData.Instance.AutoModeConfigData == null)
                {
                    if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                    {
                        ToolAutoModeSettingData.Instance.AutoModeConfigData = AutoModeSettingFileIO.ReadUserFile();
                    }
                }
                ObjAutoModeSettings.AutoModeEnable = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable;
                // DateTime.MinValue marks an unset time. An unset start becomes now, and an unset
                // end becomes now plus one day, so a new schedule opens with a one-day window.
                ObjAutoModeSettings.StartDateTime = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.StartDateTime == DateTime.MinValue ? DateTime.Now : ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.StartDateTime;
                ObjAutoModeSettings.EndDateTime = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EndDateTime == DateTime.MinValue ? DateTime.Now.AddDays(1) : ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EndDateTime;

                // Splits the combined values into the separate date and time fields that the
                // pickers bind to. For example, a start of 14:30:05 on some day gives StartDate at
                // midnight of that day and StartTime 14:30:05.
                StartDate = new DateTime(StartDateTime.Year, StartDateTime.Month, StartDateTime.Day);
                StartTime = new TimeSpan(StartDateTime.Hour, StartDateTime.Minute, StartDateTime.Second);
                EndDate = new DateTime(EndDateTime.Year, EndDateTime.Month, EndDateTime.Day);
                EndTime = new TimeSpan(EndDateTime.Hour, EndDateTime.Minute, EndDateTime.Second);

                ObjAutoModeSettings.SelectedIntervalMode = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.SelectedIntervalMode;

                ObjAutoModeSettings.RecurNoOfDays = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.RecurNoOfDays;
                PreviousRecurNoOfDays = ObjAutoModeSettings.RecurNoOfDays;
                ObjAutoModeSettings.DailyIntervalMode = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.DailyIntervalMode;
                ObjAutoModeSettings.RunAtTime = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.RunAtTime;

                ObjAutoModeSettings.EveryXHours = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EveryXHours;
                // Turns stored minutes into the combo index through the notifying property: 15
                // gives 1, 30 gives 2 and 45 gives 3. Any other stored value, such as 20, falls to
                // 0.
                switch (ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EveryXMinutes)
                {
                    case 0: EveryXMinutes = 0;
                        break;
                    case 15: EveryXMinutes = 1;
                        break;
                    case 30: EveryXMinutes = 2;
                        break;
                    case 45: EveryXMinutes = 3;
                        break;
                    default: EveryXMinutes = 0;
                        break;
                }
                // Takes the loaded values as the first "last accepted" values, so a failed check
                // right after opening goes back to what was saved.
                previousEveryXHour = ObjAutoModeSettings.EveryXHours;
                previousEveryXMinutes = ObjAutoModeSettings.EveryXMinutes;

                //GetWeeks 
                ObjWeeks.Monday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Monday;
                ObjWeeks.Tuesday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Tuesday;
                ObjWeeks.Wednesday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Wednesday;
                ObjWeeks.Thursday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Thursday;
                ObjWeeks.Friday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Friday;
                ObjWeeks.Saturday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Saturday;
                ObjWeeks.Sunday = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks.Sunday;

                ObjAutoModeSettings.RecurNoOfWeek = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.RecurNoOfWeek;
                PreviousRecurXWeeks = ObjAutoModeSettings.RecurNoOfWeek;
                // The settings' Weeks is set to the store's own Weeks object, while ObjWeeks above
                // holds a separate copy of the same flags that the day checkboxes edit.
                ObjAutoModeSettings.Weeks = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.Weeks;

                ObjAutoModeSettings.DayOfMonth = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.DayOfMonth;
                previousDayOfMonth = ObjAutoModeSettings.DayOfMonth;
                ObjAutoModeSettings.NoOfMonths = ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.NoOfMonths;
                previousRecurXMonth = ObjAutoModeSettings.NoOfMonths;

                ObjAutoModeConfig.NetworkDriveSettings = ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings;
            }
            catch (Exception e)
            {
                // Any failure while loading is only logged. The dialog then opens with whatever
                // fields were set before the exception.
                Logger.Logger.Log(e);
            }
        }

        /// <summary>
        /// Resets every setting to its default after a yes/no confirmation. The date and time
        /// halves are first joined into StartDateTime and EndDateTime. If a text box is pending, it
        /// must pass validation before the prompt appears; when it fails, that method has already
        /// shown its own warning and no prompt follows.
        /// </summary>
        private async void restoreDefault()
        {
            updateTimerControl();
            try
            {
                if (lastControl == null || lastControl.GetType() != typeof(TextBox))
                {
                    // Awaited, so this async void handler returns to the caller while the prompt
                    // is open. An exception from the dialog still reaches the catch below.
                    bool result = await dialogService.ShowYesNoMessagBox(Properties.Resources.AutoModeDefaultValueInfoMsg, MessageTypes.INFORMATION);
                    if (result)
                    {
                        updateAllProperties();
                    }
                }
                else if (areTextBoxValuesValid())
                {
                    bool result = await dialogService.ShowYesNoMessagBox(Properties.Resources.AutoModeDefaultValueInfoMsg, MessageTypes.INFORMATION);
                    if (result)
                    {
                        updateAllProperties();
                    }

                }
            }
            catch (Exception e)
            {
                Logger.Logger.Log(e);
            }
        }

        /// <summary>
        /// When auto mode is on, the save path needs a passing service-status check, then a passing
        /// validation, and, for network folders, a confirmed service-account dialog. Only then does
        /// it start the timer, save, update the tray icon and close. When auto mode is off, it
        /// saves and closes without validation.
        /// </summary>
        internal void OnOK(SelectedField obj)
        {
            // Cleared first so a result from an earlier OK press cannot let this press through.
            isValidationSusccessful = false;
            if (AutoModeEnable)
            {
                if (AutoModeTimer.CheckAutoModeServiceStatus(dialogService) == true)
                {
                    // This async method contains no await, so it runs to completion before the
                    // flag below is read.
                    performValidationAndSaveSettings(obj);
                    if (isValidationSusccessful)
                    {
                        // Network folders need the service-account dialog before the timer starts.
                        // Local folders go straight to starting the timer and saving.
                        if (checkIfPathIsOnNetwokDrive())
                        {
                            serviceSettingdialogService = new DialogService();
                            serviceSettingsViewModel = new ServiceSettingsViewModel(serviceSettingdialogService);

                            // changeAutoModeServiceSettings runs first because of the
                            // short-circuit &&, so CancelPressed reflects whatever the dialog it
                            // showed left on that view model. A false result or a cancel leaves
                            // this dialog open with nothing saved.
                            if (changeAutoModeServiceSettings() && serviceSettingsViewModel.CancelPressed == false)
                            {
                                timerStart();
                                setProperties();
                                setSystemTrayIcon();
                                dialogService.CloseDialog();
                            }
                        }
                        else
                        {
                            timerStart();
                            setProperties();
                            setSystemTrayIcon();
                            dialogService.CloseDialog();
                        }
                    }
                }
            }
            else
            {
                // With auto mode off, the schedule fields are written as they stand and no
                // next-run time is computed here.
                setProperties();
                setSystemTrayIcon();
                dialogService.CloseDialog();
            }
        }

        /// <summary>
        /// Finds which account the auto-mode service runs under and shows the matching dialog. An
        /// empty result from the service query falls back to the stored network-drive user name;
        /// otherwise the stored name is updated to match the service. Any exception is shown in a
        /// message box, logged, and turned into false.
        /// </summary>
        private bool changeAutoModeServiceSettings()
        {
            try
            {
                string autoModeServiceUserName = getServiceUserName();
                if (string.IsNullOrEmpty(autoModeServiceUserName))
                {
                    autoModeServiceUserName = ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName;
                }
                else
                {
                    if (autoModeServiceUserName != ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName)
                    {
                        ToolAutoModeSettingData.Instance.AutoModeConfigData.NetworkDriveSettings.NetworkDriveUserName = autoModeServiceUserName;
                    }
                }

                // "LocalSystem" is the built-in account name that Windows reports for services
                // running as the local system.
                if (autoModeServiceUserName == "LocalSystem")
                {
                    // Showing the service-settings view needs the current Windows user to be in
                    // the local Administrators role. Otherwise the user is warned and false stops
                    // the OK path.
                    if (new WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator))
                    {
                        serviceSettingdialogService.ShowDialog(typeof(AutoModeServiceSettingsView), serviceSettingsViewModel);
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.ServiceUserChangeAdmin, MessageTypes.WARNING);
                        return false;
                    }
                }
                else
                {
                    // Any other service account only gets a confirmation view. The method returns
                    // true afterwards, and OnOK then checks CancelPressed.
                    serviceSettingdialogService.ShowDialog(typeof(ServiceSettingsConfirmView), serviceSettingsViewModel);
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
                Logger.Logger.Log(e);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Asks WMI for the Win32_Service row with the name in the query and reads its startname
        /// column, which is the account the service logs on as. If nothing matches, the result is
        /// an empty string; if several rows came back, the last one read would win.
        /// </summary>
        private string getServiceUserName()
        {
            string username = string.Empty;

            SelectQuery Sq = new SelectQuery(string.Format("select name, startname from Win32_Service where name = '{0}'", "GTAutoModeService"));

            using (ManagementObjectSearcher objSearcher = new ManagementObjectSearcher(Sq))
            {
                foreach (ManagementObject service in objSearcher.Get())
                {
                    username = service["startname"].ToString();
                }
            }

            return username;
        }

        /// <summary>
        /// True when either the input folder or the output folder path starts with a backslash, as
        /// a UNC path such as two backslashes followed by a server name does. Mapped drive letters
        /// are not treated as network paths here.
        /// </summary>
        private bool checkIfPathIsOnNetwokDrive()
        {
            if (ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath.StartsWith(@"\") ||
                 ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.Path.StartsWith(@"\"))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Joins the date and time halves, checks the pending text box or the every-X-hours values,
        /// and then checks, in order, that the settings file exists, that end is after start, the
        /// weekday selection and the monthly last-day confirmation. Next run times are computed
        /// only after these checks pass. Each failure shows a warning and returns with
        /// isValidationSusccessful still false.
        /// </summary>
        internal async void performValidationAndSaveSettings(SelectedField obj)
        {
            // Must come first, because the date comparison, setInterval and the recurrence checks
            // below all read StartDateTime and EndDateTime rather than the separate halves.
            StartDateTime = new DateTime(StartDate.Year, StartDate.Month, StartDate.Day, StartTime.Hours, StartTime.Minutes, StartTime.Seconds);
            EndDateTime = new DateTime(EndDate.Year, EndDate.Month, EndDate.Day, EndTime.Hours, EndTime.Minutes, EndTime.Seconds);

            try
            {
                bool isValid = true;

                //Check the last edited text box
                if (lastControl != null && lastControl.GetType() == typeof(TextBox))
                {
                    isValid = areTextBoxValuesValid(obj, true);
                }
                //Check if timespan value is not there
                else if (AutoModeEnable && SelectedIntervalMode == IntervalMode.Daily &&
                        DailyIntervalMode == DailyIntervalMode.EveryXHours &&
                        ObjAutoModeSettings.EveryXHours <= 0 && ObjAutoModeSettings.EveryXMinutes <= 0)
                {
                    // Reached only when no text box is pending. It covers every-X-hours mode with
                    // hours at 0 and the minute index at 0, which would give no interval at all.
                    isValid = false;
                    dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForEveryHoursNMinsInfoMsg, MessageTypes.WARNING);
                    TextBox txtEveryHours = obj.EveryHoursTextBox as TextBox;
                    txtEveryHours.Focus();
                }
                //Finally
                if (isValid)
                {

                    //Check if the setting file exists
                    if (!File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                    {
                        dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.WARNING);
                        return;
                    }
                    //Compare dates
                    if (EndDateTime <= StartDateTime)
                    {
                        // Equal start and end times are rejected as well, since the comparison is
                        // less than or equal.
                        dialogService.ShowMessageBox(Properties.Resources.EndDateLessThemStartDateErrMsg, MessageTypes.WARNING);
                        return;
                    }
                    //WeeklyInterval is Selected but no one has been checked
                    if (SelectedIntervalMode == IntervalMode.Weekly && (Monday == false && Tuesday == false && Wednesday == false && Thursday == false && Friday == false && Saturday == false && Sunday == false))
                    {
                        // Unchecking all seven days in weekly mode would leave no day to compute,
                        // so focus moves to the Monday checkbox from SelectedField.
                        dialogService.ShowMessageBox(Properties.Resources.WeekDaySelectionErrMsg, MessageTypes.WARNING);
                        CheckBox chkMonday = obj.MondayChkBox as CheckBox;
                        chkMonday.Focus();
                        return;
                    }
                    //Monthly Intervals
                    if (SelectedIntervalMode == IntervalMode.Monthly)
                    {
                        // Days 29 to 31 do not exist in every month, so the user must confirm
                        // running on the last day instead. The message is formatted with the
                        // chosen day.
                        if (DayOfMonth == 29 || DayOfMonth == 30 || DayOfMonth == 31)
                        {
                            // The flag is set before the prompt, so it stays set even if the user
                            // cancels.
                            ObjAutoModeSettings.RunOnLastDayOfMonth = true;
                            MessageBoxResult result = dialogService.ShowOkCancelMessageBox(string.Format(Properties.Resources.AutoModeFeverDaySelectedInfoMsg, DayOfMonth), MessageTypes.WARNING);
                            if (result == MessageBoxResult.OK)
                            {
                                // On confirmation the next time is computed and only the
                                // daily/monthly end-time check runs. The weekly check is not
                                // needed because the mode here is monthly.
                                setInterval();
                                isSingleRecurence = false;
                                checkSingleRecurenceforDailyMonthly();
                                if (isSingleRecurence)
                                {
                                    return;
                                }
                                else
                                {
                                    isValidationSusccessful = true;
                                    return;
                                }
                            }
                            else
                            {
                                // Focus goes to the month text box of the layout in use:
                                // MonthTextBox for en-US and JapaneseTextBox for any other
                                // language.
                                if (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage == "en-US")
                                {
                                    TextBox txtMonth = obj.MonthTextBox as TextBox;
                                    txtMonth.Focus();
                                }
                                else
                                {
                                    TextBox txtMonthJapanese = obj.JapaneseTextBox as TextBox;
                                    txtMonthJapanese.Focus();
                                }
                                return;
                            }
                        }
                    }
                    // Computes the next run times, and then each single-recurrence check may set
                    // isSingleRecurence. The weekly check acts only in weekly mode and the
                    // daily/monthly check only in those modes, so calling both is harmless.
                    setInterval();
                    isSingleRecurence = false;
                    checkSingleRecurenceforDailyMonthly();
                    checkSingleRecurenceforWeeklyInterval();
                    if (!isSingleRecurence)
                    {
                        isValidationSusccessful = true;
                    }


                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }

        }

        /// <summary>
        /// Puts the next run time for daily mode into ObjAutoModeConfig.NextExecutionTime. It also
        /// shows the daily section. How the time is found depends on DailyIntervalMode: Recur uses
        /// a fixed time of day every RecurNoOfDays days, and EveryXHours steps forward from the
        /// start time.
        /// </summary>
        private void dailyInterval()
        {
            showDailyCommandSection();
            switch (DailyIntervalMode)
            {
                case DailyIntervalMode.Recur:
                    // Example: start at 08:00 and RunAtTime 09:00 gives the first run at 09:00 on
                    // the start day. If RunAtTime is 09:00 and the start is 14:00, that moment has
                    // passed, so the run moves RecurNoOfDays days ahead at 09:00.
                    if (RunAtTime > StartDateTime.TimeOfDay)
                    {
                        ObjAutoModeConfig.NextExecutionTime = new DateTime(StartDateTime.Year, StartDateTime.Month, StartDateTime.Day, RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);
                    }
                    else
                    {
                        DateTime tempDateTime = StartDateTime;
                        tempDateTime = tempDateTime.AddDays(RecurNoOfDays);
                        ObjAutoModeConfig.NextExecutionTime = new DateTime(tempDateTime.Year, tempDateTime.Month, tempDateTime.Day, RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);
                    }
                    // Moves forward in steps of RecurNoOfDays until the run is after the current
                    // time. With a step of 2 and a first candidate three days in the past, two
                    // steps are added, giving a time one day ahead. A step of at least 1 is needed
                    // for the loop to advance.
                    while (ObjAutoModeConfig.NextExecutionTime <= DateTime.Now)
                    {
                        ObjAutoModeConfig.NextExecutionTime = ObjAutoModeConfig.NextExecutionTime.AddDays(RecurNoOfDays);
                    }
                    break;
                case DailyIntervalMode.EveryXHours:
                    // The search starts at the start time itself. When auto mode is off, no
                    // stepping happens and the result stays StartDateTime.
                    DateTime tempEveryXHours = StartDateTime;
                    ObjAutoModeConfig.NextExecutionTime = StartDateTime;

                    if (AutoModeEnable)
                    {
                        if (EveryXHours > 0 || EveryXMinutes > 0)
                        {
                            // The outer loop repeats until the candidate passes the current time.
                            // Each pass of the inner loop adds up to 24 steps of EveryXHours hours
                            // plus the minute index times 15 minutes.
                            while (tempEveryXHours < DateTime.Now)
                            {
                                for (int counter = 1; counter <= 24; counter++)
                                {
                                    if (EveryXHours > 0)
                                    {
                                        tempEveryXHours = tempEveryXHours.AddHours(EveryXHours);
                                    }
                                    if (EveryXMinutes > 0)
                                    {
                                        // EveryXMinutes here is the combo index (0 to 3), not
                                        // minutes, so each index step is 15 minutes and index 2
                                        // adds 30.
                                        tempEveryXHours = tempEveryXHours.AddMinutes(EveryXMinutes * 15);
                                    }
                                    // When a step moves into a different day of the month than the
                                    // last recorded run, RecurNoOfDays - 1 extra days are added.
                                    // That time is recorded, and the inner loop stops if it is
                                    // already in the future. Example: start 20:00, every 6 hours,
                                    // RecurNoOfDays 2: the step to 02:00 the next day crosses
                                    // midnight and one more day is added, giving 02:00 two days
                                    // after the start.
                                    if (tempEveryXHours.Day != ObjAutoModeConfig.NextExecutionTime.Day)
                                    {
                                        tempEveryXHours = tempEveryXHours.AddDays(RecurNoOfDays - 1);
                                        ObjAutoModeConfig.NextExecutionTime = tempEveryXHours;
                                        if (tempEveryXHours > DateTime.Now)
                                        {
                                            break;
                                        }
                                        else
                                        {
                                            continue;
                                        }
                                    }
                                    // Stops as soon as a step lands after the current time.
                                    // Example: start 08:00, every 6 hours, current time 13:00
                                    // gives 14:00.
                                    if (tempEveryXHours > DateTime.Now)
                                    {
                                        break;
                                    }
                                }
                            }
                        }
                        else
                        {
                            dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.WARNING);
                        }
                    }
                    // Whatever the stepping reached becomes the next run. With auto mode off, or
                    // with both intervals at zero, this is StartDateTime unchanged.
                    ObjAutoModeConfig.NextExecutionTime = tempEveryXHours;
                    break;
            }
        }

        /// <summary>
        /// Computes one next run time per checked weekday into the NextExecutionTime{Day} fields
        /// and shows the weekly section. Unchecked days keep whatever value those fields already
        /// held, such as DateTime.MinValue after a reset.
        /// </summary>
        private void weeklyInterval()
        {
            showWeeklyCommandSection();
            ObjWeeks.Monday = Monday;
            ObjWeeks.Tuesday = Tuesday;
            ObjWeeks.Wednesday = Wednesday;
            ObjWeeks.Thursday = Thursday;
            ObjWeeks.Friday = Friday;
            ObjWeeks.Saturday = Saturday;
            ObjWeeks.Sunday = Sunday;

            // DayOfWeek is 0 for Sunday, so subtracting it gives the Sunday on or before the start
            // date. That Sunday, set to RunAtTime, is the base that each weekday is offset from.
            DateTime tempSunday = StartDateTime.AddDays(-(int)StartDateTime.DayOfWeek);
            tempSunday = new DateTime(tempSunday.Year, tempSunday.Month, tempSunday.Day, RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);


            // For each checked day d (Monday 1 to Saturday 6, Sunday 7), the run in the start week
            // is used if it is not before the start. Otherwise it moves RecurXWeeks weeks later.
            // Example: start Wednesday 10:00, RunAtTime 09:00, every 2 weeks: Thursday gives this
            // Thursday 09:00, while Monday and Wednesday 09:00 are before the start, so each moves
            // 14 days ahead.
            if (Monday)
            {
                if (tempSunday.AddDays(1) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeMonday = tempSunday.AddDays(1);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeMonday = tempSunday.AddDays((7 * RecurXWeeks) + 1);
                }
            }
            if (Tuesday)
            {
                if (tempSunday.AddDays(2) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeTuesday = tempSunday.AddDays(2);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeTuesday = tempSunday.AddDays((7 * RecurXWeeks) + 2);
                }

            }
            if (Wednesday)
            {
                if (tempSunday.AddDays(3) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeWednesday = tempSunday.AddDays(3);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeWednesday = tempSunday.AddDays((7 * RecurXWeeks) + 3);
                }
            }
            if (Thursday)
            {
                if (tempSunday.AddDays(4) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeThursday = tempSunday.AddDays(4);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeThursday = tempSunday.AddDays((7 * RecurXWeeks) + 4);
                }
            }
            if (Friday)
            {
                if (tempSunday.AddDays(5) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeFriday = tempSunday.AddDays(5);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeFriday = tempSunday.AddDays((7 * RecurXWeeks) + 5);
                }
            }
            if (Saturday)
            {
                if (tempSunday.AddDays(6) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeSaturday = tempSunday.AddDays(6);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeSaturday = tempSunday.AddDays((7 * RecurXWeeks) + 6);
                }
            }
            // Sunday uses offset 7, the Sunday after the base Sunday, so Sunday is placed at the
            // end of the week rather than the start.
            if (Sunday)
            {
                if (tempSunday.AddDays(7) >= StartDateTime)
                    ObjAutoModeConfig.NextExecutionTimeSunday = tempSunday.AddDays(7);
                else
                {
                    ObjAutoModeConfig.NextExecutionTimeSunday = tempSunday.AddDays((7 * RecurXWeeks) + 7);
                }
            }

        }

        /// <summary>
        /// Puts the next monthly run into NextExecutionTime and shows the monthly section. It first
        /// tries the chosen day at RunAtTime in the start month; if that is before the start, it
        /// moves RecurXMonth months on from the start. Days 29 to 31 are treated as the last day of
        /// the month.
        /// </summary>
        private void monthlyInterval()
        {
            showMonthlyCommandSection();
            int tempDayOfMonth = DayOfMonth;
            //Last Day of Month       
            if (DayOfMonth == 29 || DayOfMonth == 30 || DayOfMonth == 31)
            {
                // Example: DayOfMonth 31 with a start in a 30-day month gives day 30, and in a
                // 28-day February gives day 28. RunOnLastDayOfMonth is only ever set to true in
                // this class.
                tempDayOfMonth = DateTime.DaysInMonth(StartDateTime.Year, StartDateTime.Month);
                ObjAutoModeSettings.RunOnLastDayOfMonth = true;
            }
            DateTime tempDateTime = new DateTime(StartDateTime.Year, StartDateTime.Month, tempDayOfMonth, RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);
            if (tempDateTime >= (StartDateTime))
            {

                // A candidate on or after the start but already past (an old start date) moves
                // RecurXMonth months ahead once. If that is still past, it is not moved again.
                // DateTime.AddMonths clamps the day, so a run on the 31st plus one month lands on
                // the 30th of a 30-day month.
                if (tempDateTime < DateTime.Now)
                {
                    ObjAutoModeConfig.NextExecutionTime = tempDateTime.AddMonths(RecurXMonth);
                }
                else
                {
                    ObjAutoModeConfig.NextExecutionTime = tempDateTime;
                }
            }
            else
            {
                // Example: DayOfMonth 15, every 2 months, start on the 20th gives day 15 two
                // months after the start month, at RunAtTime.
                DateTime tempStartDateTime = StartDateTime;
                tempStartDateTime = tempStartDateTime.AddMonths(RecurXMonth);

                if (ObjAutoModeSettings.RunOnLastDayOfMonth)
                {
                    // Keeps the day valid in the target month. DayOfMonth 31 landing in a 30-day
                    // month gives the 30th.
                    if (DayOfMonth > DateTime.DaysInMonth(tempStartDateTime.Year, tempStartDateTime.Month))
                    {
                        ObjAutoModeConfig.NextExecutionTime = new DateTime(tempStartDateTime.Year, tempStartDateTime.Month, DateTime.DaysInMonth(tempStartDateTime.Year, tempStartDateTime.Month), RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);
                    }
                    else
                    {
                        ObjAutoModeConfig.NextExecutionTime = new DateTime(tempStartDateTime.Year, tempStartDateTime.Month, DayOfMonth, RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);
                    }
                }
                else
                {
                    ObjAutoModeConfig.NextExecutionTime = new DateTime(tempStartDateTime.Year, tempStartDateTime.Month, DayOfMonth, RunAtTime.Hours, RunAtTime.Minutes, RunAtTime.Seconds);
                }
            }
        }

        /// <summary>
        /// Restores the default schedule into the working objects, clears all next run times,
        /// raises notifications so the view reloads, and recomputes the next runs with setInterval.
        /// It is public and is called after the restore-defaults confirmation.
        /// </summary>
        public void updateAllProperties()
        {
            try
            {
                ObjAutoModeSettings.AutoModeEnable = false;
                // Rebuilt from its parts so the start keeps whole seconds only, and the end below
                // becomes exactly one day later.
                ObjAutoModeSettings.StartDateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
                ObjAutoModeSettings.EndDateTime = new DateTime(StartDateTime.Year, StartDateTime.Month, StartDateTime.Day, StartDateTime.Hour, StartDateTime.Minute, StartDateTime.Second).AddDays(1);

                StartDate = new DateTime(StartDateTime.Year, StartDateTime.Month, StartDateTime.Day);
                StartTime = new TimeSpan(StartDateTime.Hour, StartDateTime.Minute, StartDateTime.Second);
                EndDate = new DateTime(StartDateTime.Year, StartDateTime.Month, StartDateTime.Day).AddDays(1);
                EndTime = new TimeSpan(StartDateTime.Hour, StartDateTime.Minute, StartDateTime.Second);
                // Defaults: daily Recur every 1 day at 09:00, every-X-hours set to 1 hour with
                // minute index 0, weekly every 1 week on Monday only, and monthly on day 1 every 1
                // month.
                ObjAutoModeSettings.SelectedIntervalMode = IntervalMode.Daily;
                ObjAutoModeSettings.DailyIntervalMode = DailyIntervalMode.Recur;
                ObjAutoModeSettings.RecurNoOfDays = 1;
                ObjAutoModeSettings.RunAtTime = new TimeSpan(9, 0, 0);
                ObjAutoModeSettings.EveryXHours = 1;
                ObjAutoModeSettings.EveryXMinutes = 0;
                ObjAutoModeSettings.RecurNoOfWeek = 1;
                ObjWeeks.Monday = true;
                ObjWeeks.Tuesday = false;
                ObjWeeks.Wednesday = false;
                ObjWeeks.Thursday = false;
                ObjWeeks.Friday = false;
                ObjWeeks.Saturday = false;
                ObjWeeks.Sunday = false;
                ObjAutoModeSettings.Weeks = ObjWeeks;
                ObjAutoModeSettings.DayOfMonth = 1;
                ObjAutoModeSettings.NoOfMonths = 1;
                // DateTime.MinValue is the "no run computed" marker that getSettings also uses for
                // unset start and end times.
                ObjAutoModeConfig.NextExecutionTime = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeMonday = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeTuesday = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeWednesday = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeThursday = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeFriday = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeSaturday = DateTime.MinValue;
                ObjAutoModeConfig.NextExecutionTimeSunday = DateTime.MinValue;
                //set property changed
                RaisePropertyChanged("AutoModeEnable");
                RaisePropertyChanged("StartDateTime");
                RaisePropertyChanged("EndDateTime");
                RaisePropertyChanged("StartDate");
                RaisePropertyChanged("StartTime");
                RaisePropertyChanged("EndDate");
                RaisePropertyChanged("EndTime");
                RaisePropertyChanged("SelectedIntervalMode");
                RaisePropertyChanged("DailyIntervalMode");
                RaisePropertyChanged("RecurNoOfDays");
                RaisePropertyChanged("RunAtTime");
                RaisePropertyChanged("EveryXHours");
                RaisePropertyChanged("EveryXMinutes");
                RaisePropertyChanged("RecurNoOfWeek");
                RaisePropertyChanged("Weekly");
                RaisePropertyChanged("NoOfWeek");
                RaisePropertyChanged("Monday");
                RaisePropertyChanged("Tuesday");
                RaisePropertyChanged("Wednesday");
                RaisePropertyChanged("Thursday");
                RaisePropertyChanged("Friday");
                RaisePropertyChanged("Saturday");
                RaisePropertyChanged("Sunday");
                RaisePropertyChanged("RecurXWeeks");
                RaisePropertyChanged("Monthly");
                RaisePropertyChanged("DayOfMonth");
                RaisePropertyChanged("RecurXMonth");
                // Runs after the notifications. With lastControl unchanged, the daily section only
                // reappears if no empty text box is pending, since showDailyCommandSection checks
                // that first.
                setInterval();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        private void CancelWindow()
        {
            // Set before closing so any focus or validation handler that fires while the dialog
            // closes skips its checks.
            IsWindowClose = true;
            dialogService.CloseDialog();
        }

        private void OnClosing(CancelEventArgs obj)
        {
            // Marks the window as closing for areTextBoxValuesValid and does not set obj.Cancel,
            // so the close always goes ahead.
            IsWindowClose = true;
        }


        private void timerStart()
        {
            // Checks the shared started flag so repeated OK presses do not start the timer a
            // second time.
            if (AutoModeTimer.timerStarted == false)
            {
                AutoModeTimer.start();
            }
        }

        /// <summary>
        /// Switches the view to the daily section when no text box is pending or the pending text
        /// box has text. With an empty pending text box, the mode is put back to lastIntervalMode
        /// instead, so an empty field blocks leaving the current section.
        /// </summary>
        private void showDailyCommandSection()
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox))
            {
                DailyGridVisibility = Visibility.Visible;
                WeeklyGridVisibility = Visibility.Hidden;
                MonthlyGridVisibility = Visibility.Hidden;
                StackforJapanese = Visibility.Hidden;
                StackforEnglish = Visibility.Hidden;
                RaisePropertyChanged("DailyGridVisibility");
                RaisePropertyChanged("WeeklyGridVisibility");
                RaisePropertyChanged("MonthlyGridVisibility");
                RaisePropertyChanged("StackforJapanese");
                RaisePropertyChanged("StackforEnglish");
                reArrangeTabIndexes();
            }
            else if (lastControl.GetType() == typeof(TextBox) && !string.IsNullOrEmpty(lastControl.Text))
            {
                DailyGridVisibility = Visibility.Visible;
                WeeklyGridVisibility = Visibility.Hidden;
                MonthlyGridVisibility = Visibility.Hidden;
                StackforJapanese = Visibility.Hidden;
                StackforEnglish = Visibility.Hidden;
                RaisePropertyChanged("DailyGridVisibility");
                RaisePropertyChanged("WeeklyGridVisibility");
                RaisePropertyChanged("MonthlyGridVisibility");
                RaisePropertyChanged("StackforJapanese");
                RaisePropertyChanged("StackforEnglish");
                reArrangeTabIndexes();
            }
            else
            {
                // Runs when the last text box was emptied. The interval radio buttons snap back to
                // the mode recorded by the last validation pass.
                SelectedIntervalMode = lastIntervalMode;
            }

        }
        /// <summary>
        /// The same rule as showDailyCommandSection, but it shows the weekly section.
        /// </summary>
        private void showWeeklyCommandSection()
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox))
            {
                DailyGridVisibility = Visibility.Hidden;
                WeeklyGridVisibility = Visibility.Visible;
                MonthlyGridVisibility = Visibility.Hidden;
                StackforJapanese = Visibility.Hidden;
                StackforEnglish = Visibility.Hidden;
                RaisePropertyChanged("DailyGridVisibility");
                RaisePropertyChanged("WeeklyGridVisibility");
                RaisePropertyChanged("MonthlyGridVisibility");
                RaisePropertyChanged("StackforJapanese");
                RaisePropertyChanged("StackforEnglish");
                reArrangeTabIndexes();
            }
            else if (lastControl.GetType() == typeof(TextBox) && !string.IsNullOrEmpty(lastControl.Text))
            {
                DailyGridVisibility = Visibility.Hidden;
                WeeklyGridVisibility = Visibility.Visible;
                MonthlyGridVisibility = Visibility.Hidden;
                StackforJapanese = Visibility.Hidden;
                StackforEnglish = Visibility.Hidden;
                RaisePropertyChanged("DailyGridVisibility");
                RaisePropertyChanged("WeeklyGridVisibility");
                RaisePropertyChanged("MonthlyGridVisibility");
                RaisePropertyChanged("StackforJapanese");
                RaisePropertyChanged("StackforEnglish");
                reArrangeTabIndexes();
            }
            else
            {
                SelectedIntervalMode = lastIntervalMode;
            }
        }
        /// <summary>
        /// The same rule as the daily version, but it also picks the English or Japanese monthly
        /// stack and the time-picker margin from the application language.
        /// </summary>
        private void showMonthlyCommandSection()
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox))
            {
                MonthlyGridVisibility = Visibility.Visible;
                DailyGridVisibility = Visibility.Hidden;
                WeeklyGridVisibility = Visibility.Hidden;
                // Only en-US and ja-JP are handled. Any other language leaves both stacks hidden
                // and the margin unchanged.
                switch (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage)
                {
                    case "en-US": StackforEnglish = Visibility.Visible;
                        StackforJapanese = Visibility.Hidden;
                        MonthlyTimePickerMargin = new Thickness(-1, 4, 0, -2);
                        break;
                    case "ja-JP":
                        StackforJapanese = Visibility.Visible;
                        StackforEnglish = Visibility.Hidden;
                        MonthlyTimePickerMargin = new Thickness(18, 4, 0, -2);
                        break;
                }
                RaisePropertyChanged("DailyGridVisibility");
                RaisePropertyChanged("WeeklyGridVisibility");
                RaisePropertyChanged("MonthlyGridVisibility");
                RaisePropertyChanged("StackforJapanese");
                RaisePropertyChanged("StackforEnglish");
                RaisePropertyChanged("MonthlyTimePickerMargin");
                reArrangeTabIndexes();
            }
            else if (lastControl.GetType() == typeof(TextBox) && !string.IsNullOrEmpty(lastControl.Text))
            {
                MonthlyGridVisibility = Visibility.Visible;
                DailyGridVisibility = Visibility.Hidden;
                WeeklyGridVisibility = Visibility.Hidden;
                switch (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage)
                {
                    case "en-US":
                        StackforEnglish = Visibility.Visible;
                        StackforJapanese = Visibility.Hidden;
                        MonthlyTimePickerMargin = new Thickness(-1, 4, 0, -2);
                        break;
                    case "ja-JP":
                        StackforJapanese = Visibility.Visible;
                        StackforEnglish = Visibility.Hidden;
                        MonthlyTimePickerMargin = new Thickness(18, 4, 0, -2);
                        break;
                }
                RaisePropertyChanged("DailyGridVisibility");
                RaisePropertyChanged("WeeklyGridVisibility");
                RaisePropertyChanged("MonthlyGridVisibility");
                RaisePropertyChanged("StackforJapanese");
                RaisePropertyChanged("StackforEnglish");
                RaisePropertyChanged("MonthlyTimePickerMargin");
                reArrangeTabIndexes();
            }
            else
            {
                SelectedIntervalMode = lastIntervalMode;
            }
        }

        /// <summary>
        /// Re-checks the pending text box before the tab order is rebuilt. A failing value keeps
        /// the old tab order, and validation refocuses the bad box.
        /// </summary>
        private void CustomTimeRadioBtnControlGotFocus()
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox) || areTextBoxValuesValid())
            {
                reArrangeTabIndexes();
            }
        }

        /// <summary>
        /// The same rule as CustomTimeRadioBtnControlGotFocus. The short-circuit || means
        /// validation runs only when a TextBox is pending.
        /// </summary>
        private void EveryXHoursRadioButtonGotFocus()
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox) || areTextBoxValuesValid() == true)
                reArrangeTabIndexes();
        }

        /// <summary>
        /// Gives the visible section's controls consecutive tab indexes (mode button 5, options
        /// from 7, then Default, OK and Cancel) and gives hidden controls 99. It then raises every
        /// tab-index name, because the setters do not notify.
        /// </summary>
        private void reArrangeTabIndexes()
        {
            switch (SelectedIntervalMode)
            {
                case IntervalMode.Daily:
                    switch (DailyIntervalMode)
                    {
                        case DailyIntervalMode.Recur:
                            CustomTimeRadioButtonTabIndex = 7;
                            CustomTimePickerTabIndex = 8;
                            DefaultButtonTabIndex = 9;
                            OkButtonTabIndex = 10;
                            CancelButtonTabIndex = 11;
                            // In Recur mode the every-X-hours controls are disabled for tabbing
                            // with 99. The EveryXHours branch below does the reverse with the
                            // time-picker controls.
                            EveryXHoursRadioButtonTabIndex = 99;
                            EveryXHoursTextBoxTabIndex = 99;
                            EveryXMinutesComboTabIndex = 99;
                            break;
                        case DailyIntervalMode.EveryXHours:
                            EveryXHoursRadioButtonTabIndex = 7;
                            EveryXHoursTextBoxTabIndex = 8;
                            EveryXMinutesComboTabIndex = 9;
                            DefaultButtonTabIndex = 10;
                            OkButtonTabIndex = 11;
                            CancelButtonTabIndex = 12;
                            CustomTimeRadioButtonTabIndex = 99;
                            CustomTimePickerTabIndex = 99;
                            break;
                    }
                    DailyButtonTabIndex = 5;
                    WeeklyButtonTabIndex = 99;
                    MonthlyButtonTabIndex = 99;
                    break;
                // Weekly and monthly modes leave the daily option indexes at their previous
                // values; only the mode buttons and the three action buttons are reassigned.
                case IntervalMode.Weekly:
                    DefaultButtonTabIndex = 15;
                    OkButtonTabIndex = 16;
                    CancelButtonTabIndex = 17;
                    WeeklyButtonTabIndex = 5;
                    MonthlyButtonTabIndex = 99;
                    DailyButtonTabIndex = 99;

                    break;
                case IntervalMode.Monthly:
                    DefaultButtonTabIndex = 9;
                    OkButtonTabIndex = 10;
                    CancelButtonTabIndex = 11;
                    MonthlyButtonTabIndex = 5;
                    DailyButtonTabIndex = 99;
                    WeeklyButtonTabIndex = 99;
                    break;
            }
            RaisePropertyChanged("DailyButtonTabIndex");
            RaisePropertyChanged("WeeklyButtonTabIndex");
            RaisePropertyChanged("MonthlyButtonTabIndex");
            RaisePropertyChanged("CustomTimeRadioButtonTabIndex");
            RaisePropertyChanged("EveryXHoursRadioButtonTabIndex");
            RaisePropertyChanged("CustomTimePickerTabIndex");
            RaisePropertyChanged("EveryXHoursTextBoxTabIndex");
            RaisePropertyChanged("EveryXMinutesComboTabIndex");
            RaisePropertyChanged("DefaultButtonTabIndex");
            RaisePropertyChanged("OkButtonTabIndex");
            RaisePropertyChanged("CancelButtonTabIndex");
        }
        /// <summary>
        /// A variant of reArrangeTabIndexes used when Cancel gets focus. Instead of 99, the other
        /// mode buttons and the inactive daily controls get 6 or 7, so they fall just after the
        /// active mode button in the tab order.
        /// </summary>
        private void CancelButtonGotFocus()
        {
            switch (SelectedIntervalMode)
            {
                case IntervalMode.Daily:
                    DailyButtonTabIndex = 5;
                    WeeklyButtonTabIndex = 6;
                    MonthlyButtonTabIndex = 6;
                    switch (DailyIntervalMode)
                    {
                        case DailyIntervalMode.Recur:
                            CustomTimeRadioButtonTabIndex = 7;
                            CustomTimePickerTabIndex = 8;
                            DefaultButtonTabIndex = 9;
                            OkButtonTabIndex = 10;
                            CancelButtonTabIndex = 11;
                            // The unused every-X-hours controls share index 6 with the Weekly and
                            // Monthly buttons. WPF orders controls with equal indexes by their
                            // position in the tree.
                            EveryXHoursRadioButtonTabIndex = 6;
                            EveryXHoursTextBoxTabIndex = 6;
                            EveryXMinutesComboTabIndex = 6;
                            break;
                        case DailyIntervalMode.EveryXHours:
                            EveryXHoursRadioButtonTabIndex = 7;
                            EveryXHoursTextBoxTabIndex = 8;
                            EveryXMinutesComboTabIndex = 9;
                            DefaultButtonTabIndex = 10;
                            OkButtonTabIndex = 11;
                            CancelButtonTabIndex = 12;
                            CustomTimeRadioButtonTabIndex = 6;
                            CustomTimePickerTabIndex = 6;
                            break;
                    }

                    break;
                case IntervalMode.Weekly:
                    // Weekly mode makes the order Weekly (5), Monthly (6), Daily (7). Monthly mode
                    // below makes it Monthly, Weekly, Daily.
                    DailyButtonTabIndex = 7;
                    WeeklyButtonTabIndex = 5;
                    MonthlyButtonTabIndex = 6;
                    DefaultButtonTabIndex = 15;
                    OkButtonTabIndex = 16;
                    CancelButtonTabIndex = 17;
                    break;

                case IntervalMode.Monthly:
                    DailyButtonTabIndex = 7;
                    WeeklyButtonTabIndex = 6;
                    MonthlyButtonTabIndex = 5;
                    DefaultButtonTabIndex = 9;
                    OkButtonTabIndex = 10;
                    CancelButtonTabIndex = 11;
                    break;
            }
            RaisePropertyChanged("DailyButtonTabIndex");
            RaisePropertyChanged("WeeklyButtonTabIndex");
            RaisePropertyChanged("MonthlyButtonTabIndex");
            RaisePropertyChanged("CustomTimeRadioButtonTabIndex");
            RaisePropertyChanged("EveryXHoursRadioButtonTabIndex");
            RaisePropertyChanged("CustomTimePickerTabIndex");
            RaisePropertyChanged("EveryXHoursTextBoxTabIndex");
            RaisePropertyChanged("EveryXMinutesComboTabIndex");
            RaisePropertyChanged("DefaultButtonTabIndex");
            RaisePropertyChanged("OkButtonTabIndex");
            RaisePropertyChanged("CancelButtonTabIndex");
        }

        private void lostTextBoxFocus(object obj)
        {
            // The cast throws InvalidCastException when the command parameter is not a TextBox,
            // and a null parameter sets lastControl to null.
            lastControl = (TextBox)obj;
        }

        /// <summary>
        /// Function Checks for Validations if the value entered is proper of not.
        /// </summary>
        private bool areTextBoxValuesValid(SelectedField selectedField = null, bool isOnOK = false)
        {
            // Every caller reaches this method only while lastControl is a TextBox, so the
            // lastControl accesses below are safe from null. Which checks run depends on the
            // interval mode and, for daily and monthly modes, on the name of the last text box. A
            // failure warns, clears the box, restores the last accepted value and refocuses; a
            // pass records the value as accepted.
            bool isValid = true;
            // The checks are skipped while the dialog is closing, while the main window is
            // exiting, or for one pass after IsCallFromCancelButton is set. In those cases the
            // method returns true.
            if (IsWindowClose == false && !MainWindowViewModel._isExit && IsCallFromCancelButton == false)
            {
                // With auto mode off, nothing is checked and lastIntervalMode is not updated.
                if (AutoModeEnable)
                {

                    switch (SelectedIntervalMode)
                    {
                        case IntervalMode.Daily:
                            // The recur-day range check (1 to 999, with a non-empty box) runs for
                            // any daily-mode text box except the hours box. Example: typing 1000
                            // into the recur-day box shows the range warning and puts back the
                            // previous day count.
                            if (lastControl.Name != "txtEveryHours" && (RecurNoOfDays <= 0 || RecurNoOfDays > 999 || string.IsNullOrEmpty(Convert.ToString(RecurNoOfDays)) || string.IsNullOrEmpty(lastControl.Text)))
                            {
                                dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurDayInfoMsg, MessageTypes.WARNING);
                                lastControl.Clear();
                                // Focus is set through the dispatcher queue, so it takes effect
                                // after the focus change now in progress has finished.
                                lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); }));
                                ObjAutoModeSettings.RecurNoOfDays = PreviousRecurNoOfDays;
                                RaisePropertyChanged("RecurNoOfDays");
                                isValid = false;
                            }
                            else
                            {
                                PreviousRecurNoOfDays = RecurNoOfDays;
                            }
                            if (DailyIntervalMode == DailyIntervalMode.EveryXHours)
                            {
                                // The hours value counts as missing when it is zero or the last
                                // box is empty. Minutes count as present for any combo index above
                                // 0, such as index 2 for 30 minutes.
                                bool isHoursValueExists = true;
                                bool isMinutesRowExists = EveryXMinutes > 0;
                                if ((EveryXHours <= 0) || (string.IsNullOrEmpty(lastControl.Text)))
                                {
                                    isHoursValueExists = false;
                                }


                                // && binds tighter than ||, so this warning fires when hours
                                // exceed 23 outside the recur-day box, or whenever the last text
                                // box is empty, whichever box it is. Example: 24 typed into the
                                // hours box gives the warning and puts back the previous hours.
                                if (lastControl.Name != "txtRecurDay" && EveryXHours > 23 || string.IsNullOrEmpty(lastControl.Text))
                                {
                                    dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForEveryHoursInfoMsg, MessageTypes.WARNING);
                                    lastControl.Clear();
                                    EveryXHours = previousEveryXHour;
                                    RaisePropertyChanged("EveryXHours");
                                    lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); lastControl.Select(lastControl.Text.Length, 0); }));
                                    isValid = false;
                                }
                                else if (!isHoursValueExists && !isMinutesRowExists && isOnOK)
                                {
                                    // Zero hours with minute index 0 is rejected only on OK. Focus
                                    // goes to the hours box from SelectedField when one is given,
                                    // otherwise to the last text box.
                                    isValid = false;
                                    dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForEveryHoursNMinsInfoMsg, MessageTypes.WARNING);
                                    RaisePropertyChanged("EveryXHours");
                                    if (selectedField != null)
                                    {
                                        TextBox txtEveryHours = selectedField.EveryHoursTextBox as TextBox;
                                        txtEveryHours.Focus();
                                    }
                                    else if (lastControl != null)
                                    {
                                        lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); lastControl.Select(lastControl.Text.Length, 0); }));
                                    }
                                }
                                else
                                {
                                    // Both the hours value and the minute index are recorded as
                                    // accepted together, so a later rollback restores them as a
                                    // pair.
                                    previousEveryXHour = EveryXHours;
                                    previousEveryXMinutes = EveryXMinutes;
                                }

                            }
                            break;
                        case IntervalMode.Weekly:
                            // Weekly mode has a single numeric box, so this check does not look at
                            // the control's name. The range is 1 to 52 weeks.
                            if (RecurXWeeks <= 0 || RecurXWeeks > 52 || string.IsNullOrEmpty(Convert.ToString(RecurXWeeks)) || string.IsNullOrEmpty(lastControl.Text))
                            {
                                dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfWeekInfoMsg, MessageTypes.WARNING);
                                lastControl.Clear();
                                lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); }));
                                ObjAutoModeSettings.RecurNoOfWeek = PreviousRecurXWeeks;
                                RaisePropertyChanged("RecurXWeeks");
                                isValid = false;
                            }
                            else
                            {
                                PreviousRecurXWeeks = RecurXWeeks;
                            }
                            break;
                        case IntervalMode.Monthly:
                            // Monthly checks are chosen by text box name. The English and Japanese
                            // layouts each have their own day and month boxes, which share the 1
                            // to 31 day range and the 1 to 12 month range. Any other name, such as
                            // a daily box left pending, is not checked.
                            switch (lastControl.Name)
                            {
                                case ("txtDayOfMonth"):
                                    if (DayOfMonth <= 0 || DayOfMonth > 31 || string.IsNullOrEmpty(Convert.ToString(DayOfMonth)) || string.IsNullOrEmpty(lastControl.Text))
                                    {
                                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfDayInMonthInfoMsg, MessageTypes.WARNING);
                                        lastControl.Clear();
                                        ObjAutoModeSettings.DayOfMonth = previousDayOfMonth;
                                        RaisePropertyChanged("DayOfMonth");
                                        lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); }));
                                        isValid = false;
                                    }
                                    else
                                    {
                                        previousDayOfMonth = DayOfMonth;
                                    }
                                    break;
                                case ("txtMonth"):
                                    if (RecurXMonth <= 0 || RecurXMonth > 12 || string.IsNullOrEmpty(Convert.ToString(RecurXMonth)) || string.IsNullOrEmpty(lastControl.Text))
                                    {
                                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfMonthInfoMsg, MessageTypes.WARNING);
                                        lastControl.Clear();
                                        ObjAutoModeSettings.NoOfMonths = previousRecurXMonth;
                                        RaisePropertyChanged("RecurXMonth");
                                        lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); }));
                                        isValid = false;
                                    }
                                    else
                                    {
                                        previousRecurXMonth = RecurXMonth;
                                    }
                                    break;
                                case ("txtDayOfMonthJapanese"):
                                    if (DayOfMonth <= 0 || DayOfMonth > 31 || string.IsNullOrEmpty(Convert.ToString(DayOfMonth)) || string.IsNullOrEmpty(lastControl.Text))
                                    {
                                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfDayInMonthInfoMsg, MessageTypes.WARNING);
                                        lastControl.Clear();
                                        ObjAutoModeSettings.DayOfMonth = previousDayOfMonth;
                                        RaisePropertyChanged("DayOfMonth");
                                        lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); }));
                                        isValid = false;
                                    }
                                    else
                                    {
                                        previousDayOfMonth = DayOfMonth;
                                    }
                                    break;
                                case ("txtRecurMonthforJapanese"):
                                    if (RecurXMonth <= 0 || RecurXMonth > 12 || string.IsNullOrEmpty(Convert.ToString(RecurXMonth)) || string.IsNullOrEmpty(lastControl.Text))
                                    {
                                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfMonthInfoMsg, MessageTypes.WARNING);
                                        lastControl.Clear();
                                        ObjAutoModeSettings.NoOfMonths = previousRecurXMonth;
                                        RaisePropertyChanged("RecurXMonth");
                                        lastControl.Dispatcher.BeginInvoke((Action)(() => { lastControl.Focus(); }));
                                        isValid = false;
                                    }
                                    else
                                    {
                                        previousRecurXMonth = RecurXMonth;
                                    }
                                    break;
                            }
                            break;
                    }
                    // Recorded whether or not the checks passed. The mode-switch handlers revert
                    // to this value when the pending box is empty.
                    lastIntervalMode = SelectedIntervalMode;
                }

            }
            // Cleared on every call, including when the checks were skipped, so the cancel flag
            // covers only one pass.
            IsCallFromCancelButton = false;
            return isValid;
        }
        /// <summary>
        /// Chooses the date picker format from the application language and the stored date-time
        /// format. The comparisons are lower-cased, so "EN-US" matches "en-us".
        /// </summary>
        private void setDateFormatUsingCulture()
        {
            switch (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage.ToLower())
            {
                case "en-us":
                    // For English, an empty or "en-us" format setting gives month-first dates and
                    // "en-gb" gives day-first dates. Any other value leaves the format unset.
                    if (string.IsNullOrEmpty(ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat))
                    {
                        CulutureWiseDateFormat = "MM/dd/yyyy";
                    }
                    else if (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat.ToLower() == "en-us")
                    {
                        CulutureWiseDateFormat = "MM/dd/yyyy";
                    }
                    else if (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.DateTimeFormat.ToLower() == "en-gb")
                    {
                        CulutureWiseDateFormat = "dd/MM/yyyy";
                    }
                    break;
                // Japanese uses year-first dates, and any language not listed falls back to
                // day-first dates.
                case "ja-jp":
                    CulutureWiseDateFormat = "yyyy/MM/dd";
                    break;
                default:
                    CulutureWiseDateFormat = "dd/MM/yyyy";
                    break;
            }
        }

        /// <summary>
        /// Sends the work to the calculation for the current mode. Each of those calculations also
        /// calls its show...CommandSection method, so the visible section and tab order follow the
        /// mode whenever next runs are recomputed.
        /// </summary>
        private void setInterval()
        {
            switch (SelectedIntervalMode)
            {
                case IntervalMode.Daily:
                    dailyInterval();
                    break;
                case IntervalMode.Weekly:
                    weeklyInterval();
                    break;
                case IntervalMode.Monthly:
                    monthlyInterval();
                    break;
            }
        }

        /// <summary>
        /// Copies the working schedule and computed next run times into the shared store, turns the
        /// minute index back into minutes, and writes the store to the settings file. It runs on
        /// every OK that reaches the save step, whether auto mode is on or off.
        /// </summary>
        private void setProperties()
        {
            if (AutoModeEnable)
            {
                ObjAutoModeSettings.StartDateTime = StartDateTime;
                ObjAutoModeSettings.EndDateTime = EndDateTime;
                ObjAutoModeConfig.AutoModeSettings = ObjAutoModeSettings;
                // Only the enabled path attaches the edited ObjWeeks copy to the settings. The
                // disabled path keeps whatever Weeks object the settings already held.
                ObjAutoModeSettings.Weeks = ObjWeeks;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings = this.ObjAutoModeSettings;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTime = ObjAutoModeConfig.NextExecutionTime;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeMonday = ObjAutoModeConfig.NextExecutionTimeMonday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeTuesday = ObjAutoModeConfig.NextExecutionTimeTuesday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeWednesday = ObjAutoModeConfig.NextExecutionTimeWednesday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeThursday = ObjAutoModeConfig.NextExecutionTimeThursday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeFriday = ObjAutoModeConfig.NextExecutionTimeFriday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeSaturday = ObjAutoModeConfig.NextExecutionTimeSaturday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeSunday = ObjAutoModeConfig.NextExecutionTimeSunday;
                // Records the logged-in user as the auto-mode owner and resets
                // LastExecutionStartedOn to the MinValue marker, so the new schedule does not
                // carry over the previous run.
                ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeUser = ToolUserSettingData.LoggedInUsername;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.LastExecutionStartedOn = DateTime.MinValue;
            }
            else
            {
                // The disabled path saves the settings and next-run times but does not change the
                // owner or the last-start marker.
                ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.AutoModeEnable = ObjAutoModeSettings.AutoModeEnable;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings = this.ObjAutoModeSettings;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTime = ObjAutoModeConfig.NextExecutionTime;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeMonday = ObjAutoModeConfig.NextExecutionTimeMonday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeTuesday = ObjAutoModeConfig.NextExecutionTimeTuesday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeWednesday = ObjAutoModeConfig.NextExecutionTimeWednesday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeThursday = ObjAutoModeConfig.NextExecutionTimeThursday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeFriday = ObjAutoModeConfig.NextExecutionTimeFriday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeSaturday = ObjAutoModeConfig.NextExecutionTimeSaturday;
                ToolAutoModeSettingData.Instance.AutoModeConfigData.NextExecutionTimeSunday = ObjAutoModeConfig.NextExecutionTimeSunday;

            }
            // Turns the combo index back into minutes on the store's settings, for example index 2
            // gives 30. A value outside 0 to 3 leaves the stored minutes unchanged.
            switch (ObjAutoModeSettings.EveryXMinutes)
            {
                case 0: ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EveryXMinutes = 0;
                    break;
                case 1: ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EveryXMinutes = 15;
                    break;
                case 2: ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EveryXMinutes = 30;
                    break;
                case 3: ToolAutoModeSettingData.Instance.AutoModeConfigData.AutoModeSettings.EveryXMinutes = 45;
                    break;

            }


            try
            {

                if (File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile))
                {
                    if (ToolAutoModeSettingData.Instance.AutoModeConfigData != null)
                    {
                        // Tries up to 20 times, checking the file lock with no wait between tries.
                        // The first unlocked check writes the file and stops. If all 20 checks
                        // find it locked, nothing is written and no message is shown.
                        for (int count = 0; count < 20; count++)
                        {
                            if (!MainWindowViewModel.IsFileLocked(new FileInfo(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.AutoModeSettingFile)))
                            {
                                AutoModeSettingFileIO.UpdateAutoConfigFile(ToolAutoModeSettingData.Instance.AutoModeConfigData);
                                break;
                            }
                        }
                    }
                }
                else
                {
                    // A missing settings file is reported rather than created. The values already
                    // copied into the shared store remain in memory.
                    dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.WARNING);
                }
            }
            catch (System.UnauthorizedAccessException e)
            {
                // Only access-denied errors are caught here. Other exceptions leave this method
                // and reach OnOK, which has no catch.
                Logger.Logger.Log(e);
                dialogService.ShowMessageBox(Properties.Resources.ToolSettingFileErrMsg, MessageTypes.WARNING);
            }

        }

        /// <summary>
        /// When auto mode is on, the tray icon shows the AutoModeOFF resource image, is made
        /// visible, and has its first two context-menu items disabled. When auto mode is off, the
        /// icon is hidden.
        /// </summary>
        private void setSystemTrayIcon()
        {
            if (AutoModeEnable)
            {
                ShowNotifications.NotifyIcon.Icon = Properties.Resources.AutoModeOFF;
                ShowNotifications.NotifyIcon.Visible = true;
                ShowNotifications.NotifyIcon.ContextMenuStrip.Items[0].Enabled = false;
                ShowNotifications.NotifyIcon.ContextMenuStrip.Items[1].Enabled = false;
            }
            else
            {
                ShowNotifications.NotifyIcon.Visible = false;
            }

        }


        /// <summary>
        /// For daily and monthly modes, an end time earlier than the single computed next run means
        /// the schedule would never run. The user is warned, and isSingleRecurence blocks saving.
        /// Example: next run tomorrow at 09:00 and end today at 18:00 fails.
        /// </summary>
        private void checkSingleRecurenceforDailyMonthly()
        {
            if (AutoModeEnable && EndDateTime < ObjAutoModeConfig.NextExecutionTime)
            {
                if (SelectedIntervalMode == IntervalMode.Daily || SelectedIntervalMode == IntervalMode.Monthly)
                {
                    isSingleRecurence = true;
                    dialogService.ShowMessageBox(Properties.Resources.SingleRecurrenceNotExecuteErrMsg, MessageTypes.WARNING);
                }
            }
        }

        /// <summary>
        /// In weekly mode, each checked day counts as unusable when its next time is after the end
        /// time or already in the past. Unchecked days stay true, so the schedule is blocked only
        /// when every checked day is unusable. Example: Monday's time has passed but Thursday falls
        /// inside the window, so the result is false and the schedule passes.
        /// </summary>
        private void checkSingleRecurenceforWeeklyInterval()
        {
            if (AutoModeEnable && SelectedIntervalMode == IntervalMode.Weekly)
            {
                bool isMondayValid = true,
                     isTuesdayValid = true,
                     isWednesdayValid = true,
                     isThursdayValid = true,
                     isFridayValid = true,
                     isSaturdayValid = true,
                     isSundayValid = true;
                if (Monday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeMonday || ObjAutoModeConfig.NextExecutionTimeMonday < DateTime.Now)
                    {
                        isMondayValid = true;
                    }
                    else
                    {
                        isMondayValid = false;
                    }
                }
                if (Tuesday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeTuesday || ObjAutoModeConfig.NextExecutionTimeTuesday < DateTime.Now)
                    {
                        isTuesdayValid = true;

                    }
                    else
                    {
                        isTuesdayValid = false;
                    }
                }
                if (Wednesday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeWednesday || ObjAutoModeConfig.NextExecutionTimeWednesday < DateTime.Now)
                    {
                        isWednesdayValid = true;

                    }
                    else
                    {
                        isWednesdayValid = false;
                    }
                }
                if (Thursday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeThursday || ObjAutoModeConfig.NextExecutionTimeThursday < DateTime.Now)
                    {
                        isThursdayValid = true;
                    }
                    else
                    {
                        isThursdayValid = false;
                    }
                }
                if (Friday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeFriday || ObjAutoModeConfig.NextExecutionTimeFriday < DateTime.Now)
                    {
                        isFridayValid = true;
                    }
                    else
                    {
                        isFridayValid = false;
                    }
                }
                if (Saturday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeSaturday || ObjAutoModeConfig.NextExecutionTimeSaturday < DateTime.Now)
                    {
                        isSaturdayValid = true;

                    }
                    else
                    {
                        isSaturdayValid = false;
                    }
                }
                if (Sunday)
                {
                    if (EndDateTime < ObjAutoModeConfig.NextExecutionTimeSunday || ObjAutoModeConfig.NextExecutionTimeSunday < DateTime.Now)
                    {
                        isSundayValid = true;
                    }
                    else
                    {
                        isSundayValid = false;
                    }
                }

                // Non-short-circuit & is used on booleans here. The result equals &&, and all
                // seven flags are read regardless.
                if (isMondayValid & isTuesdayValid & isWednesdayValid & isThursdayValid & isFridayValid & isSaturdayValid & isSundayValid)
                {
                    isSingleRecurence = true;
                    dialogService.ShowMessageBox(Properties.Resources.SingleRecurrenceNotExecuteErrMsg, MessageTypes.WARNING);
                }
            }
        }

        private void StartDateTimeShortCut(C1.WPF.DateTimeEditors.C1DatePicker obj)
        {
            // Used as a keyboard shortcut on the date picker. It moves focus to the next control
            // in tab order, as Tab would.
            obj.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
        }

        private void EndDateTimeShortCut(C1.WPF.DateTimeEditors.C1DatePicker obj)
        {
            obj.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
        }

        /// <summary>
        /// Each Recur...Changed handler follows the same pattern. It records the box as
        /// lastControl, ignores empty text, stores a digits-only value, and for non-digits warns,
        /// clears the box and puts back the last accepted value. The range is checked later by
        /// areTextBoxValuesValid when focus moves.
        /// </summary>
        private void RecurEveryXMonthChanged(TextBox obj)
        {
            lastControl = obj;
            try
            {
                if (!string.IsNullOrEmpty(obj.Text))
                {
                    if (!regex.IsMatch(obj.Text))
                    {
                        // A digits-only string too large for Int32, such as 99999999999, makes
                        // Convert.ToInt32 throw OverflowException. The catch below logs it and the
                        // stored value stays as it was.
                        ObjAutoModeSettings.NoOfMonths = Convert.ToInt32(obj.Text);
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfMonthInfoMsg, MessageTypes.WARNING);
                        obj.Clear();
                        ObjAutoModeSettings.NoOfMonths = previousRecurXMonth;
                        RaisePropertyChanged("RecurXMonth");
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// Stores the day of the month from the English or Japanese day box. Values 29 to 31 are
        /// allowed here and handled later as the last day of the month.
        /// </summary>
        private void RecurDayOfMonthChanged(TextBox obj)
        {
            lastControl = obj;
            try
            {
                if (!string.IsNullOrEmpty(obj.Text))
                {
                    if (!regex.IsMatch(obj.Text))
                    {
                        ObjAutoModeSettings.DayOfMonth = Convert.ToInt32(obj.Text);
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfDayInMonthInfoMsg, MessageTypes.WARNING);
                        obj.Clear();
                        ObjAutoModeSettings.DayOfMonth = previousDayOfMonth;
                        RaisePropertyChanged("DayOfMonth");
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Stores the week step that weeklyInterval multiplies by 7 when a day has already passed
        /// in the start week.
        /// </summary>
        private void RecurEveryWeekChanged(TextBox obj)
        {
            lastControl = obj;
            try
            {
                if (!string.IsNullOrEmpty(obj.Text))
                {
                    if (!regex.IsMatch(obj.Text))
                    {
                        ObjAutoModeSettings.RecurNoOfWeek = Convert.ToInt32(obj.Text);
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurNoOfWeekInfoMsg, MessageTypes.WARNING);
                        obj.Clear();
                        ObjAutoModeSettings.RecurNoOfWeek = PreviousRecurXWeeks;
                        RaisePropertyChanged("RecurXWeeks");
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Stores the hours step. Values above 23 are not rejected here; areTextBoxValuesValid
        /// rejects them when focus moves on.
        /// </summary>
        private void RecurEveryXHoursChanged(TextBox obj)
        {
            lastControl = obj;
            try
            {
                if (!string.IsNullOrEmpty(obj.Text))
                {
                    if (!regex.IsMatch(obj.Text))
                    {
                        ObjAutoModeSettings.EveryXHours = Convert.ToInt32(obj.Text);

                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForEveryHoursInfoMsg, MessageTypes.WARNING);
                        obj.Clear();
                        ObjAutoModeSettings.EveryXHours = previousEveryXHour;
                        RaisePropertyChanged("EveryXHours");
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Unlike the text box handlers, this one does not set lastControl, so a combo selection
        /// never becomes a pending value for validation.
        /// </summary>
        private void RecurEveryXMinutesChanged(ComboBox obj)
        {
            try
            {
                int tempHours = ObjAutoModeSettings.EveryXHours;

                if (obj.SelectedItem != null)
                {
                    // Reads the selected ComboBoxItem's Content and converts it to an integer. If
                    // SelectedValue is not a ComboBoxItem, the as-cast gives null and the
                    // exception is logged by the catch.
                    ObjAutoModeSettings.EveryXMinutes = Convert.ToInt32((obj.SelectedValue as ComboBoxItem).Content);
                }
                else
                {
                    // Clearing the selection resets the minutes to 0. The warning appears only
                    // when the hours are also zero, since there would then be no interval.
                    ObjAutoModeSettings.EveryXMinutes = 0;
                    if (tempHours <= 0)
                    {
                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForEveryHoursInfoMsg, MessageTypes.WARNING);
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Stores the recur-day count used by both daily modes. An empty box leaves the old count
        /// in place until validation rejects the empty text.
        /// </summary>
        private void RecurDayChanged(TextBox obj)
        {
            lastControl = obj;
            try
            {
                if (!string.IsNullOrEmpty(obj.Text))
                {
                    if (!regex.IsMatch(obj.Text))
                    {
                        ObjAutoModeSettings.RecurNoOfDays = Convert.ToInt32(obj.Text);
                    }
                    else
                    {
                        dialogService.ShowMessageBox(Properties.Resources.IntervalRangeForRecurDayInfoMsg, MessageTypes.WARNING);
                        obj.Clear();
                        ObjAutoModeSettings.RecurNoOfDays = PreviousRecurNoOfDays;
                        RaisePropertyChanged("RecurNoOfDays");
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        private void endTimeLostFocus()
        {
            // Joins the end date and time so EndDateTime is current without waiting for OK, then
            // rebuilds the tab order.
            EndDateTime = new DateTime(EndDate.Year, EndDate.Month, EndDate.Day, EndTime.Hours, EndTime.Minutes, EndTime.Seconds);
            reArrangeTabIndexes();
        }

        private void CustomTimeRadioButtonChecked()
        {
            // Goes through the notifying DailyIntervalMode property, so bindings update, and
            // rebuilds the tab order so the time picker becomes tabbable and the hours controls
            // drop to 99.
            DailyIntervalMode = DailyIntervalMode.Recur;
            reArrangeTabIndexes();
        }

        private void EveryXHoursRadioButtonChecked()
        {
            // The reverse of CustomTimeRadioButtonChecked: the hours box and minute combo get
            // indexes 8 and 9, and the time picker drops to 99.
            DailyIntervalMode = DailyIntervalMode.EveryXHours;
            reArrangeTabIndexes();
        }

        private void updateTimerControl()
        {
            // Joins the picker halves before restoreDefault shows its prompt, so the combined
            // values match what is on screen even if the user cancels.
            StartDateTime = new DateTime(StartDate.Year, StartDate.Month, StartDate.Day, StartTime.Hours, StartTime.Minutes, StartTime.Seconds);
            EndDateTime = new DateTime(EndDate.Year, EndDate.Month, EndDate.Day, EndTime.Hours, EndTime.Minutes, EndTime.Seconds);

            RaisePropertyChanged("StartDate");
            RaisePropertyChanged("StartTime");
            RaisePropertyChanged("EndDate");
            RaisePropertyChanged("EndTime");
            RaisePropertyChanged("RunAtTime");
        }

        private void endDateLostFocus()
        {
            // Keeps EndDateTime in step with the end date picker. Unlike endTimeLostFocus, it does
            // not touch the tab order.
            EndDateTime = new DateTime(EndDate.Year, EndDate.Month, EndDate.Day, EndTime.Hours, EndTime.Minutes, EndTime.Seconds);
        }

        private void startTimeLostFocus()
        {
            // Re-raises StartTime so the time picker reloads the value after the join.
            StartDateTime = new DateTime(StartDate.Year, StartDate.Month, StartDate.Day, StartTime.Hours, StartTime.Minutes, StartTime.Seconds);
            RaisePropertyChanged("StartTime");
        }

        private void startDateLostFocus()
        {
            // Keeps StartDateTime in step with the start date picker when it loses focus.
            StartDateTime = new DateTime(StartDate.Year, StartDate.Month, StartDate.Day, StartTime.Hours, StartTime.Minutes, StartTime.Seconds);
        }

        /// <summary>
        /// Runs for controls that receive focus. A pending text box is validated unless the control
        /// gaining focus is that same text box, compared by Name. The tab order is rebuilt either
        /// way.
        /// </summary>
        private void GotFocusEventHandler(object sender)
        {
            // A null sender or a non-TextBox sender counts as moving away, so validation runs in
            // both cases.
            if (lastControl != null && lastControl.GetType() == typeof(TextBox) && (sender == null || sender.GetType() != typeof(TextBox) || ((TextBox)sender).Name != lastControl.Name))
            {
                areTextBoxValuesValid();
            }
            reArrangeTabIndexes();
        }

        private void EveryXMinutesGotFocus()
        {
            // Validates a pending text box when the minutes combo gets focus, so a bad hours or
            // day value is caught before the minute interval is chosen. The result is not used.
            if (lastControl != null && lastControl.GetType() == typeof(TextBox))
            {
                areTextBoxValuesValid();
            }
        }

        private void CommonGotFocus(object sender)
        {
            // Rebuilds the tab order on focus without running any validation. The sender is not
            // used.
            reArrangeTabIndexes();
        }

        /// <summary>
        /// When the monthly mode button gets focus (for example by Tab), it is checked unless an
        /// empty text box is pending. In that case the mode is put back instead, so focusing the
        /// button cannot switch sections.
        /// </summary>
        private void checkMonthlyRadioBtn(RadioButton obj)
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox) || !string.IsNullOrEmpty(lastControl.Text))
            {
                obj.IsChecked = true;
            }
            else
            {
                SelectedIntervalMode = lastIntervalMode;
            }
        }

        /// <summary>
        /// The same rule as checkMonthlyRadioBtn, applied to the weekly mode button.
        /// </summary>
        private void checkWeeklyRadioBtn(RadioButton obj)
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox) || !string.IsNullOrEmpty(lastControl.Text))
            {
                obj.IsChecked = true;
            }
            else
            {
                SelectedIntervalMode = lastIntervalMode;
            }
        }

        /// <summary>
        /// The same rule as checkMonthlyRadioBtn, applied to the daily mode button.
        /// </summary>
        private void checkDailyRadioBtn(RadioButton obj)
        {
            if (lastControl == null || lastControl.GetType() != typeof(TextBox) || !string.IsNullOrEmpty(lastControl.Text))
            {
                obj.IsChecked = true;
            }
            else
            {
                SelectedIntervalMode = lastIntervalMode;
            }
        }

        private void TimeValueChangedEventHandler(object obj)
        {
            // Bound to the preview left mouse-down on a time control. A pending text box is
            // validated before the click reaches the control, and the result is ignored, so only
            // the warning and refocus inside validation take effect.
            if (lastControl != null && lastControl.GetType() == typeof(TextBox))
            {
                areTextBoxValuesValid();
            }
        }

    }

}
