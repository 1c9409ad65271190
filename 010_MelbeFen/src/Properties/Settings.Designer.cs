//------------------------------------------------------------------------------
// User settings of the tool (Settings.settings): the last UI language.
//------------------------------------------------------------------------------

namespace MelbeFen.Properties
{
    using System.Configuration;

    internal sealed partial class Settings : ApplicationSettingsBase
    {
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default => defaultInstance;

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string Lang
        {
            get { return (string)this["Lang"]; }
            set { this["Lang"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string Lang1
        {
            get { return (string)this["Lang1"]; }
            set { this["Lang1"] = value; }
        }
    }
}
