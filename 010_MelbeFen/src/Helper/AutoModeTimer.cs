using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.ServiceProcess;
using System.Threading;
using GalaSoft.MvvmLight.Messaging;
using GTReportConverter;
using Model;
using Model.Configuration;
using Utilities;

namespace MelbeFen.Helper
{
    /// <summary>
    /// Auto mode: the GTAutoModeService that runs the tool at start-up and the timer of the tool.
    /// At each due time of the schedule in the auto-mode settings the timer converts the files of
    /// the input folder into the output folder with the report engine, marks the run in the
    /// auto-mode file and has the status view write the status log.
    /// </summary>
    public static class AutoModeTimer
    {
        public const string AutoModeServiceName = "GTAutoModeService";

        /// <summary>
        /// How often the schedule is looked at.
        /// </summary>
        private static readonly TimeSpan CheckInterval = TimeSpan.FromSeconds(15);

        public static bool timerStarted;

        private static Timer timer;
        private static bool isRunning;

        /// <summary>
        /// True when the auto-mode service is installed and running; otherwise tells the user
        /// and returns false.
        /// </summary>
        public static bool CheckAutoModeServiceStatus(ICustomDialogService dialogService)
        {
            try
            {
                using (var service = new ServiceController(AutoModeServiceName))
                {
                    if (service.Status == ServiceControllerStatus.Running)
                    {
                        return true;
                    }
                }
            }
            catch (Exception ex) when (ex is InvalidOperationException || ex is PlatformNotSupportedException)
            {
                Logger.Logger.Log(ex);
            }

            dialogService.ShowMessageBox(Properties.Resources.AutoModeServiceNotRunning_ErrMsg, MessageTypes.Error);
            return false;
        }

        /// <summary>
        /// Starts looking at the schedule. Each look runs on the thread that started the timer
        /// (the window's), so the status messages of a run reach the status view there.
        /// </summary>
        public static void start()
        {
            SynchronizationContext context = SynchronizationContext.Current;
            timer = new Timer(
                state =>
                {
                    if (context != null)
                    {
                        context.Post(s => RunIfDue(DateTime.Now), null);
                    }
                    else
                    {
                        RunIfDue(DateTime.Now);
                    }
                },
                null,
                TimeSpan.Zero,
                CheckInterval);
            timerStarted = true;
        }

        /// <summary>
        /// Converts the input folder when the schedule is due at now and not past its end; true
        /// when it ran. The next due time is moved past now afterwards.
        /// </summary>
        internal static bool RunIfDue(DateTime now)
        {
            AutoModeConfig config = ToolAutoModeSettingData.Instance.AutoModeConfigData;
            if (isRunning || config == null || !config.AutoModeSettings.AutoModeEnable)
            {
                return false;
            }

            DateTime due = GetDueTime(config);
            if (due == DateTime.MinValue || due > now || due > config.AutoModeSettings.EndDateTime)
            {
                return false;
            }

            isRunning = true;
            try
            {
                config.IsConversionRunninginAutoMode = true;
                config.LastExecutionStartedOn = now;
                SaveAutoModeFile(config);
                ConvertInputFolder();
            }
            finally
            {
                AdvanceSchedule(config, now);
                config.IsConversionRunninginAutoMode = false;
                SaveAutoModeFile(config);
                Messenger.Default.Send(new NotificationMessage<string>(string.Empty, string.Empty), "Token_SaveStatusLoogInAutoMode");
                isRunning = false;
            }

            return true;
        }

        /// <summary>
        /// The next run of the schedule: NextExecutionTime, or for a weekly schedule the earliest
        /// next time of its days; DateTime.MinValue when there is none.
        /// </summary>
        internal static DateTime GetDueTime(AutoModeConfig config)
        {
            if (config.AutoModeSettings.SelectedIntervalMode != IntervalMode.Weekly)
            {
                return config.NextExecutionTime;
            }

            return WeekDays(config.AutoModeSettings.Weeks).Select(day => (DateTime)NextTimeOf(day).GetValue(config)).DefaultIfEmpty(DateTime.MinValue).Min();
        }

        /// <summary>
        /// Moves the next execution times of the schedule past now: daily by the days to recur or
        /// by the hours and minutes (a step into a new day adds the days to recur less one),
        /// weekly each day by the weeks to recur, monthly by the months to recur on the day of the
        /// month (the month's last day when it is shorter).
        /// </summary>
        internal static void AdvanceSchedule(AutoModeConfig config, DateTime now)
        {
            AutoModeSettings settings = config.AutoModeSettings;
            if (settings.SelectedIntervalMode == IntervalMode.Weekly)
            {
                foreach (DayOfWeek day in WeekDays(settings.Weeks))
                {
                    var time = (DateTime)NextTimeOf(day).GetValue(config);
                    while (time <= now)
                    {
                        time = time.AddDays(7 * settings.RecurNoOfWeek);
                    }

                    NextTimeOf(day).SetValue(config, time);
                }

                return;
            }

            DateTime next = config.NextExecutionTime;
            while (next <= now)
            {
                if (settings.SelectedIntervalMode == IntervalMode.Monthly)
                {
                    DateTime month = next.AddMonths(settings.NoOfMonths);
                    next = new DateTime(month.Year, month.Month, Math.Min(settings.DayOfMonth, DateTime.DaysInMonth(month.Year, month.Month))) + settings.RunAtTime;
                }
                else if (settings.DailyIntervalMode == DailyIntervalMode.Recur)
                {
                    next = next.AddDays(settings.RecurNoOfDays);
                }
                else
                {
                    DateTime step = next.AddHours(settings.EveryXHours).AddMinutes(settings.EveryXMinutes);
                    next = step.Date != next.Date ? step.AddDays(settings.RecurNoOfDays - 1) : step;
                }
            }

            config.NextExecutionTime = next;
        }

        private static DayOfWeek[] WeekDays(Weeks weeks)
        {
            return Enum.GetValues(typeof(DayOfWeek)).Cast<DayOfWeek>().Where(day => (bool)typeof(Weeks).GetProperty(day.ToString()).GetValue(weeks)).ToArray();
        }

        /// <summary>
        /// NextExecutionTimeMonday ... NextExecutionTimeSunday.
        /// </summary>
        private static PropertyInfo NextTimeOf(DayOfWeek day)
        {
            return typeof(AutoModeConfig).GetProperty(nameof(AutoModeConfig.NextExecutionTime) + day);
        }

        /// <summary>
        /// Every G2R, G2L, G2A and G2O file of the input folder into the output folder (the input
        /// folder itself when the output is linked to it).
        /// </summary>
        private static void ConvertInputFolder()
        {
            FolderDialogData folders = ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData;
            if (!Directory.Exists(folders.InputFolderPath))
            {
                Messenger.Default.Send(new NotificationMessage<string>(string.Format(Properties.Resources.InputPath_ErrMsg, folders.InputFolderPath), string.Empty), CommonUtilityData.TokenUpdateErrorStatus);
                return;
            }

            string destination = folders.OutputFolderPath.PathType == OutputPathType.Custom ? folders.OutputFolderPath.Path : folders.InputFolderPath;
            var generator = new GTReportGenerator();
            foreach (FileInfo file in Utiities.CommonUtilityFunctions.GetReportInputFiles(folders.InputFolderPath))
            {
                generator.ConvertToPDF(new GTOutputData { FileName = file.FullName, FileContents = string.Empty }, destination, out string status);
            }
        }

        /// <summary>
        /// The auto-mode file, shared with the service and a second instance of the tool, gets
        /// the state of the run; a locked file keeps the earlier state.
        /// </summary>
        private static void SaveAutoModeFile(AutoModeConfig config)
        {
            try
            {
                if (File.Exists(AutoModeSettingFileIO.AutoModeFilePath))
                {
                    AutoModeSettingFileIO.UpdateAutoConfigFile(config);
                }
            }
            catch (IOException ex)
            {
                Logger.Logger.Log(ex);
            }
        }
    }
}
