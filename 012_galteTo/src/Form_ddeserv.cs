/*
 * Holds a configuration tree that XmlSerializer reads and writes: a root with a list of settings,
 * each setting with a list of groups, and each group with a list of items that pair a DdeId with a
 * TagNodeID. CClnDdeConfigMgr owns one such tree. It replaces the tree wholesale when a file
 * loads, and its getters and clear methods only ever look at the first setting. OutPutLog is a
 * shared logger that appends bit-mask-filtered lines to one file per day and deletes old day files
 * once per date change. EndpointWrapper turns an endpoint description into a single display line.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaClient;
using NormeTra.UaBase.Windows;
using System.IO;
using System.Xml.Serialization;

using NDde.Server;


namespace galteTo {
    #region "class CDdeData"

    /// <summary>
    /// One item of a group. The XmlType name and namespace fix the element names the serializer
    /// expects, so changing them stops previously written files from loading.
    /// </summary>
    [XmlType("CClnDdeConfigMgr.DdeData", Namespace = "http://config.example/CClnDdeConfigMgr")]
    public class CDdeData : INotifyPropertyChanged {
        /// <summary>
        /// XmlSerializer only handles public members, so these private fields are never written
        /// directly; the public properties below carry the data.
        /// </summary>
        [XmlIgnore]
        string m_DdeId;
        [XmlIgnore]
        string m_TagNodeID;

        #region "DdeId"
        /// <summary>
        /// Once any member uses Order, XmlSerializer requires Order on every serialized member of
        /// the type, so a new property needs its own Order value too.
        /// </summary>
        [XmlElement(Order = 1)]
        public string DdeId { 
            get { return m_DdeId; }
            set { 
                // The comparison is an ordinal string comparison, so assigning the value already
                // held raises no PropertyChanged.
                if (m_DdeId != value) {
                    m_DdeId = value;
                    OnPropertyChanged("DdeId");
                } 
            }
        }
        #endregion

        #region "TagNodeID"
        [XmlElement(Order = 2)]
        public string TagNodeID {
            get { return m_TagNodeID; }
            set {
                if (m_TagNodeID != value) {
                    m_TagNodeID = value;
                    OnPropertyChanged("TagNodeID");
                }
            }
        }
        #endregion

        #region "INotifyPropertyChanged"
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Two overloads share the same null-checked raise; the string overload builds the event
        /// args from the property name.
        /// </summary>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e) {
            if (PropertyChanged != null)
                PropertyChanged(this, e);
        }

        protected virtual void OnPropertyChanged(String name) {
            if (PropertyChanged != null) 
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }
        #endregion
    }
    #endregion

    #region "class CDdeGroup"
    /// <summary>
    /// A group of items under a header and a VarNodeID, serialized with the same naming scheme as
    /// CDdeData.
    /// </summary>
    [XmlType("CClnDdeConfigMgr.DdeGroup", Namespace = "http://config.example/CClnDdeConfigMgr")]
    public class CDdeGroup : INotifyPropertyChanged {
        [XmlIgnore]
        string m_DdeHeader;
        [XmlIgnore]
        string m_VarNodeID;
        [XmlIgnore]
        System.Collections.ObjectModel.ObservableCollection<CDdeData> _DdeData;

        /// <summary>
        /// The item list starts empty, so a group created in code never has a null DdeData.
        /// </summary>
        public CDdeGroup() {
            _DdeData = new System.Collections.ObjectModel.ObservableCollection<CDdeData>();
        }
        #region "DdeHeader"
        [XmlElement(Order = 1)]
        public string DdeHeader {
            get { return m_DdeHeader; }
            set {
                if (m_DdeHeader != value) {
                    m_DdeHeader = value;
                    OnPropertyChanged("DdeHeader");
                }
            }
        }
        #endregion

        #region "VarNodeID"
        [XmlElement(Order = 2)]
        public string VarNodeID {
            get { return m_VarNodeID; }
            set {
                if (m_VarNodeID != value) {
                    m_VarNodeID = value;
                    OnPropertyChanged("VarNodeID");
                }
            }
        }
        #endregion

        #region "DdeData"
        /// <summary>
        /// XmlElement on a collection writes each item as a repeated DdeData element directly
        /// inside the group, with no wrapping list element.
        /// </summary>
        [XmlElement(Order = 3)]
        public System.Collections.ObjectModel.ObservableCollection<CDdeData> DdeData {
            get { return _DdeData; }
            set {
                // This is a reference comparison, so only swapping in a different collection
                // notifies; adding or removing items raises CollectionChanged on the collection
                // instead.
                if (_DdeData != value) {
                    _DdeData = value;
                    OnPropertyChanged("DdeData");
                }
            }
        }
        #endregion

        #region "INotifyPropertyChanged"
        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e) {
            if (PropertyChanged != null)
                PropertyChanged(this, e);
        }

        protected virtual void OnPropertyChanged(String name) {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }
        #endregion
    }
    #endregion

    #region "class CDdeSetting"
    /// <summary>
    /// One connection setting: the URI, the endpoint text, the user-name flag and the groups of
    /// items.
    /// </summary>
    [XmlType("CClnDdeConfigMgr.CDdeSetting", Namespace="http://config.example/CClnDdeConfigMgr")]
    public class CDdeSetting : INotifyPropertyChanged {
        [XmlIgnore]
        string m_OpenUri;
        [XmlIgnore]
        string m_OpenEndPoints;
        [XmlIgnore]
        bool m_UseUserName;
        [XmlIgnore]
        System.Collections.ObjectModel.ObservableCollection<CDdeGroup> _DdeGroup;

        public CDdeSetting() {
            _DdeGroup = new System.Collections.ObjectModel.ObservableCollection<CDdeGroup>();
        }

        #region "OpenUri"
        [XmlElement(Order = 1)]
        public string OpenUri {
            get { return m_OpenUri; }
            set { 
                if (m_OpenUri != value) {
                    m_OpenUri = value;
                    OnPropertyChanged("OpenUri");
                } 
            }
        }
        #endregion

        #region "OpenEndPoints"
        [XmlElement(Order = 2)]
        public string OpenEndPoints {
            get { return m_OpenEndPoints; }
            set {
                if (m_OpenEndPoints != value) {
                    m_OpenEndPoints = value;
                    OnPropertyChanged("OpenEndPoints");
                }
            }
        }
        #endregion

        #region "UseUserName"
        [XmlElement(Order = 3)]
        public bool UseUserName {
            get { return m_UseUserName; }
            set {
                // If the element is missing from the file, the value stays false.
                if (m_UseUserName != value) {
                    m_UseUserName = value;
                    OnPropertyChanged("UseUserName");
                }
            }
        }
        #endregion

        #region "DdeGroup"
        [XmlElement(Order = 4)]
        public System.Collections.ObjectModel.ObservableCollection<CDdeGroup> DdeGroup {
            get { return _DdeGroup; }
            set {
                if (_DdeGroup != value) {
                    _DdeGroup = value;
                    OnPropertyChanged("DdeGroup");
                }
            }
        }
        #endregion

        #region "INotifyPropertyChanged"
        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e) {
            if (PropertyChanged != null)
                PropertyChanged(this, e);
        }

        protected virtual void OnPropertyChanged(String name) {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }
        #endregion
    }

    #endregion

    #region "class CClnDdeConfig"
    /// <summary>
    /// The root element name and namespace must match the file exactly, or Deserialize throws and
    /// fnLoadXmlSetting returns false.
    /// </summary>
    [XmlRoot(ElementName = "CClnDdeConfigMgr.CClnDdeConfig", Namespace="http://config.example/CClnDdeConfigMgr")]
    public class CClnDdeConfig {
        private System.Collections.ObjectModel.ObservableCollection<CDdeSetting> _DdeSetting;

        public CClnDdeConfig() {
            _DdeSetting = new System.Collections.ObjectModel.ObservableCollection<CDdeSetting>();
        }

        #region "DdeSetting"
        [XmlElement(Order = 1)]
        public System.Collections.ObjectModel.ObservableCollection<CDdeSetting> DdeSetting {
            get { return _DdeSetting; }
            // There is no change notification and no null check here; a null list makes the
            // manager's Count() calls throw, and their catch blocks turn that into "" or false.
            set { _DdeSetting = value; }
        }
        #endregion
    }
    #endregion

    #region "Class CClnDdeConfigMgr"

    /// <summary>
    /// Owns the configuration tree. Every getter and clear method works only on DdeSetting[0];
    /// further settings are kept and saved but never read here.
    /// </summary>
    public class CClnDdeConfigMgr {
        CClnDdeConfig m_ClnDdeConfig;

        public CClnDdeConfigMgr() {
            m_ClnDdeConfig = new CClnDdeConfig();
        }

        /// <summary>
        /// Assigning replaces the whole tree that all the methods below work on.
        /// </summary>
        public CClnDdeConfig cClnDdeConfig {
            get { return m_ClnDdeConfig; }
            set { m_ClnDdeConfig = value; }
        }

        #region "XMLファイルから起動時設定を読込む"
        /// <summary>
        /// XMLファイルから起動時設定を読込む
        /// </summary>
        public bool fnLoadXmlSetting(string stXmlPath) {
            // The tree is assigned only after Deserialize succeeds. A missing file, malformed XML
            // or a wrong root element returns false and leaves the current configuration as it
            // was.
            try {
                XmlSerializer xs = new XmlSerializer(typeof(CClnDdeConfig));
                StreamReader sr = new StreamReader(stXmlPath,
                                                   new System.Text.UTF8Encoding(false));
                CClnDdeConfig xd = (CClnDdeConfig)xs.Deserialize(sr);
                sr.Close();

                m_ClnDdeConfig = xd;

                return true;
            }
            catch (System.Exception) {
                return false;
            }
        }
        #endregion

        #region "XMLファイルを生成する"
        /// <summary>
        /// XMLファイルを生成する
        /// </summary>
        public bool fnWriteXmlSetting(string stXmlPath) {
            try {
                // The writer overwrites the file (append false) and writes UTF-8 with a byte order
                // mark. Any failure returns false.
                XmlSerializer xs = new XmlSerializer(typeof(CClnDdeConfig));
                System.IO.StreamWriter sw =
                  new System.IO.StreamWriter(stXmlPath,
                                             false,	
                                             new System.Text.UTF8Encoding(true));
                xs.Serialize(sw, m_ClnDdeConfig);
                sw.Close();

                return true;
            }
            catch (System.Exception) {
                return false;
            }
        }
        #endregion

        #region "Uriを取得"
        /// <summary>
        /// Returns the first setting's OpenUri, or "" when there are no settings. If the file had
        /// no OpenUri element, the result is null rather than "".
        /// </summary>
        public string GetUri() {
            try {
                if (m_ClnDdeConfig.DdeSetting.Count() > 0) {
                    return m_ClnDdeConfig.DdeSetting[0].OpenUri;
                }
                else {
                    return "";
                }
            }
            catch (System.Exception) {
                return "";
            }
        }
        #endregion

        #region "EndPointを取得"
        /// <summary>
        /// Same rule as GetUri, for OpenEndPoints: "" when there are no settings, and possibly null
        /// when the element was absent.
        /// </summary>
        public string GetEndPoints() {
            try {
                if (m_ClnDdeConfig.DdeSetting.Count() > 0) {
                    return m_ClnDdeConfig.DdeSetting[0].OpenEndPoints;
                }
                else {
                    return "";
                }
            }
            catch (System.Exception) {
                return "";
            }
        }
        #endregion

        #region "UseUserName"
        /// <summary>
        /// Returns false both when no setting exists and when the first setting has the flag unset.
        /// </summary>
        public bool GetUseUserName() {
            try {
                if (m_ClnDdeConfig.DdeSetting.Count() > 0) {
                    return m_ClnDdeConfig.DdeSetting[0].UseUserName;
                }
                else {
                    return false;
                }
            }
            catch (System.Exception) {
                return false;
            }
        }
        #endregion

        #region "全てのデータ削除(2012/9/19)"
        /// <summary>
        /// Empties each group's item list before emptying the group list of the first setting, so
        /// listeners on every group's DdeData get their own CollectionChanged. Exceptions are
        /// swallowed.
        /// </summary>
        public void ClearAllItems() {
            try {
                if (m_ClnDdeConfig.DdeSetting.Count() > 0) {
                    CDdeSetting ddeSetting = m_ClnDdeConfig.DdeSetting[0];
                    foreach (CDdeGroup group in ddeSetting.DdeGroup) {
                        group.DdeData.Clear();
                    }
                    ddeSetting.DdeGroup.Clear();
                }
            }
            catch (System.Exception) {
            }
        }
        #endregion

        #region "設定を削除"
        /// <summary>
        /// Blanks the URI and endpoints (raising PropertyChanged), then clears the items, then
        /// removes every setting. ClearAllItems finds its groups through DdeSetting[0], so it must
        /// run before the list is cleared. Afterwards GetUri and GetEndPoints return "" and
        /// GetUseUserName returns false.
        /// </summary>
        public void ClearAllDatas() {
            try {
                if (m_ClnDdeConfig.DdeSetting.Count() > 0) {
                    m_ClnDdeConfig.DdeSetting[0].OpenUri = "";
                    m_ClnDdeConfig.DdeSetting[0].OpenEndPoints = "";

                    ClearAllItems();
                    m_ClnDdeConfig.DdeSetting.Clear();
                }
            }
            catch (System.Exception) {
            }
        }
        #endregion
    }
    #endregion

    #region "OutPutLog"
    /// <summary>
    /// A process-wide logger obtained through GetInstance. Write failures are reported through
    /// UpdateStatusLabel rather than thrown.
    /// </summary>
    public class OutPutLog {
        /// <summary>
        /// Created on the first GetInstance call; every later call returns this same object.
        /// </summary>
        static OutPutLog m_clOutPutLog = null;
        public class LogProperty {
            public string Date { get; set; }
            public string Mode { get; set; }
            public string Mess { get; set; }
        }
        System.Collections.ObjectModel.ObservableCollection<LogProperty> m_Messlist;

        /// <summary>
        /// WriteLogLine raises this with the error text whenever a line could not be written.
        /// </summary>
        public delegate void UpdateStatusLabelEventHandler(string strMessage, bool bSuccess);
        public event UpdateStatusLabelEventHandler UpdateStatusLabel;
        public void OnUpdateStatusLabel(string strMessage, bool bSuccess) {
            if (UpdateStatusLabel != null) {
                UpdateStatusLabel(strMessage, bSuccess);
            }
        }

        string m_stOutFolderPath;
        /// <summary>
        /// A bit mask ANDed with each call's mode. The default of 0 suppresses every line.
        /// </summary>
        int m_inLogLevel;
        /// <summary>
        /// The "yyyy-MM-dd" date of the last cleanup. It is empty until the first write, so the
        /// first logged line of a process always triggers cleanup.
        /// </summary>
        string m_stBeforeDays;
        public bool bEnabled;

        #region "Properties"
        public string OutFolderPath {
            get { return m_stOutFolderPath; }
            set { m_stOutFolderPath = value; }
        }

        public int LogLevel {
            get { return m_inLogLevel; }
            set { m_inLogLevel = value; }
        }

        public System.Collections.ObjectModel.ObservableCollection<LogProperty> Messlist
        {
            get { return m_Messlist; }
            set { m_Messlist = value; }

        }
        #endregion
        /// <summary>
        /// Serializes WriteLogLine across threads, so the date check, the cleanup and the append
        /// never interleave.
        /// </summary>
        private object logLock = new object();
        public OutPutLog() {
            m_Messlist = new System.Collections.ObjectModel.ObservableCollection<LogProperty>();
            // While the folder path is empty, WriteLogLine writes nothing.
            m_stOutFolderPath = "";
            m_stBeforeDays = "";
            bEnabled = true;
        }

        /// <summary>
        /// A line is written only if inMode shares a bit with LogLevel. For example, with LogLevel
        /// set to INFO|ERROR, a call with ERROR is written and a call with DEBUG is skipped. Any
        /// exception, including one from formatting, drops the line silently.
        /// </summary>
        public void WriteLogLine(int inMode, string stFormatMess, params object[] args) {
            try
            {
                lock (logLock) {
                    if ((m_inLogLevel & inMode) != 0) {
                        if (m_stOutFolderPath.Length > 0) {
                            string stTimeDate = System.DateTime.Now.ToString();

                            string stMess = stFormatMess;

                            // Placeholders are replaced by plain text substitution: "{0} of {1}"
                            // with args 3 and 5 gives "3 of 5". Format specifiers such as "{0:X}"
                            // are left untouched, and a null argument throws, which the outer
                            // catch swallows.
                            for (int i = 0; i < args.Length; i++)
                            {
                                stMess = stMess.Replace("{" + i.ToString() + "}", args[i].ToString());
                            }

                            string stLogMode = fnGetLogModeString(inMode);
                            // Produces "[time] : MODE : message", with the time in the current
                            // culture's default DateTime format.
                            string stWriteMess = string.Format("[{0}] : {1} : {2}", stTimeDate, stLogMode, stMess);

                            System.DateTime dtNow = System.DateTime.Now;
                            string stDays = dtNow.ToString("yyyy-MM-dd");

                            // Cleanup runs at most once per calendar date per process: on the
                            // first write, and then whenever the date string differs from the
                            // stored one.
                            if (m_stBeforeDays.Length < 1 || stDays != m_stBeforeDays) {
                                m_stBeforeDays = stDays;

                                // Deletes .clndlog files in the log folder whose dated name is
                                // more than 30 days old.
                                ByDays(m_stOutFolderPath, 30, "yyyy-MM-dd");
                            }

                            // Each day writes to its own file named by the date in yyyy-MM-dd form
                            // with the .clndlog extension, joined to the folder with "/".
                            string stLogPath = m_stOutFolderPath + "/" + stDays + ".clndlog";

                            bool bAccessOk = true;
                            // A read-only file, or one that cannot be opened exclusively, is
                            // skipped, and the failure is reported instead of attempting the
                            // write.
                            if (File.Exists(stLogPath)) {
                                if ((File.GetAttributes(stLogPath) &
                                     FileAttributes.ReadOnly) == FileAttributes.ReadOnly) {
                                    bAccessOk = false;
                                }
                                else {
                                    if (IsFileLocked(stLogPath))
                                        bAccessOk = false;
                                }
                            }

                            string stErrMessage = "";
                            if (bAccessOk) {
                                try {
                                    // Append mode creates the file if it does not exist.
                                    StreamWriter sw = new StreamWriter(stLogPath, true);
                                    if (sw != null) {
                                        sw.WriteLine(stWriteMess);
                                        sw.Close();
                                    }
                                }
                                catch (System.Exception ex) {
                                    stErrMessage = ex.Message;
                                }
                            }
                            else {
                                stErrMessage = "Cannot access a log file. " + stLogPath;
                            }

                            // Only failures are reported; a successful write raises no event.
                            if (stErrMessage.Length > 0) {
                                OnUpdateStatusLabel(stErrMessage, true);
                            }
                        }
                    }
                }
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// Each later check overwrites the earlier result, so when several bits are set the label
        /// follows DEBUG &gt; ERROR &gt; OPERATION &gt; INFORMATION. For example, INFO|ERROR gives
        /// "ERROR", and a mode with no known bit gives "None".
        /// </summary>
        private string fnGetLogModeString(int inMode) {
            string stMess = "None";

            if ((inMode & Common.CDefine.MN_LOGLEVEL_INFO) != 0) {
                stMess = "INFORMATION";
            }

            if ((inMode & Common.CDefine.MN_LOGLEVEL_OPRTN) != 0) {
                stMess = "OPERATION";
            }

            if ((inMode & Common.CDefine.MN_LOGLEVEL_ERROR) != 0) {
                stMess = "ERROR";
            }

            if ((inMode & Common.CDefine.MN_LOGLEVEL_DEBUG) != 0) {
                stMess = "DEBUG";
            }
            return stMess;
        }


        /// <summary>
        /// Matches the extension case-insensitively and parses the file name with dateForm using
        /// the invariant culture. A file is deleted once more than `days` days have passed since
        /// midnight of its named date. A .clndlog name that does not parse throws, and the catch
        /// then ends the loop, so files after it are not examined.
        /// </summary>
        public static void ByDays(string path, int days, String dateForm) {
            try {
                string[] stFile = Directory.GetFiles(path);

                foreach (string fileStr in stFile) {
                    if (string.Compare(Path.GetExtension(fileStr), ".clndlog", true) == 0) {
                        DateTime fileDateTime = DateTime.ParseExact(Path.GetFileNameWithoutExtension(fileStr), dateForm, System.Globalization.DateTimeFormatInfo.InvariantInfo);
                        if (DateTime.Now.Subtract(fileDateTime).TotalDays > days) {
                            File.Delete(fileStr);
                        }
                    }
                }
            }
            catch (System.Exception) {

            }

            return;
        }

        /// <summary>
        /// Tries an exclusive read/write open. Any failure counts as locked, including a sharing
        /// violation, denied access or a file deleted in the meantime. The probe stream is closed
        /// in finally, so the check itself does not keep the file open.
        /// </summary>
        private bool IsFileLocked(string path) {
            FileStream stream = null;

            try {
                stream = new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
            }
            catch {

                return true;
            }
            finally {
                if (stream != null)
                    stream.Close();
            }
            return false;
        }
        


        public static OutPutLog GetInstance() {
            if (m_clOutPutLog == null) {
                m_clOutPutLog = new OutPutLog();
            }

            return m_clOutPutLog;
        }

        public void Clear() {
        }
    }
    #endregion

    /// <summary>
    /// Wraps an endpoint description so that list controls show a readable line through ToString.
    /// </summary>
    internal class EndpointWrapper {
        private EndpointDescription m_endpoint;

        public EndpointWrapper(EndpointDescription endpoint) {
            m_endpoint = endpoint;
        }

        public EndpointDescription Endpoint {
            get { return m_endpoint; }
            set { m_endpoint = value; }
        }

        /// <summary>
        /// Builds "ApplicationName [policy, SecurityMode] [EndpointUrl]", where policy is the text
        /// after '#' in SecurityPolicyUri, for example "...#None" gives "None". A policy URI
        /// without '#' makes infos[1] throw IndexOutOfRangeException.
        /// </summary>
        public override string ToString() {
            string stMess = m_endpoint.Server.ApplicationName.Text;

            stMess += " [";
            string[] infos = m_endpoint.SecurityPolicyUri.Split('#');

            stMess += infos[1];
            stMess += ", ";
            stMess += m_endpoint.SecurityMode.ToString();

            stMess += "] [";
            stMess += m_endpoint.EndpointUrl;

            stMess += "]";

            return stMess;
        }
    }
}
