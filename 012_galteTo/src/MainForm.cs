/*
 * Main window of a client that connects to a server session, lets the user browse its nodes and
 * read their attributes, and maps chosen nodes to DDE items published by an mnOPCDDEServer; the
 * mapping is saved to and loaded from an XML file through CClnDdeConfigMgr. The constructor wires
 * logging, the controls, a license-check timer and registers the DDE server. OnShown or the Import
 * menu calls fnLoadData, which fills NodeTB, rediscovers endpoints, selects the saved one,
 * connects, and starts fnAutoConnectTask. That task waits for the Connected status to set
 * m_bAutoConSessionF, then raises SetDataEvent on the UI thread so CAutoCoonect_SetData can
 * rebuild the DDE items once. Session status events own m_bConnected, which decides whether the
 * connect button disconnects and whether closing asks to save.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaClient;
using NormeTra.UaClient.Controls;
using galteTo.Common;
using galteTo.Properties;

namespace galteTo
{
    /// <summary>
    /// The main form in the application.
    /// </summary>
    public partial class MainForm : Form
    {
        #region Private Fields
        /// <summary>
        /// Created and registered in the constructor, handed to browseControl and, once connected,
        /// to monitoredItemsControl; SaveDDeSettings reads its groups and MainForm_Closing
        /// unregisters it.
        /// </summary>
        public mnOPCDDEServer m_DDESvr;
        /// <summary>
        /// One instance shared with monitoredItemsControl: fnLoadData fills it from XML, SetDDEData
        /// reads it, and SaveDDeSettings empties and refills it before writing.
        /// </summary>
        public CClnDdeConfigMgr m_CClnDdeConfigMgr;

        /// <summary>
        /// Created on the first successful auto-connect in fnLoadData and reused afterwards; its
        /// token is checked by each pass of the polling loop.
        /// </summary>
        private System.Threading.CancellationTokenSource m_tokenSource;
        /// <summary>
        /// Reentry guard so only one polling task runs; the task clears it on every exit path.
        /// </summary>
        private bool m_bTaskIsWorked = false;
        /// <summary>
        /// Set true when the session reports Connected, false on Disconnected and after the saved
        /// DDE data has been applied; the background poll in fnAutoConnectTask waits for it.
        /// </summary>
        private bool m_bAutoConSessionF = false;
        private OutPutLog m_clOutPutLog;
        private Session m_Session;
        private ApplicationInstance m_Application;
        /// <summary>
        /// Changed only in Session_ServerConnectionStatusUpdate, so it tracks reported status
        /// rather than whether Connect returned.
        /// </summary>
        private bool m_bConnected;
        /// <summary>
        /// UI-thread timer; its Tick runs on the form's thread, so TimerElapsed may show a message
        /// box directly.
        /// </summary>
        private System.Windows.Forms.Timer m_timer;
        /// <summary>
        /// Default file name offered by the save dialogs used on disconnect and on close.
        /// </summary>
        private const string CLNDDE_CONFIGINFO_NAME = "ClnDdeConfigInfo.xml";
        /// <summary>
        /// Config path from the command options: when non-empty it is loaded on first show and
        /// saved without a dialog; when empty each save asks for a file.
        /// </summary>
        public string m_stClnDdeCfgFilePath = @"";

        /// <summary>
        /// Lets the background task run AutoConStart on the UI thread through Invoke.
        /// </summary>
        delegate void AutoConStartHandler();


        #endregion
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="MainForm"/> class.
        /// </summary>
        public MainForm(ApplicationInstance applicationInstance)
        {
            // Must run first, because every control used below is created inside
            // InitializeComponent.
            InitializeComponent();

            m_Application = applicationInstance;
            // Certificates the application cannot validate are routed to a trust dialog in
            // Application_UntrustedCertificate.
            m_Application.UntrustedCertificate += Application_UntrustedCertificate;

            m_clOutPutLog = OutPutLog.GetInstance();
            // LogLevel is a bit mask; each write below is guarded by ANDing it with one level bit,
            // so a level without that bit suppresses the line.
            m_clOutPutLog.LogLevel = Program.m_options.inOptLogLevel;
            // The log, the attribute list and the monitored items all report through the same
            // status-bar handler.
            m_clOutPutLog.UpdateStatusLabel += UserControl_UpdateStatusLabel;

            // Log files go to the option path only if that folder exists or can be made; otherwise
            // an error line is written when the error bit is enabled.
            if (CUtility.gfMakeFolder(Program.m_options.stOptLogPath) == true)
            {
                m_clOutPutLog.OutFolderPath = Program.m_options.stOptLogPath;
            }
            else
            {
                if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_ERROR) != 0)
                {
                    m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_ERROR, Resources.MESS_CANNOT_OUTPUT_LOGFILE, System.Array.Empty<object>());
                }
            }


            // Selecting a tree node reads its attributes; activating one adds a DDE monitored item
            // from the text the browse control passes.
            browseControl.SelectionChanged += browserControl_SelectionChanged;
            browseControl.NodeActivated += browserControl_NodeActivated;

            attributeListControl.UpdateStatusLabel += UserControl_UpdateStatusLabel;
            
            monitoredItemsControl.UpdateStatusLabel += UserControl_UpdateStatusLabel;
            monitoredItemsControl.cOutPutLog = m_clOutPutLog;

            // Every 5000 ms TimerElapsed checks whether the session reports an expired license.
            m_timer = new System.Windows.Forms.Timer();
            m_timer.Tick += TimerElapsed;
            m_timer.Interval = 5000;
            m_timer.Enabled = true;

            // The DDE server is registered before any session exists; SetSession attaches one
            // after a successful Connect.
            m_DDESvr = new mnOPCDDEServer(mnOPCDDEServer.SERVICE_NAME);
            m_DDESvr.cOutPutLog = m_clOutPutLog;
            m_DDESvr.Register();

            String stAppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

            // Config path used by OnShown and by the save prompts.
            m_stClnDdeCfgFilePath = Program.m_options.stOptDPath;
            m_CClnDdeConfigMgr = new CClnDdeConfigMgr();
            // Gives the monitored items and browse controls the same config manager and DDE server
            // this form uses, so all of them see the same state.
            monitoredItemsControl.m_CClnDdeConfigMgr = m_CClnDdeConfigMgr;
            browseControl.monitoredItemsControl = monitoredItemsControl;

            browseControl.DDESvr = m_DDESvr;
            StatusLabelSTS.LayoutStyle = ToolStripLayoutStyle.Flow;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets the URL of the Server.
        /// </summary>
        public string ServerURL
        {
            // When an endpoint is selected this is the item's display text, which SaveDDeSettings
            // stores and fnLoadData later searches for with FindString.
            get { return UrlCB.Text; }
        }
        #endregion

        /// <summary>
        /// Exposes the log object the form shares with monitoredItemsControl and the DDE server.
        /// </summary>
        public OutPutLog cOutPutLog
        {
            get { return m_clOutPutLog; }
            set { m_clOutPutLog = value; }
        }

        public ToolStripStatusLabel StatusLabel
        {
            // Status label used by all status messages; Text and Image are set together so the
            // icon matches the message.
            get { return toolStripStatusLabel; }
        }

        #region Private Methods
        /// <summary>
        /// Makes the connection to the Server.
        /// </summary>
        private int Connect(string in_stUserName, string in_stPasswd)
        {
            // create a new session object if necessary.
            if (m_Session == null)
            {
                // The session is built once and reused on later connects, so the status handler
                // below is attached only once and Disconnect keeps the object for the next
                // Connect.
                m_Session = new Session(m_Application);

                // in_stUserName must not be null; callers pass either an empty string or the
                // dialog value, and empty means no user identity is set.
                if (in_stUserName.Length > 0)
                {
                    m_Session.UserIdentity = new UserIdentity()
                    {
                        IdentityType = UserIdentityType.UserName,
                        UserName = in_stUserName,
                        Password = in_stPasswd
                    };
                }

                m_Session.UseDnsNameAndPortFromDiscoveryUrl = true;

                m_Session.ConnectionStatusUpdate += Session_ServerConnectionStatusUpdate;
            }
            else
            {
                // On reuse the identity is replaced each time; an empty name sets it to null,
                // which SaveDDeSettings later records as UseUserName = false.
                if (in_stUserName.Length > 0)
                {
                    m_Session.UserIdentity = new UserIdentity()
                    {
                        IdentityType = UserIdentityType.UserName,
                        UserName = in_stUserName,
                        Password = in_stPasswd
                    };
                }
                else
                {
                    m_Session.UserIdentity = null;
                }
            }

            //DDE 정보 초기화
            m_DDESvr.ClearDDEId();


            // set the selected endpoint.
            if (UrlCB.Text.Length == 0)
            {
                // Returns -1 before touching the network; the session has already been created and
                // the DDE ids cleared at this point.
                return (-1);
            }

            this.Cursor = Cursors.WaitCursor;

            int inRet = 0;

            try
            {
                object selected = this.UrlCB.SelectedItem;

                // Items added by SetDropDown are EndpointWrapper objects; with no selection or a
                // plain string the text is used as a discovery URL with no security, otherwise the
                // chosen endpoint is used as is.
                if (selected == null || selected.GetType() == typeof(string))
                {
                    String stDiscoveryUrl = UrlCB.Text;
                    m_Session.Connect(stDiscoveryUrl, SecuritySelection.None);

                }
                else
                {
                    // Connect to server
                    EndpointWrapper wrapper = (EndpointWrapper)selected;
                    m_Session.Connect(wrapper.Endpoint, null);
                }

                // Reached only when Connect did not throw, so the DDE server gets the session only
                // on success.
                m_DDESvr.SetSession(m_Session);

            }
            catch (Exception exception)
            {
                // fnLoadData treats -1 as failure and skips the auto-connect; 0 only means the
                // call returned, as the Connected state arrives later through the status event.
                inRet = (-1);

                StatusException statusException = exception as StatusException;

                if (statusException != null)
                {
                    // Status exceptions also show their status code in brackets ahead of the
                    // message.
                    StatusLabel.Text =
                        Resources.MESS_CONNECT_FAILED_ERROR +
                        $"[{statusException.StatusCode.ToString()}] {exception.Message}";
                }
                else
                {
                    this.StatusLabel.Text =
                        Resources.MESS_CONNECT_FAILED_ERROR +
                        exception.Message;
                }

                this.StatusLabel.Image = Resources.error;
            }

            // Reset on both paths, since the catch above does not rethrow.
            this.Cursor = Cursors.Default;

            return(inRet);
        }


        /// <summary>
        /// Disconnects from the Server
        /// </summary>
        private void Disconnect()
        {
            try
            {
                if (m_Session != null)
                {
                    // Subscriptions are deleted with the session, but m_Session stays assigned so
                    // the next Connect reuses it and its status handler.
                    m_Session.Disconnect(SubscriptionCleanupPolicy.Delete, null);
                }
                
                if(m_DDESvr != null)
                { 
                    // Detaches the DDE server and clears its ids even when the session was null.
                    m_DDESvr.SetSession(null);
                    m_DDESvr.ClearDDEId();
                }
                
            }
            catch (Exception exception)
            {
                // Any failure in either step ends up only in the status bar.
                this.StatusLabel.Text = 
                    Resources.MESS_DISCONNECT_FAILED_ERROR + 
                    exception.Message;
                this.StatusLabel.Image = Resources.error;
            }
        }
        #region StatusBar
        /// <summary>
        /// Updates the Status Labels.
        /// </summary>
        private void UserControl_UpdateStatusLabel(string message, bool success)
        {
            // Shared callback for the log and the user controls: success selects the success icon,
            // failure the error icon.
            this.StatusLabel.Text = message;

            if (success)
            {
                this.StatusLabel.Image = Resources.success;
            }
            else
            {
                this.StatusLabel.Image = Resources.error;
            }
        }
#endregion
        #endregion

        #region EventHandlers
        /// <summary>
        /// Browses a new item.
        /// </summary>
        private void browserControl_SelectionChanged(TreeNode node)
        {
            // Attributes are read for each newly selected node.
            attributeListControl.ReadAttributes(node);
        }

        private void browserControl_NodeActivated(String activatedNode)
        {
            // Expects at least three space-separated fields: DDE id, node id text, full path; for
            // example "D1 N P" gives id "D1", node "N", path "P". Fields after the third are
            // ignored, so a path containing a space keeps only its first word.
            String[] stSplit = activatedNode.Split(new char[]{' '});
            if (stSplit.Length < 3)
            { 
                // Text with fewer than three fields is dropped without any message.
                return;
            }

            string stDdeId = stSplit[0];
            // Parsed before the item is added, so malformed node text raises here in the handler.
            NodeId stNodeId = NodeId.Parse(stSplit[1]);
            String stNodeFullPath = stSplit[2];

            //monitor에 추가 
            monitoredItemsControl.addDDEMonitoredItem(stDdeId, stNodeId, stNodeFullPath);
        }

        /// <summary>
        /// Fills the endpoint list when the drop-down opens.
        /// </summary>
        private void UrlCB_DropDown(object sender, EventArgs e)
        {
            // SetDropDown runs network discovery on the UI thread, so the cursor signals the wait.
            this.Cursor = Cursors.WaitCursor;

            SetDropDown();

            // Mono raises DropDown without opening a list that was empty: open it once the endpoints are in
            // (where the list is already open, as on Windows, nothing happens).
            BeginInvoke((MethodInvoker)delegate
            {
                if (!UrlCB.DroppedDown && UrlCB.Items.Count > 0) UrlCB.DroppedDown = true;
            });

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Rebuilds UrlCB from discovery against the host in NodeTB; it is used by the drop-down
        /// and by fnLoadData before selecting a saved endpoint.
        /// </summary>
        private void SetDropDown()
        { 
            try
            {        
                String stDiscoveryUrl;
                // Empty text falls back to the local default discovery URL.
                if(NodeTB.Text.Length == 0)
                { 
                    stDiscoveryUrl = "opc.tcp://localhost:4840";
                }
                else
                { 
                    char[] delimiters = { ':' };
                    // Any colon counts as carrying a port or scheme: "host" becomes "host:4840",
                    // while text containing ':' is used unchanged; no scheme is added in the first
                    // case.
                    String[] strSplit = NodeTB.Text.Split(delimiters);
                    if(strSplit.Length > 1)
                    { 
                        stDiscoveryUrl = NodeTB.Text;
                    }
                    else
                    {
                        stDiscoveryUrl = NodeTB.Text + ":4840";
                    }                    
                }
                // Cleared before discovery, so a failed discovery leaves the list empty rather
                // than stale.
                UrlCB.Items.Clear();
                UrlCB.Text = "";

                List<ApplicationDescription> servers = null;
            
                using (Discovery client = new Discovery(m_Application))
                {
                    try
                    {
                        // If FindServers fails the method returns with an error in the status bar
                        // and an empty list.
                        servers = client.FindServers(stDiscoveryUrl);
                    }
                    catch (Exception exception)
                    {
                        StatusLabel.Text = Resources.MESS_FINDSERVERS_FAILED +
                            exception.Message;
                        StatusLabel.Image = Resources.error;
                        this.Cursor = Cursors.Default;
                        return;
                    }
    
                    bool bGetEndpoints = false;
                    bool bReturnErr = false;
                    string stGetEndpointsErrorMessage = "";
                    List<EndpointWrapper> endpoints = new List<EndpointWrapper>();

                    foreach (ApplicationDescription application in servers)
                    {
                        // Only server-type applications are asked for endpoints; clients and
                        // discovery servers are skipped.
                        if (application.ApplicationType == ApplicationType.Client ||
                            application.ApplicationType == ApplicationType.DiscoveryServer)
                        {
                            continue;
                        }

                        try
                        {
                            // Created per application, so duplicate endpoint text is filtered
                            // within one server's discovery URLs but not across servers.
                            StringCollection discoveryUrls = new StringCollection();

                            foreach (string discoveryUrl in application.DiscoveryUrls)
                            {
                                try
                                {
                                    // A failure on one discovery URL shows a message and moves on
                                    // to the next URL, keeping endpoints already found.
                                    foreach (EndpointDescription endpoint in client.GetEndpoints(discoveryUrl))
                                    {
                                        EndpointWrapper wrapper = new EndpointWrapper(endpoint);

                                        // Duplicates are detected by display text, the same text
                                        // FindString later matches against.
                                        if (!discoveryUrls.Contains(wrapper.ToString()))
                                        {
                                            endpoints.Add(wrapper);
                                            discoveryUrls.Add(wrapper.ToString());

                                            bGetEndpoints = true;
                                        }
                                    }
                                }
                                catch (Exception exception)
                                {
                                    StatusLabel.Text = Resources.MESS_GETENDPOINTS_FAILED +
                                        exception.Message;
                                    StatusLabel.Image = Resources.error;
                                }
                            }
                        }
                        catch (Exception exception)
                        {
                            // Any other failure for an application is remembered while the loop
                            // continues with the next server.
                            stGetEndpointsErrorMessage = Resources.MESS_GETENDPOINTS_FAILED_ERROR +
                                exception.Message;
                            bReturnErr = true;
                        }
                    }

                    // The list is left empty only when an error occurred and no endpoint at all
                    // was collected; with at least one endpoint, errors are ignored and the found
                    // endpoints are shown.
                    if (bReturnErr == true && bGetEndpoints == false)
                    {
                        StatusLabel.Text = Resources.MESS_GETENDPOINTS_FAILED_ERROR +
                            stGetEndpointsErrorMessage;
                        StatusLabel.Image = Resources.error;
                        return;
                    }

                    // Added in discovery order; with no matching servers the list simply stays
                    // empty.
                    UrlCB.Items.AddRange(endpoints.ToArray());
                }
            }catch(Exception)
            {
                //에러
            }
        }

        /// <summary>
        /// Connects or disconnects to a server.
        /// </summary>
        private void connectDisconnectTriggered(object sender, EventArgs e)
        {
            // The button and both Server menu items share this handler, so the action depends on
            // m_bConnected, not on which item was clicked.
            if (m_bConnected == true)
            {
                // Yes saves then disconnects, No disconnects without saving, Cancel leaves the
                // connection as it is; the default button is No.
                DialogResult Result = MessageBox.Show(Resources.MESS_SAVE_DDEDATA,
                    "Information", MessageBoxButtons.YesNoCancel,
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);

                if (Result == DialogResult.Yes)
                {
                    // With no config path a file is asked for; the chosen name is not stored, so
                    // the next save asks again.
                    if (m_stClnDdeCfgFilePath.Length < 1)
                    {
                        SaveFileDialog saveFileDialog = new SaveFileDialog();
                        saveFileDialog.FileName = CLNDDE_CONFIGINFO_NAME;
                        saveFileDialog.Filter = "xml(*.xml)|*.xml|all(*.*)|*.*";
                        saveFileDialog.FilterIndex = 1;
                        saveFileDialog.Title = Resources.MESS_SELECT_SAVE_FILE;
                        saveFileDialog.RestoreDirectory = true;

                        saveFileDialog.OverwritePrompt = true;
                        saveFileDialog.CheckPathExists = true;

                        if (saveFileDialog.ShowDialog() == DialogResult.OK)
                        {
                            // A failed or cancelled save still falls through to Disconnect.
                            if (SaveDDeSettings(saveFileDialog.FileName) == false)
                            {
                                MessageBox.Show(Resources.MESS_FAILED_EXPORT_DATA, "",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                    }
                    else
                    {
                        if (SaveDDeSettings(m_stClnDdeCfgFilePath) == false)
                        {
                            MessageBox.Show(Resources.MESS_FAILED_EXPORT_DATA, "",
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }
                else if (Result == DialogResult.No)
                {
                    //Nothing
                }
                else if (Result == DialogResult.Cancel)
                {
                    return;
                }

                // Button and menu states are updated later by the Disconnected status event, not
                // here.
                Disconnect();
            }
            else
            { 
                // Nothing happens until an endpoint or URL is in the box.
                if(UrlCB.Text.Length == 0)
                {
                    return;
                }


                SetUserDialog stSetUserDialog = new SetUserDialog();
                stSetUserDialog.StartPosition = FormStartPosition.CenterParent;

                // Cancelling the credentials dialog skips the connect; an empty user name connects
                // without identity.
                if(stSetUserDialog.ShowDialog(this) == DialogResult.OK)
                {     
                    Connect(stSetUserDialog.UserName, stSetUserDialog.Passwd);
                }
            }
        }
        
        /// <summary>
        /// Changes the publishing interval for the subscription.
        /// </summary>
        private void PublishingInterval_Click(object sender, EventArgs e)
        {         
            // nothing to do if no subscription.
            if(monitoredItemsControl.Subscription != null)
            {
                // Shown modeless, so the main window stays usable while the dialog is open.
                PublishingIntervalDialog dialog = new PublishingIntervalDialog(monitoredItemsControl.Subscription);
                dialog.Show();
            }
        }

        /// <summary>
        /// Toggles subscription on/off.
        /// </summary>
        private void publishingEnabled_Click(object sender, EventArgs e)
        {
            // CheckOnClick has already toggled the item by the time Click fires, so Checked holds
            // the new state.
            this.monitoredItemsControl.PublishingEnabled = this.publishingEnabledToolStripMenuItem.Checked;
            this.monitoredItemsControl.UpdateSubscription();
        }

        /// <summary>
        /// Updates the connection status
        /// </summary>
        private void Session_ServerConnectionStatusUpdate(Session sender,
            ServerConnectionStatusUpdateEventArgs e)
        {
            // Status events can arrive on a session thread; BeginInvoke reposts to the UI thread
            // without blocking the session.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new ServerConnectionStatusUpdateEventHandler(Session_ServerConnectionStatusUpdate), sender, e);
                return;
            }

            // Events from any session object other than the current one are ignored.
            if (!Object.ReferenceEquals(m_Session, sender))
            {
                return;
            }

            lock (this)
            {
                bool clearFields = false;

                switch (e.Status)
                {
                    case ServerConnectionStatus.Disconnected:
                        {
                            // Disconnected resets the connected and auto-connect flags, so a
                            // pending poll in fnAutoConnectTask cannot apply saved DDE data after
                            // this.
                            m_bConnected = false;

                            this.ConnectDisconnectBTN.Text = Resources.LABEL_CONNECT;
                            this.connectToolStripMenuItem.Enabled = true;
                            this.disconnectToolStripMenuItem.Enabled = false;
                            this.UrlCB.Enabled = true;
                            this.StatusLabel.Text = Resources.MESS_DISCONNECTED;
                            this.StatusLabel.Image = Resources.warning;

                            clearFields = true;

                            m_bAutoConSessionF = false;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG,
                                    "[mnOPCDDEServer][State] - DisConnected", System.Array.Empty<object>());
                            }

                            break;
                        }
                    case ServerConnectionStatus.Connected:
                        {
                            // Connected hands the session to every control and the DDE server,
                            // browses from the root, and sets the flag that releases the
                            // auto-connect poll.
                            m_bConnected = true;
                            this.ConnectDisconnectBTN.Text = Resources.LABEL_DISCONNECT;
                            this.connectToolStripMenuItem.Enabled = false;
                            this.disconnectToolStripMenuItem.Enabled = true;
                            this.UrlCB.Enabled = false;

                            this.browseControl.Session = m_Session;
                            this.attributeListControl.Session = m_Session;
                            this.monitoredItemsControl.Session = m_Session;
                            this.monitoredItemsControl.DDESvr = m_DDESvr;

                            this.StatusLabel.Text = Resources.MESS_CONNECT_TO + m_Session.EndpointDescription.EndpointUrl;
                            this.StatusLabel.Image = Resources.success;

                            // browse the root node.
                            
                            this.browseControl.Browse(null);
                            m_bAutoConSessionF = true;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][State] - Connected to " + m_Session.EndpointDescription.EndpointUrl, System.Array.Empty<object>());
                            }
                            break;
                        }
                    case ServerConnectionStatus.ConnectionWarningWatchdogTimeout:
                        {
                            this.StatusLabel.Text = Resources.MESS_WATCHDOG_TIMEDOUT;
                            this.StatusLabel.Image = Resources.warning;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][State] - Watchdog timed out", System.Array.Empty<object>());
                            }
                            break;
                        }
                    case ServerConnectionStatus.ConnectionErrorClientReconnecting:
                        {
                            this.StatusLabel.Text = Resources.MESS_TRYING_TO_RECONNECT;
                            this.StatusLabel.Image = Resources.warning;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][State] - Trying to reconnect", System.Array.Empty<object>());
                            }
                            break;
                        }
                    case ServerConnectionStatus.ServerShutdownInProgress:
                        {
                            this.StatusLabel.Text = Resources.MESS_SERVER_IS_SHUTTING_DOWN;
                            this.StatusLabel.Image = Resources.warning;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][State] - Server is shutting down", System.Array.Empty<object>());
                            }
                            break;
                        }
                    case ServerConnectionStatus.ServerShutdown:
                        {
                            this.StatusLabel.Text = Resources.MESS_SERVER_HAS_SHUT_DOWN;
                            this.StatusLabel.Image = Resources.warning;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][State] - Server has shut down", System.Array.Empty<object>());
                            }
                            break;
                        }
                    case ServerConnectionStatus.SessionAutomaticallyRecreated:
                        {
                            this.StatusLabel.Text = Resources.MESS_NEWSESSION_WAS_CREATED;
                            this.StatusLabel.Image = Resources.success;
                            // A recreated session clears the tree and attributes and detaches the
                            // browse and attribute controls, but leaves m_bConnected and the
                            // button state unchanged.
                            clearFields = true;

                            if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                            {
                                m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][State] - A new Session was created", System.Array.Empty<object>());
                            }
                            break;
                        }
                    case ServerConnectionStatus.Connecting:
                        {
                            this.StatusLabel.Text = Resources.MESS_TRYING_TO_CONNECT_TO +
                                (m_Session.EndpointDescription != null
                                    ? m_Session.EndpointDescription.EndpointUrl
                                    : "<unknown>");
                            this.StatusLabel.Image = Resources.warning;
                            break;
                        }
                    case ServerConnectionStatus.LicenseExpired:
                        {
                            this.StatusLabel.Text = Resources.MESS_THE_LICENSE_HAS_EXPIRED;
                            this.StatusLabel.Image = Resources.warning;
                            // An expired license disables the Server and Subscription menus, the
                            // connect button and the endpoint box; nothing in this form enables
                            // them again.
                            this.serverToolStripMenuItem.Enabled = false;
                            this.subscriptionToolStripMenuItem.Enabled = false;
                            this.ConnectDisconnectBTN.Enabled = false;
                            this.UrlCB.Enabled = false;

                            clearFields = true;
                            break;
                        }
                }

                if (clearFields)
                {
                    this.attributeListControl.AttributeList.Items.Clear();
                    // BeginUpdate and EndUpdate make the node removal a single redraw.
                    this.browseControl.BrowseTree.BeginUpdate();
                    this.browseControl.BrowseTree.Nodes.Clear();
                    this.browseControl.BrowseTree.EndUpdate();

                    this.browseControl.Session = null;
                    this.attributeListControl.Session = null;
                    // Monitored items and DDE data are cleared too, so after a disconnect no DDE
                    // item keeps pointing at the old session.
                    this.monitoredItemsControl.Clear();
                    m_DDESvr.Clear();
                }
            }
        }


        /// <summary>
        /// Handles a timer event. Checks the license status.
        /// </summary>
        private void TimerElapsed(object sender, EventArgs e)
        {
            // Runs every five seconds while enabled.
            if (m_Session != null && m_Session.ConnectionStatus == ServerConnectionStatus.LicenseExpired)
            {
                // Stopped before the message box, because a Forms timer keeps ticking during the
                // modal loop and would stack further boxes.
                m_timer.Enabled = false;
                MessageBox.Show("The demo license has expired.\nRestart the application.", "License expired", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        
        private void MainForm_Load(object sender, EventArgs e)
        {
            
        }

        private void MainForm_Closing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // The save prompt matches the one for disconnecting; unlike there, Cancel also
                // keeps the window open.
                if ( m_bConnected )
                {

                    DialogResult Result = MessageBox.Show(Resources.MESS_SAVE_DDEDATA,
                        "Information", MessageBoxButtons.YesNoCancel,
                        MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);

                    if (Result == DialogResult.Yes)
                    {
                        if (m_stClnDdeCfgFilePath.Length < 1)
                        {
                            SaveFileDialog saveFileDialog = new SaveFileDialog();
                            saveFileDialog.FileName = CLNDDE_CONFIGINFO_NAME;
                            saveFileDialog.Filter = "xml(*.xml)|*.xml|all(*.*)|*.*";
                            saveFileDialog.FilterIndex = 1;
                            saveFileDialog.Title = Resources.MESS_SELECT_SAVE_FILE;
                            saveFileDialog.RestoreDirectory = true;

                            saveFileDialog.OverwritePrompt = true;
                            saveFileDialog.CheckPathExists = true;

                            if (saveFileDialog.ShowDialog() == DialogResult.OK)
                            {
                                if (SaveDDeSettings(saveFileDialog.FileName) == false)
                                {
                                    MessageBox.Show(Resources.MESS_FAILED_EXPORT_DATA, "",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                                }
                            }
                        }
                        else
                        {
                            if(SaveDDeSettings(m_stClnDdeCfgFilePath) == false)
                            {
                                MessageBox.Show(Resources.MESS_FAILED_EXPORT_DATA, "",
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                    }
                    else if (Result == DialogResult.No)
                    {
                        //Nothing
                    }
                    else if (Result == DialogResult.Cancel)
                    {
                        // Setting Cancel stops the close, and the DDE server stays registered.
                        e.Cancel = true;
                        return;
                    }

                    Disconnect();
                }
                // Runs on every close that is not cancelled, connected or not.
                m_DDESvr.Unregister();
                m_DDESvr.Clear();
            }catch(Exception)
            {
            }            
        }
       
        /// <summary>
        /// Import goes through fnLoadData, which can also disconnect, reconnect and start the
        /// auto-connect, not just read the file.
        /// </summary>
        private void UtlityImport_OnClick(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.FileName = "ClnDdeConfigInfo.xml";
                openFileDialog.Filter = "xml(*.xml)|*.xml|all(*.*)|*.*";
                openFileDialog.FilterIndex = 1;
                openFileDialog.Title = Resources.MESS_SELECT_OPEN_FILE;
                openFileDialog.RestoreDirectory = true;

                openFileDialog.CheckFileExists = true;
                openFileDialog.CheckPathExists = true;

                if (openFileDialog.ShowDialog() == DialogResult.OK)
                {

                    // The message reflects only fnLoadData's result; a saved endpoint that cannot
                    // be found still counts as success.
                    if (fnLoadData(openFileDialog.FileName) == true)
                    {
                        MessageBox.Show(Resources.MESS_IMPORT_DATA_FINISHED, "",
                            MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {
                        MessageBox.Show(Resources.MESS_FAILED_TO_LOAD_DATA, "",
                            MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
            }catch (Exception)
            {}
        }

        /// <summary>
        /// Export writes the current DDE groups; before any connection m_Session is null, so
        /// SaveDDeSettings catches the exception and the failure box appears.
        /// </summary>
        private void UtilityExport_OnClick(object sender, EventArgs e)
        {
            try
            {
                SaveFileDialog saveFileDialog = new SaveFileDialog();
                saveFileDialog.FileName = "ClnDdeConfigInfo.xml";
                saveFileDialog.Filter = "xml(*.xml)|*.xml|all(*.*)|*.*";
                saveFileDialog.FilterIndex = 1;
                saveFileDialog.Title = Resources.MESS_SELECT_SAVE_FILE;
                saveFileDialog.RestoreDirectory = true;

                saveFileDialog.OverwritePrompt = true;
                saveFileDialog.CheckPathExists = true;

                if (saveFileDialog.ShowDialog() == DialogResult.OK)
                {

                    if (SaveDDeSettings(saveFileDialog.FileName) == true)
                    {
                        MessageBox.Show(Resources.MESS_EXPORT_DATA_HAS_COMPLETED, "",
                            MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {
                        MessageBox.Show(Resources.MESS_FAILED_EXPORT_DATA, "",
                            MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
            }catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs once after the form is first shown, so dialogs opened by fnLoadData have a visible
        /// owner.
        /// </summary>
        private void OnShown(object sender, EventArgs e)
        {
            try
            {
                if (m_stClnDdeCfgFilePath.Length > 0)
                {

                    this.Cursor = Cursors.WaitCursor;

                    // The file's folder is created first; fnLoadData then skips reading a file
                    // that does not exist but still acts on whatever the manager already holds.
                    if (CUtility.gfMakeFolder(System.IO.Path.GetDirectoryName(m_stClnDdeCfgFilePath)) == true)
                    {
                        fnLoadData(m_stClnDdeCfgFilePath);
                    }

                    this.Cursor = Cursors.Default;
                }
            }
            catch(Exception)
            {
                // Restores the cursor if loading throws, since the try path resets it only on
                // success.
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Custom accessor that allows at most one handler: a second add while one is present only
        /// writes a console line and is dropped, so repeated loads cannot stack
        /// CAutoCoonect_SetData.
        /// </summary>
        public event EventHandler SetDataEvent
        {
            add
            {
                if (this.setDataEvent == null)
                    this.setDataEvent += value;
                else
                {
                    Console.WriteLine(@"重複登録ですよ");
                }
            }
            remove
            {
                this.setDataEvent -= value;
            }
        }

        #endregion
        /// <summary>
        /// Returns false only when the XML load reports failure or something throws; a missing URI,
        /// endpoint or failed connect still returns true.
        /// </summary>
        private bool fnLoadData(string xmlPath)
        {
            try
            {
                if (System.IO.File.Exists(xmlPath) == true)
                {
                    if (m_CClnDdeConfigMgr.fnLoadXmlSetting(xmlPath) == false)
                    {
                        return false;
                    }
                }

                // An empty URI stops here, leaving the current connection untouched.
                string uri = m_CClnDdeConfigMgr.GetUri();
                if (uri.Length > 0)
                {
                    NodeTB.Text = uri;
                    string ep = m_CClnDdeConfigMgr.GetEndPoints();

                    if (ep.Length > 0)
                    {
                        //기존 연결 해제
                        if (m_bConnected == true)
                        {
                            // Any current connection is closed before rediscovering, so the saved
                            // endpoint replaces it.
                            Disconnect();
                        }
                        // Rediscovery uses the URI just put into NodeTB.
                        SetDropDown();
                        UrlCB.SelectedIndex = (-1);
                        // FindString returns the first item whose text starts with the saved
                        // endpoint text, ignoring case, or -1; with -1 the drop-down list has no
                        // text and the connect is skipped.
                        UrlCB.SelectedIndex = UrlCB.FindString(ep);

                        if (UrlCB.Text.Length > 0)
                        {
                            String stUserName = "";
                            String stPasswd = "";

                            // Credentials are asked for only when the saved setting used a user
                            // name; cancelling connects with empty strings, which means no
                            // identity.
                            if (m_CClnDdeConfigMgr.GetUseUserName() == true)
                            {
                                SetUserDialog stSetUserDialog = new SetUserDialog();
                                stSetUserDialog.StartPosition = FormStartPosition.CenterParent;

                                if (stSetUserDialog.ShowDialog(this) == DialogResult.OK)
                                {
                                    stUserName = stSetUserDialog.UserName;
                                    stPasswd = stSetUserDialog.Passwd;

                                }
                            }

                            if (Connect(stUserName, stPasswd) != (-1))
                            {
                                //저장한 정보에 따라서 DDE 정보
                                SetDataEvent += CAutoCoonect_SetData;

                                if (m_tokenSource == null)
                                {
                                    m_tokenSource = new System.Threading.CancellationTokenSource();
                                }
                                // Async void, so this returns at the task's first await and
                                // fnLoadData finishes before the DDE data is applied.
                                fnAutoConnectTask(m_tokenSource.Token);
                            }
                        }
                    }
                }

                return true;
            }
            catch (Exception excp)
            {
                if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                {
                    m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][LoadData]/[FATAL_ERR] - {0}", new object[] { excp.Message });
                }
                return false;
            }
        }

        public async void fnAutoConnectTask(System.Threading.CancellationToken cancelToken)
        {
            try
            {
                // A poll already running makes this call return at once.
                if (m_bTaskIsWorked == true)
                {
                    return;
                }
                m_bTaskIsWorked = true;

                var returnVal = await System.Threading.Tasks.Task.Run(() =>
                {
                    try
                    {

                        // Checks up to ten times, 500 ms apart, so it waits about five seconds for
                        // the Connected status before giving up.
                        for (int inIdx = 0; inIdx != 10; inIdx++)
                        {
                            if (m_bAutoConSessionF == true)
                            {
                                // Invoke blocks until AutoConStart has run on the UI thread, so
                                // the event handler sees a settled form.
                                this.Invoke(new AutoConStartHandler(AutoConStart));
                                break;
                            }
                            else
                            {
                                // Cancellation is checked only between waits, not while sleeping.
                                if (cancelToken.IsCancellationRequested)
                                {
                                    break;
                                };
                                //500ms CPU Sleep
                                System.Threading.Thread.Sleep(500);
                            }
                        }

                        // Reached both after applying the data and after timing out; if no
                        // Connected status came, CAutoCoonect_SetData stays registered and fires
                        // on the next successful poll.
                        m_bTaskIsWorked = false;
                        return "Canceled";

                    }
                    catch (Exception)
                    {
                        m_bTaskIsWorked = false;
                        return "Error";
                    }
                });
            }
            catch (Exception)
            {
                // Clears the guard if the await itself fails.
                m_bTaskIsWorked = false;
            }
        }

        private void CAutoCoonect_SetData(object sender, EventArgs e)
        {
            try
            {
                // Removes itself first, making the handler one-shot, so a later fnLoadData can
                // register it again.
                SetDataEvent -= CAutoCoonect_SetData;

                if (m_bConnected == true)
                {
                    SetDDEData();
                }

                // Cleared so later polls do not reapply the data until the next Connected status.
                m_bAutoConSessionF = false;

            }catch (Exception)
            {
            }
        }

        /// <summary>
        /// Replaces all DDE monitored items with those in the first saved DdeSetting.
        /// </summary>
        private void SetDDEData()
        {
            try
            {
                Cursor.Current = Cursors.WaitCursor;

                if (m_bConnected == true)
                {
                    // Existing DDE data and monitored items are dropped before rebuilding, so the
                    // result mirrors only the file.
                    m_DDESvr.Clear();
                    monitoredItemsControl.ClearItems();
                    // Only DdeSetting[0] is read; SaveDDeSettings writes exactly one setting.
                    if (m_CClnDdeConfigMgr.cClnDdeConfig.DdeSetting.Count > 0)
                    {
                        CDdeSetting cCDdeSetting = m_CClnDdeConfigMgr.cClnDdeConfig.DdeSetting[0];
                        

                        // Four parallel lists stay index-aligned: entry i holds one item's header,
                        // DDE id, node id and path.
                        List<string> listDdeHeader = new List<string>();
                        List<string> listDdeID = new List<string>();
                        List<NodeId> listTagNodeId = new List<NodeId>();
                        List<string> listNodeFullPath = new List<string>();

                        foreach (CDdeGroup t_CDdeGroup in cCDdeSetting.DdeGroup)
                        {
                          
                            String stDdeHeader = t_CDdeGroup.DdeHeader;
                            String stVarNodeId = t_CDdeGroup.VarNodeID;


                            foreach (CDdeData t_CDdeData in t_CDdeGroup.DdeData)
                            {
                                String stDDeId = t_CDdeData.DdeId;
                                String stTagNodeId = t_CDdeData.TagNodeID;

                                // Entries missing either a DDE id or a tag node id are skipped;
                                // e.g. a group with VarNodeID "V" and entries ("a","t1") and
                                // ("","t2") yields one item: header "V", id "a", node from "t1",
                                // path "".
                                if (stDDeId.Length > 0 && stTagNodeId.Length > 0)
                                {
                                    //DDE ID 등록 
                                    listDdeHeader.Add(stVarNodeId);
                                    NodeId stTagNodeid = NodeId.Parse(stTagNodeId);                        // 구독시 사용하는 NodeId

                                    listDdeID.Add(stDDeId);
                                    listTagNodeId.Add(stTagNodeid);
                                    listNodeFullPath.Add("");
                                }
                            }
                        }

                        // The monitored items control is called only when at least one entry
                        // survived.
                        if (listDdeHeader.Count > 0)
                        {
                            //DDE 연결 
                            monitoredItemsControl.addDDEMonitoredItems(listDdeHeader, listTagNodeId, listNodeFullPath, listDdeID);

                        }
                    }
                }
                

                Cursor.Current = Cursors.Default;
            }
            catch (Exception excp)
            {
                // Errors are written only when debug logging is enabled, otherwise they vanish
                // silently.
                Cursor.Current = Cursors.Default;
                if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                {
                    m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][SetDDEData]/[FATAL_ERR] - {0}", new object[] { excp.Message });
                }
            }
        }

        public void AutoConStart()
        {
            try
            { 
                // Raises the backing delegate directly; with no handler registered nothing
                // happens.
                if(this.setDataEvent != null)
                {
                    this.setDataEvent(this, System.EventArgs.Empty);
                } 
                
            }
            catch (Exception)
            {
                
            }            
        }

        /// <summary>
        /// Rebuilds the manager's content from the live state and writes it; returns true when no
        /// exception occurred.
        /// </summary>
        public bool SaveDDeSettings(string stXmlPath)
        {

            try
            {
                //저장 데이터 가져오기 
                m_CClnDdeConfigMgr.ClearAllDatas();

                CDdeSetting clSetData = new CDdeSetting();
                //CDdeSetting의 항목 설정

                clSetData.OpenUri = NodeTB.Text;
                // Stores the endpoint's display text, which fnLoadData later matches with
                // FindString.
                clSetData.OpenEndPoints = UrlCB.Text;
                // Records only whether a user identity was set, never the name or password;
                // reading m_Session requires that Connect has run at least once.
                if (m_Session.UserIdentity == null)
                {
                    clSetData.UseUserName = false;
                }
                else
                {
                    clSetData.UseUserName = true;
                }

                m_CClnDdeConfigMgr.cClnDdeConfig.DdeSetting.Add(clSetData);


                // Each group's DdeHeaderID and VarNodeId are stored; SetDDEData later reads
                // VarNodeID back as the item header.
                foreach (var groupEntry in m_DDESvr.CDdeGroupDatas)
                {

                    CDdeGroup cCDdeGroupData = new CDdeGroup();

                    CDdeGroupData clCDdeGroupData = groupEntry.Value;
                    cCDdeGroupData.DdeHeader = clCDdeGroupData.DdeHeaderID;
                    cCDdeGroupData.VarNodeID = clCDdeGroupData.VarNodeId;

                    foreach (var dataEntry in clCDdeGroupData.CDDEDatas)
                    {
                        CDdeData cCDdeData = new CDdeData();

                        CDDEData clCDDEData = dataEntry.Value;
                        cCDdeData.DdeId = clCDDEData.DdeID;
                        // The node id is stored as text and parsed again with NodeId.Parse on
                        // load.
                        cCDdeData.TagNodeID = clCDDEData.NodeID;
                        cCDdeGroupData.DdeData.Add(cCDdeData);
                    }

                    //리스트에 추가 
                    m_CClnDdeConfigMgr.cClnDdeConfig.DdeSetting[0].DdeGroup.Add(cCDdeGroupData);

                }


                // Any exception from writing is caught below and reported as false.
                m_CClnDdeConfigMgr.fnWriteXmlSetting(stXmlPath);

                return true;
            }
            catch (Exception excp)
            {
                if ((m_clOutPutLog.LogLevel & CDefine.MN_LOGLEVEL_DEBUG) != 0)
                {
                    m_clOutPutLog.WriteLogLine(CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][SaveDDeSettings]/[FATAL_ERR] - {0}", new object[] { excp.Message });
                }
                return false;
            }
        }
        private void OnActivated(object sender, EventArgs e)
        {
            // In silent mode the window hides each time it is activated, leaving only the tray
            // icon and its menu.
            if (Program.m_options.bOptSilent == true)
            {
                this.Hide();
            }
        }

        private void Click_TryMenu_Close(object sender, EventArgs e)
        {
            // Closes through the normal path, so MainForm_Closing still asks to save and
            // unregisters the DDE server.
            this.Close();
        }

        public void Application_UntrustedCertificate(object sender, UntrustedCertificateEventArgs e)
        {
            // Invoke rather than BeginInvoke: Accept and Persist must be set before the raiser
            // continues.
            if (this.InvokeRequired)
            {
                this.Invoke(new UntrustedCertificateEventHandler(Application_UntrustedCertificate), sender, e);
                return;
            }

            try
            {
                // SaveToTrustList starts false; the dialog may set it, and only then is Persist
                // requested.
                TrustCertificateDialogSettings settings = new TrustCertificateDialogSettings
                {
                    Application = e.Application,
                    UntrustedCertificate = e.Certificate,
                    Issuers = e.Issuers,
                    ValidationError = e.ValidationError,
                    SaveToTrustList = false
                };

                e.Accept = TrustCertificateDialog.ShowDialog(null, settings, 30000);

                if (settings.SaveToTrustList)
                {
                    e.Persist = true;
                }
            }
            catch (Exception exception)
            {
                // On failure the error is shown and Accept keeps whatever value it already had.
                ExceptionDlg.Show(this.Text, exception);
            }
        }
    }
}
