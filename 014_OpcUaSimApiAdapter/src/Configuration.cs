/*
 * Holds the adapter's connection, browsing and logging settings, which a property grid edits
 * through the attributes and XmlSerializer stores as XML. The file path is derived from the
 * instance name, which is not serialized and is reapplied after loading. The password stays in
 * plain form in memory and reaches the XML only through EncryptedPassword, which encrypts on write
 * and decrypts on read. Save runs ValidateSettings first and throws with every problem found,
 * while Load turns any failure into null so that LoadOrCreate can fall back to defaults.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using OpcUaSimApi.Base;
using NormeTra.UaBase;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// OPC UA settings. Saved in XML file.
    /// </summary>
    public class Configuration
    {
        /// <summary>
        /// Never null or empty once set, because the Name setter maps those values to "Default".
        /// </summary>
        private string _name;

        [XmlIgnore]
        [Category("Instance")]
        [Description("The name of the SimApi instance.")]
        [ReadOnly(true)]
        [Browsable(false)]
        public string Name
        {
            get => _name;
            set => _name = FixName(value);
        }

        /// <summary>
        /// Not written to XML itself; it is stored through the ServerAddress string.
        /// </summary>
        [XmlIgnore]
        [Browsable(false)]
        public Uri ServerUri { get; set; }

        /// <summary>
        /// Leading tab characters make these categories sort ahead of the unprefixed ones in a
        /// property grid.
        /// </summary>
        [Category("\t\tSettings")]
        [Description("The connection string to the target OPC server. For example opc.tcp://server.example.com:1234 where 1234 is the port number.")]
        [DisplayName("OPC Server connection string (*)")]
        [XmlElement(ElementName = "OpcServerConnectionString")]
        public string ServerAddress
        {
            // An unset URI reads as an empty string, which ValidateSettings reports as a missing
            // server.
            get => ServerUri?.AbsoluteUri ?? "";
            set
            {
                Uri newUri = null;
                if (string.IsNullOrEmpty(value) || Uri.TryCreate(value, UriKind.Absolute, out newUri) || Uri.TryCreate("opc.tcp://" + value, UriKind.Absolute, out newUri))
                {
                    ServerUri = newUri;
                }
            }
        }

        [Category("\tAdvanced settings")]
        [Description("If variables should be analyzed during startup to determine if they provide array data. For such a variable, one tag for each array element is created. Array data only works for current data (not Historical Access)")]
        [DisplayName("Create array tags")]
        public bool CreateArrayTags { get; set; }

        [Category("\tAdvanced settings")]
        [Description("If the UA server does not support current data (Data Access), change this option to True to use the most recent historical values as current values (Historical Access). Note: does not work for array tags.")]
        [DisplayName("Use Historical Access for current data")]
        public bool UseHistoryReadForCurrent { get; set; }

        [Category("Log settings")]
        [Description("Controls how much information is written to the log file (Debug, Information, Warning, Error, Critical). Debug is helpful for troubleshooting issues with the SimApi, but increases disk usage and can affect performance negatively. Information is recommended for production use.")]
        [DisplayName("Log level")]
        public LogLevel LogLevel { get; set; } = LogLevel.Information;

        [Category("Log settings")]
        [Description("Controls the max size of the log file before creating a new file. Setting this to 0 means infinite size.")]
        [DisplayName("Log max size (MB)")]
        public ulong LogMaxSize { get; set; } = DefaultLogMaxSize;

        [Category("\tAdvanced settings")]
        [Description("Sets the timeout in milliseconds, before an OPC UA operation is canceled.")]
        [DisplayName("OPC UA operation timeout (ms)")]
        public uint ConnectionTimeOut { get; set; } = 60_000;

        [Category("\t\tSettings")]
        [Description("Specify which parts of the OPC UA node tree to expose to shorten the startup time. Leave blank for the entire server, or specify one or more OPC UA NodeIds, one on each row. Tip: you can see the NodeIds in the server log after starting it with this setting left empty.")]
        [DisplayName("Top level OPC UA nodes")]
        [Editor("System.Windows.Forms.Design.StringCollectionEditor,System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", typeof(UITypeEditor))]
        [TypeConverter(typeof(CsvConverter))]
        public List<string> TopLevelNodeIds { get; } = new List<string>();

        [Category("\tAdvanced settings")]
        [Description("Controls which nodes are exposed by filtering OPC nodes on their reference type. Organizes - fewer nodes and faster startup. HierarchicalReferences - more nodes and variables-in-variables.")]
        [DisplayName("Browse node references")]
        public ReferenceType BrowseReferenceType { get; set; } = ReferenceType.HierarchicalReferences;

        [Category("\tAdvanced settings")]
        [Description("Sets the maximum number of values in each read operation. If more values exist, the read operation is automatically split into multiple reads. 0 means that there is no maximum.")]
        [DisplayName("Maximum number of values per read")]
        [Browsable(false)]
        public uint NumValuesPerRead { get; set; } = 10_000;

        [Category("\t\tSettings")]
        [Description("The username for connecting to the OPC UA server. Leave blank to to use anonymous access.")]
        [DisplayName("Username")]
        public string UserName { get; set; } = "";

        [XmlIgnore]
        [Category("\t\tSettings")]
        [Description("The password to use when connecting to the OPC UA server. Leave blank to to use anonymous access.")]
        [DisplayName("Password")]
        [PasswordPropertyText(true)]
        public string Password { get; set; } = "";

        [XmlElement("Password")]
        [Browsable(false)]
        public string EncryptedPassword
        {
            get => EncryptPassword(Password);
            set => Password = DecryptPassword(value);
        }

        /// <summary>
        /// Null or empty gives an empty string. Any exception also yields an empty string, so a
        /// failed encryption stores no password instead of aborting Save.
        /// </summary>
        private static string EncryptPassword(string value)
        {
            try
            {
                return string.IsNullOrEmpty(value) ? "" : SimplerAES.Encrypt(value);
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// Text that cannot be decrypted loads as an empty password rather than making Load fail.
        /// </summary>
        private static string DecryptPassword(string value)
        {
            try
            {
                return string.IsNullOrEmpty(value) ? "" : SimplerAES.Decrypt(value);
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// XmlSerializer needs this parameterless constructor. The empty name passed on becomes
        /// "Default".
        /// </summary>
        public Configuration() : this("")
        {
        }

        public Configuration(string name)
        {
            Name = name;
        }

        public void Save()
        {
            // Validation runs before the file is opened, because FileMode.Create truncates any
            // existing file.
            ValidateSettings();

            var serializer = new XmlSerializer(typeof(Configuration));
            using (var fs = new FileStream(GetConfigurationFilePath(Name), FileMode.Create))
            using (var sw = new StreamWriter(fs, new UTF8Encoding()))
            {
                serializer.Serialize(sw, this);
            }
        }

        public static Configuration Load(string name)
        {
            try
            {
                var serializer = new XmlSerializer(typeof(Configuration));
                // FixName makes a null or empty name open the "Default" file.
                using (var fs = new FileStream(GetConfigurationFilePath(FixName(name)), FileMode.Open))
                using (var reader = XmlReader.Create(fs))
                {
                    var config = (Configuration)serializer.Deserialize(reader);
                    // Name is XmlIgnore, so it must be restored after deserialization; the setter
                    // normalizes it again.
                    config.Name = name;
                    return config;
                }
            }
            catch (Exception)
            {
                // Any failure, such as a missing file or malformed XML, is reported only as null.
                return null;
            }
        }

        public static Configuration LoadOrCreate(string name)
        {
            // The fallback is an in-memory default configuration and is not written to disk.
            return Load(name) ?? new Configuration(name);
        }

        private static string FixName(string name)
        {
            return string.IsNullOrEmpty(name) ? "Default" : name;
        }

        internal static string GetConfigurationFilePath(string name)
        {
            // For example, the name "Default" maps to "OpcUaSimApiDefault.xml", resolved through
            // Misc.GetFilePath.
            return Misc.GetFilePath($"OpcUaSimApi{name}.xml");
        }

        public static string GetLogFilePath(string name)
        {
            return Misc.GetLogFilePath(name);
        }

        public override string ToString()
        {
            var sb = new StringBuilder();
            // The password is left out of this text.
            sb.Append("OpcServerConnectionString: " + ServerAddress + "\n");
            sb.Append("Top level OPC UA nodes: " + string.Join(", ", TopLevelNodeIds) + "\n");
            sb.Append("Name: " + Name + "\n");
            // An empty UserName is displayed as the process account.
            sb.Append("UserName: " + (string.IsNullOrEmpty(UserName) ? "<current process user account>" : UserName) + "\n");
            sb.Append($"Browse reference types: {BrowseReferenceType}\n");
            sb.Append($"ConnectionTimeOut: {ConnectionTimeOut}\n");
            sb.Append($"NumValuesPerRead: {NumValuesPerRead}\n");
            sb.Append($"CreateArrayTags: {CreateArrayTags}\n");
            sb.Append($"UseHistoryReadForCurrent: {UseHistoryReadForCurrent}\n");
            sb.Append($"LogLevel: {LogLevel}\n");
            sb.Append($"LogMaxSize: {LogMaxSize}\n");
            return sb.ToString();
        }

        /// <summary>
        /// Collects all problems first so that the single exception lists each of them.
        /// </summary>
        private void ValidateSettings()
        {
            var errors = new List<string>();

            if (string.IsNullOrEmpty(ServerAddress))
            {
                errors.Add("You must specify a server to connect to.");
            }

            foreach (var nodeIdStr in TopLevelNodeIds)
            {
                try
                {
                    // The parsed NodeId is discarded, since this only checks the format.
                    // Exceptions other than FormatException propagate out of Save.
                    NodeId.Parse(nodeIdStr);
                }
                catch (FormatException e)
                {
                    errors.Add($"Invalid format of NodeId ({nodeIdStr}): {e.Message}");
                }
            }

            // A password without a username is rejected, while a username without a password is
            // allowed.
            if (!string.IsNullOrEmpty(Password) && string.IsNullOrEmpty(UserName))
            {
                errors.Add("A username is required when a password is provided.");
            }

            if (errors.Count > 0)
            {
                throw new InvalidOperationException("Errors were found in the configuration:\n\n" + string.Join("\n", errors) + "\n\nProperties marked with an asterisk (*) are required");
            }
        }

        /// <summary>
        /// Initial value of LogMaxSize, in megabytes according to its display name.
        /// </summary>
        public static ulong DefaultLogMaxSize { get; } = 100;
    }
}
