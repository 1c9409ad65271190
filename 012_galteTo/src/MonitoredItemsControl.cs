/*
 * Shows OPC UA data changes in a list and passes each value on to a DDE server as text. Node data
 * dropped on the list, or passed to the add methods, is first registered with m_DDESvr, and the
 * name it returns becomes the row's first column. The item is then created as a monitored item on
 * a single Subscription of the given Session, which is created on first use. Each monitored item
 * keeps its row in UserData and each row keeps its monitored item in Tag, so data changes find
 * their row and removal finds its item. Session and DDESvr must be set before items are added.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

using NormeTra.UaBase;
using NormeTra.UaClient;


namespace galteTo
{
    public partial class MonitoredItemsControl : UserControl
    {
        #region Private Methods
        /// <summary>
        /// Read only in the catch blocks of MonitoredItems_ItemDrag and fnMakeArrayString, so it
        /// must be assigned through cOutPutLog before those paths can log.
        /// </summary>
        private OutPutLog m_clOutPutLog;    // 로그 설정.
        /// <summary>
        /// Set for the length of a drag that starts on this list. DoDragDrop blocks until the drop
        /// ends, so a drop back onto the list happens while this is still true and
        /// MonitoredItems_DragDrop ignores it.
        /// </summary>
        bool IsItemDrag = false;

        /// <summary>
        /// Supplied from outside through the Session property and used when the subscription is
        /// first created.
        /// </summary>
        private Session m_Session;
        /// <summary>
        /// Created by the first add call and reused by every later one; it is exposed read-only.
        /// </summary>
        private Subscription m_Subscription;
        /// <summary>
        /// Every add, data change forward and removal goes through this server, keyed by the name
        /// that AddDDEData returns.
        /// </summary>
        private mnOPCDDEServer m_DDESvr = null;        // DDE Server.

        public CClnDdeConfigMgr m_CClnDdeConfigMgr;
        #endregion

        #region Events
        /// <summary>
        /// The handler gets the message text and a flag that is true on success and false on error.
        /// </summary>
        public delegate void UpdateStatusLabelEventHandler(String strMessage, bool bSuccess);
        public event UpdateStatusLabelEventHandler UpdateStatusLabel;

        /// <summary>
        /// The message is dropped when no handler is attached.
        /// </summary>
        public void OnUpdateStatusLabel(String strMessage, bool bSuccess)
        {
            if (UpdateStatusLabel != null)
            {
                UpdateStatusLabel(strMessage, bSuccess);
            }
        }
        #endregion

        #region Public 로그/설정 관련.
        public OutPutLog cOutPutLog
        {
            get
            {
                return m_clOutPutLog;
            }
            set
            {
                m_clOutPutLog = value;
            }
        } // cOutPutLog.
        #endregion

        #region Public Properties
        /// <summary>
        /// Copied into the subscription when it is created and again by UpdateSubscription.
        /// Changing them has no effect on a live subscription until UpdateSubscription runs.
        /// </summary>
        private bool m_PublishingEnabled = true;
        private double m_PublishingInterval = 1000;

        /// <summary>
        /// The Delete key is wired here rather than in InitializeComponent, so it works only after
        /// InitializeComponent has created MonitoredItemsLV.
        /// </summary>
        public MonitoredItemsControl()
        {
            InitializeComponent();
            MonitoredItemsLV.KeyDown += new KeyEventHandler(OnKeyDownEvent);
        }

        // Session.
        public Session Session
        {
            get { return m_Session; }
            set { m_Session = value; }
        }

        /// <summary>
        /// Has no setter; the subscription is only created inside the add methods and reset by
        /// Clear.
        /// </summary>
        public Subscription Subscription
        {
            get { return m_Subscription; }
        }

        // PublishingInterval.
        public double PublishingInterval
        {
            get { return m_PublishingInterval; }
            set { m_PublishingInterval = value; }
        }

        // PublishingEnabled.
        public bool PublishingEnabled
        {
            get { return m_PublishingEnabled; }
            set { m_PublishingEnabled = value; }
        }

        // 서버 핸들.
        public mnOPCDDEServer DDESvr
        {
            get { return m_DDESvr; }
            set { m_DDESvr = value; }
        }

        // Monitoring List.
        public ListView MonitoredItemsList
        {
            get { return MonitoredItemsLV; }
        }

        // UpdateSubscription.
        public void UpdateSubscription()
        {
            // Does nothing before the first item has been added, because until then there is no
            // subscription to modify.
            if (m_Subscription != null)
            {
                m_Subscription.PublishingEnabled = m_PublishingEnabled;
                m_Subscription.PublishingInterval = m_PublishingInterval;
                // Modify sends the new publishing settings to the server, after the two properties
                // have been set on the local object.
                m_Subscription.Modify();
            }
        }

        /// <summary>
        /// Empties the rows and forgets the subscription and session references. It calls neither
        /// DeleteMonitoredItems nor DelDDEData, and the next add builds a new subscription on
        /// whatever Session is set then.
        /// </summary>
        public void Clear()
        {
            MonitoredItemsList.Items.Clear();
            m_Subscription = null;
            m_Session = null;
        }

        /// <summary>
        /// Removes only the rows; the subscription and its monitored items stay in place.
        /// </summary>
        public void ClearItems()
        {
            MonitoredItemsList.Items.Clear();
        }
        #endregion

        #region DDE Item Monitoring 추가.

        // addDDEMonitoredItem.
        public void addDDEMonitoredItem(String stVarNodeID, NodeId nodeId, String stDispName)
        {
            // Any failure outside the inner try, including subscription creation, is reported as a
            // subscription-creation error.
            try
            {
                // Create a subscription.
                if (m_Subscription == null)
                {
                    // Both handlers are attached before Create, so no notification from the new
                    // subscription can arrive before they are in place.
                    m_Subscription = new Subscription(m_Session);
                    m_Subscription.PublishingEnabled = m_PublishingEnabled;
                    m_Subscription.PublishingInterval = m_PublishingInterval;
                    m_Subscription.DataChanged += new DataChangedEventHandler(Subscription_DataChanged);
                    m_Subscription.StatusChanged += new SubscriptionStatusChangedEventHandler(Subscription_StatusChanged);
                    m_Subscription.Create();
                }

                // If either id string is empty, AddDDEData is skipped, the name stays empty, and
                // the method returns before any row exists.
                string ddeSvrName = "";
                String nodeIdStr = nodeId.ToString();
                if ((stVarNodeID.Length > 0) && (nodeIdStr.Length > 0))
                {
                    ddeSvrName = m_DDESvr.AddDDEData(stVarNodeID, nodeIdStr, stDispName, "");
                }

                // An empty name from AddDDEData also ends the call. The subscription may already
                // have been created by then.
                if (ddeSvrName.Length < 1)
                {
                    return;
                }

                // Create a monitored item.
                ListViewItem listItem = new ListViewItem(ddeSvrName);
                // Three empty subitems make indexes 1 to 3 (value, timestamp, status) exist before
                // the data change handler writes to them.
                listItem.SubItems.Add(String.Empty);
                listItem.SubItems.Add(String.Empty);
                listItem.SubItems.Add(String.Empty);

                List<MonitoredItem> itemsToCreate = new List<MonitoredItem>();
                List<StatusCode> results = new List<StatusCode>();

                // A queue of one that drops the oldest entry keeps only the latest sample.
                // UserData links each notification back to this row.
                itemsToCreate.Add(new DataMonitoredItem(nodeId)
                {
                    DiscardOldest = true,
                    QueueSize = 1,
                    SamplingInterval = 1000,
                    UserData = listItem
                });

                try
                {
                    results = m_Subscription.CreateMonitoredItems(itemsToCreate);

                    // The success message is posted once CreateMonitoredItems returns, whatever
                    // status codes it gave back.
                    this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ADD_DDEITEM_SUCCEED + nodeId.ToString(), true);
                }
                catch (Exception exception)
                {
                    if (results.Count > 0)
                    {
                        listItem.SubItems[3].Text = results[0].ToString();
                    }
                    this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ERROR_WHILE_ADDITEM + exception.Message, false);
                }

                // The row is tagged and added even when creation threw, so it can still be removed
                // later through the menu or the Delete key.
                listItem.Tag = itemsToCreate[0];

                MonitoredItemsLV.Items.Add(listItem);

                // Width -1 sizes the column to its widest entry, and 15 pixels of padding are then
                // added. Width -2 sizes the last column to its header or to the remaining space.
                MonitoredItemsLV.Columns[0].Width = -1;
                MonitoredItemsLV.Columns[0].Width += 15;
                MonitoredItemsLV.Columns[3].Width = -2;
                MonitoredItemsLV.Columns[1].Width = 100;
                MonitoredItemsLV.Columns[2].Width = 150;
            }
            catch (Exception exception)
            {
                this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ERROR_WHILE_CREATESUBSCRIPTION + exception.Message, false);
            }
        } // addDDEMonitoredItem..

        // addDDEMonitoredItems.
        public void addDDEMonitoredItems(List<String> stVarNodeIdList, List<NodeId> stNodeIDList, List<String> stDispNameList, List<string> stDdeIdList = null)
        {
            // Works in two passes over the parallel lists, which are indexed together. The first
            // pass registers every entry with the DDE server. The second creates one monitored
            // item and one row for each accepted entry. stDdeIdList is optional; when it is null,
            // an empty DDE id is passed.
            try
            {
                // Create a subscription.
                if (m_Subscription == null)
                {
                    m_Subscription = new Subscription(m_Session);
                    m_Subscription.PublishingEnabled = m_PublishingEnabled;
                    m_Subscription.PublishingInterval = m_PublishingInterval;
                    m_Subscription.DataChanged += new DataChangedEventHandler(Subscription_DataChanged);
                    m_Subscription.StatusChanged += new SubscriptionStatusChangedEventHandler(Subscription_StatusChanged);
                    m_Subscription.Create();
                }

                // add ListViewItem's List size
                int addListItemCnt = stVarNodeIdList.Count;

                // Only accepted entries are kept, with each node id at the same index as its name.
                // With three inputs where the second is rejected, both lists hold two entries, and
                // rows are built for the first and third inputs.
                List<string> ddeSvrNameList = new List<string>();
                List<NodeId> stSelNodeIDList = new List<NodeId>();

                for (int idxChk = 0; idxChk < addListItemCnt; idxChk++)
                {
                    string stVarNodeID = stVarNodeIdList[idxChk];
                    NodeId nodeId = stNodeIDList[idxChk];
                    String nodeIdStr = nodeId.ToString();
                    String stDispName = stDispNameList[idxChk];
                    String stDdeId = "";

                    if (null != stDdeIdList)
                        stDdeId = stDdeIdList[idxChk];

                    // Unlike the single-item method, this call has no check for empty ids; an
                    // entry is dropped only when the returned name is empty.
                    string ddeSvrName = m_DDESvr.AddDDEData(stVarNodeID, nodeIdStr, stDispName, stDdeId);
                    if (ddeSvrName.Length > 0)
                    {
                        ddeSvrNameList.Add(ddeSvrName);
                        stSelNodeIDList.Add(nodeId);
                    }
                }

                // Create a monitored item.
                ListViewItem[] ListItems = new ListViewItem[ddeSvrNameList.Count]; ;
                // Each item gets its own CreateMonitoredItems call, so a failing item marks only
                // its own row, and the loop goes on with the rest.
                for (int idxMon = 0; idxMon < ddeSvrNameList.Count; idxMon++)
                {
                    string ddeSvrName = ddeSvrNameList[idxMon];
                    NodeId nodeId = stSelNodeIDList[idxMon];
                    //
                    ListViewItem listItem = new ListViewItem(ddeSvrName);
                    listItem.SubItems.Add(String.Empty);
                    listItem.SubItems.Add(String.Empty);
                    listItem.SubItems.Add(String.Empty);

                    List<MonitoredItem> itemsToCreate = new List<MonitoredItem>();
                    List<StatusCode> results = new List<StatusCode>();

                    itemsToCreate.Add(new DataMonitoredItem(nodeId)
                    {
                        DiscardOldest = true,
                        QueueSize = 1,
                        SamplingInterval = 1000,
                        UserData = listItem
                    });

                    try
                    {
                        results = m_Subscription.CreateMonitoredItems(itemsToCreate);
                        // A bad status from the server goes into the status column, but the row is
                        // still added.
                        if (StatusCode.IsBad(results[0]))
                        {
                            listItem.SubItems[3].Text = results[0].ToString();
                        }
                    }
                    catch (Exception exception)
                    {
                        if (results.Count > 0)
                        {
                            listItem.SubItems[3].Text = results[0].ToString();
                        }
                        this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ERROR_WHILE_ADDITEM + exception.Message, false);
                    }

                    listItem.Tag = itemsToCreate[0];

                    ListItems[idxMon] = listItem;
                }

                // All rows are added in one call, once the loop has built every item.
                MonitoredItemsLV.Items.AddRange(ListItems);

                MonitoredItemsLV.Columns[0].Width = -1;
                MonitoredItemsLV.Columns[0].Width += 15;
                MonitoredItemsLV.Columns[3].Width = -2;
                MonitoredItemsLV.Columns[1].Width = 100;
                MonitoredItemsLV.Columns[2].Width = 150;
            }
            catch (Exception exception)
            {
                this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ERROR_WHILE_CREATESUBSCRIPTION + exception.Message, false);
            }
        } // addDDEMonitoredItems.
        #endregion

        #region Drag Event Handler.
        /// <summary>
        /// The dragged data must be a string of at least three space-separated fields: var node id,
        /// node id text and display name. Fields after the third are ignored, so a display name
        /// cannot contain spaces. For "A B C", "A" is the var node id, "B" is parsed as a NodeId,
        /// and "C" is the name.
        /// </summary>
        private void MonitoredItems_DragDrop(System.Object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Ignores drops that began as a row drag on this same list; see IsItemDrag.
            if (IsItemDrag == true)
            {
                return;
            }

            string[] valueList = ((string)e.Data.GetData(typeof(string))).Split(new char[] { ' ' });

            if (valueList.Length < 3)
            {
                return;
            }

            String varNodeID = valueList[0];

            NodeId nodeId = NodeId.Parse(valueList[1]);
            String stDispName = valueList[2];

            addDDEMonitoredItem(varNodeID, nodeId, stDispName);
        }

        #endregion

        #region DataChanged Event Handler
        /// <summary>
        /// Notifications can arrive on a thread other than the UI thread. BeginInvoke posts the
        /// same call to the UI thread without waiting, and this call then returns.
        /// </summary>
        private void Subscription_DataChanged(Subscription subscription, DataChangedEventArgs e)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new DataChangedEventHandler(Subscription_DataChanged), subscription, e);
                return;
            }

            foreach (DataChange dataChange in e.DataChanges)
            {
                // Items created without a row in UserData are skipped.
                ListViewItem listItem = dataChange.MonitoredItem.UserData as ListViewItem;

                if (listItem == null)
                {
                    continue;
                }

                if (StatusCode.IsGood(dataChange.Value.StatusCode))
                {
                    // If the value is an array with at least one element and is not null, it is
                    // turned into newline-separated text for DDE. Otherwise the value's ToString
                    // is used.
                    int inArrayLength = dataChange.Value.WrappedValue.ArrayLength;
                    object objValue = dataChange.Value.WrappedValue.Value;

                    String strMakeArrayString = "";
                    if ((inArrayLength > 0) && (objValue != null))
                    {
                        strMakeArrayString = fnMakeArrayString(objValue, (int)dataChange.Value.WrappedValue.DataType);
                    }
                    else
                    {
                        strMakeArrayString = dataChange.Value.WrappedValue.ToString();
                    }

                    // The grid shows WrappedValue.ToString, while the DDE server gets the
                    // strMakeArrayString text built above.
                    listItem.SubItems[1].Text = dataChange.Value.WrappedValue.ToString();
                    listItem.SubItems[2].Text = dataChange.Value.SourceTimestamp.ToLocalTime().ToString();
                    listItem.SubItems[2].BackColor = Color.White;
                    listItem.SubItems[3].Text = "";     // 오류 메시지.

                    // The row text is the name AddDDEData returned, so it picks the matching DDE
                    // entry.
                    m_DDESvr.fnChgData2Advise(listItem.Text, inArrayLength, strMakeArrayString);
                }
                else
                {
                    // On a bad status the value is cleared, the timestamp cell turns red and the
                    // status message is shown. The DDE server gets an empty string along with the
                    // array length.
                    listItem.SubItems[1].Text = "";
                    listItem.SubItems[2].Text = dataChange.Value.SourceTimestamp.ToLocalTime().ToString();
                    listItem.SubItems[2].BackColor = Color.Red;
                    listItem.SubItems[3].Text = dataChange.Value.StatusCode.Message;     // 오류 메시지.

                    int inArrayLength = dataChange.Value.WrappedValue.ArrayLength;
                    m_DDESvr.fnChgData2Advise(listItem.Text, inArrayLength, "");
                }
            }
        }
        #endregion

        #region StatusCode Changed Event Handler
        /// <summary>
        /// Only moves the call onto the UI thread; nothing else is done with the status change.
        /// </summary>
        private void Subscription_StatusChanged(Subscription subscription, SubscriptionStatusChangedEventArgs e)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new SubscriptionStatusChangedEventHandler(Subscription_StatusChanged), subscription, e);
                return;
            }
        }
        #endregion

        #region Monitoring DragOver Event Handler.
        /// <summary>
        /// Every drag over the list is accepted as a copy; MonitoredItems_DragDrop decides what to
        /// keep.
        /// </summary>
        private void MonitoredItems_DragOver(System.Object sender, System.Windows.Forms.DragEventArgs e)
        {
            e.Effect = DragDropEffects.Copy;
        }
        #endregion

        #region Monitoring 관련 메뉴 Event Handler.

        //  모니터링 샘플링 주기.
        private void MonitoringMenu_SamplingInterval_Click(System.Object sender, System.EventArgs e)
        {
            // Sets a fixed interval of 1000 on every selected row that holds a monitored item,
            // sends all of them in one ModifyMonitoredItems call, and shows any bad result in the
            // status column.
            try
            {
                if (m_Subscription.Session == null || MonitoredItemsLV.SelectedItems.Count == 0)
                {
                    return;
                }

                double inInterval = 1000;

                // 선택되어진 Item List.
                List<MonitoredItem> itemsToModify = new List<MonitoredItem>();

                for (int i = 0; i < MonitoredItemsLV.SelectedItems.Count; i++)
                {
                    MonitoredItem monitoredItem = MonitoredItemsLV.SelectedItems[i].Tag as MonitoredItem;

                    if (monitoredItem != null)
                    {
                        monitoredItem.SamplingInterval = (int)inInterval;

                        itemsToModify.Add(monitoredItem);
                    }
                }

                List<StatusCode> results = new List<StatusCode>();
                results = m_Subscription.ModifyMonitoredItems(itemsToModify);

                // Results are matched to SelectedItems by position. They line up only when every
                // selected row carries a MonitoredItem in Tag.
                for (int i = 0; i < results.Count; i++)
                {
                    // Results.
                    MonitoredItemsLV.SelectedItems[i].SubItems[3].Text = String.Empty;

                    if (StatusCode.IsBad(results[i]))
                    {
                        MonitoredItemsLV.SelectedItems[i].SubItems[3].Text = results[i].ToString();
                    }
                }

                this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_SET_SMP_INTERVAL_SUCCEED, true);
            }
            catch (Exception exception)
            {
                this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ERROR_WHILE_SETSMPINTERVAL + exception.Message, false);
            }
        }

        // 선택된 DDE 항목을 Monitoring List에서 삭제.
        private void MonitoringMenu_RemoveItems_Click(System.Object sender, System.EventArgs e)
        {
            // The monitored items are deleted on the server first. Only after that are the rows
            // and DDE entries removed, so if DeleteMonitoredItems throws, nothing is removed
            // locally.
            try
            {
                if (m_Subscription.Session == null || MonitoredItemsLV.SelectedItems.Count == 0)
                {
                    return;
                }

                // The wait cursor is reset on both the success path and the error path.
                Cursor.Current = Cursors.WaitCursor;

                // 선택되어진 DDE Item Node : OpcDa 통신에서는 VarNodeID 구string.
                List<MonitoredItem> itemsToRemove = new List<MonitoredItem>();
                List<ListViewItem> ddeSVrItemsToRemove = new List<ListViewItem>();

                List<StatusCode> results = new List<StatusCode>();


                // 선택된 NodeID.
                foreach (ListViewItem item in MonitoredItemsLV.SelectedItems)
                {
                    MonitoredItem monitoredItem = item.Tag as MonitoredItem;

                    if (monitoredItem != null)
                    {
                        itemsToRemove.Add(monitoredItem);
                        ddeSVrItemsToRemove.Add(item);
                    }
                }

                m_Subscription.DeleteMonitoredItems(itemsToRemove);

                foreach (ListViewItem item in ddeSVrItemsToRemove)
                {
                    MonitoredItemsLV.Items.Remove(item);
                    // The DDE entry is found by the row text, which is still readable after the
                    // row has left the list.
                    m_DDESvr.DelDDEData(item.Text);
                }

                // Width -2 refits these columns after the removal.
                MonitoredItemsLV.Columns[0].Width = -2;
                MonitoredItemsLV.Columns[2].Width = -2;
                MonitoredItemsLV.Columns[3].Width = -2;

                this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_REMOVE_DDEITEMS_SUCCEED, true);

                Cursor.Current = Cursors.Default;
            }
            catch (Exception exception)
            {
                this.OnUpdateStatusLabel(galteTo.Properties.Resources.MESS_ERROR_WHILE_REMOVEDDEITEM + exception.Message, false);
                Cursor.Current = Cursors.Default;
            }
        }

        #endregion

        #region KeyDown Event Handler.

        /// <summary>
        /// Passes null for both arguments; the remove handler reads neither of them.
        /// </summary>
        private void OnKeyDownEvent(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete)
            {
                MonitoringMenu_RemoveItems_Click(null, null);
            }
        }

        #endregion

        #region Excel Clipboard String.
        /// <summary>
        /// Builds an HTML fragment with a single table cell. Its x:fmla attribute holds the DDE
        /// formula, and "N/A" is the visible text. It is used when the item has an array length of
        /// one or less.
        /// </summary>
        private string fnMakeExcelOneTag(string strDDEString)
        {
            string stExcelRange = @"<html xmlns:x=""urn:schemas-microsoft-com:office:excel""" + "\n" +
                @"xmlns=""http://www.w3.org/TR/REC-html40"">" + "\n" +
                @"<body>" + "\n" +
                @"<table>" + "\n" +
                "\n" +
                @"<tr><td x:fmla=""" + strDDEString + @""">N/A</td></tr>" + "\n" +
                @"</table></body>" + "\n";

            return stExcelRange;
        }

        /// <summary>
        /// Same as the single-cell fragment, but the cell spans an array range of the given length.
        /// With inArrayLength 5 the range is "A1:A5" with rowspan 5.
        /// </summary>
        private string fnMakeExcelArrayTag(string strDDEString, int inArrayLength)
        {
            string stExcelRange = @"<html xmlns:x=""urn:schemas-microsoft-com:office:excel""" + "\n" +
                @"xmlns=""http://www.w3.org/TR/REC-html40"">" + "\n" +
                @"<body>" + "\n" +
                @"<table>" + "\n" +
                "\n" +
                @"<tr><td x:arrayrange=""A1:A"+ inArrayLength.ToString() + @""" rowspan=""" + inArrayLength.ToString() + @""" colspan=""1"" x:fmla=""" + strDDEString + @""">N/A</td></tr>" + "\n" +
                @"</table></body>" + "\n";

            return stExcelRange;
        }

        #endregion

        #region Item Drag Event func.
        /// <summary>
        /// Builds a DDE link formula for the dragged row and starts a copy drag with it as an HTML
        /// fragment. IsItemDrag is cleared after DoDragDrop returns, or in the catch block.
        /// </summary>
        private void MonitoredItems_ItemDrag(object sender, ItemDragEventArgs e)
        {
            IsItemDrag = true;

            try
            {
                string str_DdeName = ((ListViewItem)e.Item).Text;
                if (str_DdeName.Length > 0)
                {
                    string stServiceName = mnOPCDDEServer.SERVICE_NAME;
                    string stTopicName = mnOPCDDEServer.TOPIC_TAGVALUE;

                    // For the row "Tag1" this gives ="SERVICE|TOPIC!'Tag1'" with the SERVICE_NAME
                    // and TOPIC_TAGVALUE constants in place of SERVICE and TOPIC, and without the
                    // outer quotes.
                    string stDDEString = "=" + stServiceName + "|" + stTopicName + "!'" + str_DdeName + "'";

                    string stSendData = "";

                    // A length above 1 gives the array fragment; 0 or 1 gives the single-cell
                    // fragment.
                    int inArrayLength = m_DDESvr.GetDataArrayLength(str_DdeName);

                    if (inArrayLength > 1)
                    {
                        stSendData = fnMakeExcelArrayTag(stDDEString, inArrayLength);
                    }
                    else
                    {
                        stSendData = fnMakeExcelOneTag(stDDEString);
                    }

                    if (stSendData.Length > 0)
                    {
                        MonitoredItemsLV.DoDragDrop(stSendData, DragDropEffects.Copy);
                    }
                }

                IsItemDrag = false;
            }
            catch (Exception ex)
            {
                IsItemDrag = false;

                // The error is written only when the debug bit is set in the log level.
                if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) != 0)
                {
                    m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][MonitoredItems_ItemDrag] - {0}", ex.Message);
                }
            }
        }

        /// <summary>
        /// Casts objValue to the array type chosen by inDataType and joins the elements with "\n".
        /// Booleans become "1" or "0", and strings lose any trailing NUL characters. For Int16 {1,
        /// -2, 3} the result is "1\n-2\n3". A code with no case, such as Guid, gives an empty
        /// string. A failed cast is logged and also gives an empty string.
        /// </summary>
        private String fnMakeArrayString(Object objValue, int inDataType)
        {
            try
            {
                String stValue = "";
                switch (inDataType)
                {
                    case (int)enSvrDataType.Boolean:
                        {
                            Boolean[] values = (Boolean[])objValue;
                            // The null check in the loop condition turns a null array into an
                            // empty result rather than an exception.
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += (values[i] == true) ? "1" : "0";
                            }
                            break;
                        }
                    case (int)enSvrDataType.SByte:
                        {
                            SByte[] values = (SByte[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.Byte:
                        {
                            Byte[] values = (Byte[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.Int16:
                        {
                            Int16[] values = (Int16[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.UInt16:
                        {
                            UInt16[] values = (UInt16[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.Int32:
                        {
                            Int32[] values = (Int32[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.UInt32:
                        {
                            UInt32[] values = (UInt32[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.DateTime:
                        {
                            DateTime[] values = (DateTime[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.Int64:
                        {
                            Int64[] values = (Int64[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.UInt64:
                        {
                            UInt64[] values = (UInt64[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.Float:
                        {
                            Single[] values = (Single[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.Double:
                        {
                            Double[] values = (Double[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    case (int)enSvrDataType.String:
                        {
                            String[] values = (String[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString().TrimEnd('\0');
                            }
                            break;
                        }
                    // A ByteString is handled like Byte, with each byte written as a decimal
                    // number on its own line.
                    case (int)enSvrDataType.ByteString:
                        {
                            Byte[] values = (Byte[])objValue;
                            for (int i = 0; values != null && i < values.Length; i++)
                            {
                                if (i != 0) stValue += "\n";
                                stValue += values[i].ToString();
                            }
                            break;
                        }
                    default:
                        break;
                }

                return stValue;
            }
            catch (Exception ex)
            {
                if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) != 0)
                {
                    m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][fnMakeArrayString] - {0}", ex.Message);
                }

                return "";
            }
        }

        /// <summary>
        /// Matched against the integer value of WrappedValue.DataType in fnMakeArrayString.
        /// </summary>
        public enum enSvrDataType
        {
            Boolean = 1,
            SByte = 2,
            Byte = 3,
            Int16 = 4,
            UInt16 = 5,
            Int32 = 6,
            UInt32 = 7,
            Int64 = 8,
            UInt64 = 9,
            Float = 10,
            Double = 11,
            String = 12,
            DateTime = 13,
            Guid = 14,
            ByteString = 15
        };

        #endregion Item Drag Event func.
    }
}
