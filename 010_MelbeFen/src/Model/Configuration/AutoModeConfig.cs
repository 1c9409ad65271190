/*
 * Plain settings classes for the auto-mode schedule and its run state, plus a holder for the
 * loaded config. Property initializers give every nested section, string and byte array a value,
 * so a new AutoModeConfig has no null parts. ToolAutoModeSettingData keeps a single static
 * instance, whose AutoModeConfigData stays null until something assigns it.
 */
using System;

namespace Model.Configuration
{
    public enum IntervalMode
    {
        Daily,
        Weekly,
        Monthly
    }

    public enum DailyIntervalMode
    {
        Recur,
        EveryXHours
    }

    /// <summary>
    /// The auto-mode settings file (CommonUtilityData.AutoModeSettingFile), shared with the
    /// auto-mode service.
    /// </summary>
    public class AutoModeConfig
    {
        public AutoModeSettings AutoModeSettings { get; set; } = new AutoModeSettings();
        public NetworkDriveSettings NetworkDriveSettings { get; set; } = new NetworkDriveSettings();
        public string AutoModeUser { get; set; } = string.Empty;
        public bool ClearStatusLog { get; set; }
        public bool IsConversionRunninginAutoMode { get; set; }
        /// <summary>
        /// A new config starts in manual mode, unlike the other flags here, which start false.
        /// </summary>
        public bool IsCurrentlyInManualMode { get; set; } = true;
        /// <summary>
        /// These DateTime values have no initializer, so they hold DateTime.MinValue until set.
        /// </summary>
        public DateTime LastExecutionStartedOn { get; set; }
        public DateTime NextExecutionTime { get; set; }
        /// <summary>
        /// There is one next-run time for each weekday, kept apart from NextExecutionTime.
        /// </summary>
        public DateTime NextExecutionTimeMonday { get; set; }
        public DateTime NextExecutionTimeTuesday { get; set; }
        public DateTime NextExecutionTimeWednesday { get; set; }
        public DateTime NextExecutionTimeThursday { get; set; }
        public DateTime NextExecutionTimeFriday { get; set; }
        public DateTime NextExecutionTimeSaturday { get; set; }
        public DateTime NextExecutionTimeSunday { get; set; }
    }

    public class AutoModeSettings
    {
        public bool AutoModeEnable { get; set; }
        public DateTime StartDateTime { get; set; }
        public DateTime EndDateTime { get; set; }
        /// <summary>
        /// Daily is the first member, so it is the default, and DailyIntervalMode starts as Recur
        /// in the same way.
        /// </summary>
        public IntervalMode SelectedIntervalMode { get; set; }
        public DailyIntervalMode DailyIntervalMode { get; set; }
        public TimeSpan RunAtTime { get; set; }
        public int EveryXHours { get; set; }
        public int EveryXMinutes { get; set; }
        /// <summary>
        /// The recurrence counts, DayOfMonth and NoOfMonths start at 1 rather than the int default
        /// of 0.
        /// </summary>
        public int RecurNoOfDays { get; set; } = 1;
        public int RecurNoOfWeek { get; set; } = 1;
        public Weeks Weeks { get; set; } = new Weeks();
        public int DayOfMonth { get; set; } = 1;
        public int NoOfMonths { get; set; } = 1;
        public bool RunOnLastDayOfMonth { get; set; }
    }

    public class Weeks
    {
        public bool Monday { get; set; }
        public bool Tuesday { get; set; }
        public bool Wednesday { get; set; }
        public bool Thursday { get; set; }
        public bool Friday { get; set; }
        public bool Saturday { get; set; }
        public bool Sunday { get; set; }
    }

    public class NetworkDriveSettings
    {
        public string NetworkDriveUserName { get; set; } = string.Empty;
        /// <summary>
        /// Starts as an empty array, not null, when no password has been stored.
        /// </summary>
        public byte[] NetworkDriveUserPassword { get; set; } = new byte[0];
    }

    /// <summary>
    /// The auto-mode settings loaded at start.
    /// </summary>
    public sealed class ToolAutoModeSettingData
    {
        /// <summary>
        /// Built once by the static initializer; the private constructor stops any other instance
        /// from being made.
        /// </summary>
        public static ToolAutoModeSettingData Instance { get; } = new ToolAutoModeSettingData();

        private ToolAutoModeSettingData()
        {
        }

        /// <summary>
        /// Null until assigned, so readers must not use it before the config is loaded.
        /// </summary>
        public AutoModeConfig AutoModeConfigData { get; set; }
    }
}
