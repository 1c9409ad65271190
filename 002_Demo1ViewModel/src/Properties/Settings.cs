namespace Demo1.Properties {

    /// <summary>
    /// The user settings of Demo1: the address of the reader server and the last scan and tag data values.
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get {
                return defaultInstance;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("localhost")]
        public string Server {
            get { return ((string)(this["Server"])); }
            set { this["Server"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("4840")]
        public int Port {
            get { return ((int)(this["Port"])); }
            set { this["Port"] = value; }
        }

        /// <summary>
        /// Scan cycles of a timed scan.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public int Cycles {
            get { return ((int)(this["Cycles"])); }
            set { this["Cycles"] = value; }
        }

        /// <summary>
        /// Duration of a timed scan in milliseconds.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1000")]
        public int Duration {
            get { return ((int)(this["Duration"])); }
            set { this["Duration"] = value; }
        }

        /// <summary>
        /// First byte of tag memory that is read or written.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int Offset {
            get { return ((int)(this["Offset"])); }
            set { this["Offset"] = value; }
        }

        /// <summary>
        /// Number of tag memory bytes that are read or written.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("4")]
        public int Length {
            get { return ((int)(this["Length"])); }
            set { this["Length"] = value; }
        }
    }
}
