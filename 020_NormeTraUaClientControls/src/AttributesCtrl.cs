/*
 * Shows every attribute of one node in a list view, using one asynchronous read and filling the
 * rows when the reply arrives. DisplayNode builds the request, records it in m_state and starts
 * the read. OnReadAttributesComplete moves back to the UI thread, drops replies that no longer
 * match m_session or m_state, and adds one row per kept attribute. Each row's Tag is its
 * ReadValueId, with the read DataValue in UserData; the drag handler serializes these and the Read
 * command opens the value in a dialog. ChangeSession must supply a session first, because with a
 * null session DisplayNode only records the node id.
 */
using System;
using System.IO;
using System.Text;
using System.Runtime;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Xml;
using System.Runtime.Serialization;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Displays the attributes of a node.
    /// </summary>
    public partial class AttributesCtrl : System.Windows.Forms.UserControl, ISessionControl
    {
        #region Private Fields
        /// <summary>
        /// Null until ChangeSession supplies a session; while null, DisplayNode records the node
        /// but issues no read.
        /// </summary>
        private Session m_session;
        /// <summary>
        /// Null whenever the list shows no node: after a session change, or for a null or absolute
        /// id.
        /// </summary>
        private NodeId m_nodeId;
        /// <summary>
        /// State of the latest read started. Results of any earlier read are dropped.
        /// </summary>
        private AsyncState m_state;
        #endregion

        #region Public Methods
        /// <summary>
        /// Initializes the control.
        /// </summary>
        public AttributesCtrl()
        {
            InitializeComponent();
        }
        #endregion

        #region ISessionControl Members
        /// <summary>
        /// Changes the current session
        /// </summary>
        /// <param name="session">The session.</param>
        public void ChangeSession(Session session)
        {
            // Passing the current session again keeps the rows and node id as they are.
            if (Object.ReferenceEquals(session, m_session))
            {
                return;
            }

            // Rows from the old session are cleared and the node forgotten, so the caller must
            // call DisplayNode again. A reply still pending from the old session is dropped later,
            // because its state names the old session.
            AttributesLV.Items.Clear();
            m_session = session;
            m_nodeId = null;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Displays the selected Node.
        /// </summary>
        /// <param name="nodeId">The node id.</param>
        public void DisplayNode(ExpandedNodeId nodeId)
        {
            try
            {
                AttributesLV.Items.Clear();
                // Clearing m_state before any early return makes a reply still pending from an
                // earlier call fail the identity check in OnReadAttributesComplete.
                m_state = null;

                // An id that is null or reports IsAbsolute is not shown; only a non-absolute id is
                // cast to NodeId below.
                if (NodeId.IsNull(nodeId) || nodeId.IsAbsolute)
                {
                    m_nodeId = null;
                    return;
                }

                m_nodeId = (NodeId)nodeId;
                
                // The node id is kept even without a session, so nothing is read until one is set
                // and DisplayNode runs again.
                if (m_session == null)
                {
                    return;
                }

                ReadValueIdCollection nodesToRead = new ReadValueIdCollection();

                // Adds one ReadValueId per attribute id from Attributes.NodeId through 27
                // inclusive, all for the same node. Result ii therefore answers request ii.
                for (uint ii = Attributes.NodeId; ii <= 27; ii++)
                {
                    nodesToRead.Add(
                        new ReadValueId()
                        {
                            NodeId = m_nodeId,
                            AttributeId = ii
                        });
                }
            
                // The identity of this state object is what marks this read as the latest; the
                // callback compares it with m_state.
                m_state = new AsyncState()
                {
                    Session = m_session,
                    NodesToRead = nodesToRead
                };

                // The results come back to OnReadAttributesComplete with this state as the async
                // state, possibly on a worker thread.
                m_session.BeginRead(
                    nodesToRead,
                    0,
                    OnReadAttributesComplete,
                    m_state);
            }
            catch (Exception e)
            {
                ExceptionDlg.Show(null, e);
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Called when the asynchronous read of the attributes completes.
        /// </summary>
        private void OnReadAttributesComplete(IAsyncResult result)
        {
            // List view items may only be touched on the UI thread, so the callback re-queues
            // itself there through BeginInvoke and returns.
            if (this.InvokeRequired)
            {
                BeginInvoke(new AsyncCallback(OnReadAttributesComplete), new object[] { result });
                return;
            }

            // The state is taken from the result rather than from m_state, so it still names the
            // session and request that produced this reply.
            AsyncState state = (AsyncState)result.AsyncState;

            try
            {
                // read results.
                List<DataValue> values = state.Session.EndRead(result);
                
                // The session changed or another read started while the read was pending, so these
                // results belong to a node no longer shown.
                if (!ReferenceEquals(state.Session, m_session) || !ReferenceEquals(state, m_state))
                {
                    return;
                }
               
                // The loop walks the request, so values must hold at least NodesToRead.Count
                // entries, with value ii answering request ii.
                for (int ii = 0; ii < state.NodesToRead.Count; ii++)
                {
                    // A result with exactly this status code gets no row, so such attributes are
                    // left out of the list.
                    if (values[ii].StatusCode == 0x80350000)
                    {
                        continue;
                    }

                    // The first column is the attribute's display name, looked up from its id.
                    ListViewItem item = new ListViewItem(Attributes.GetDisplayText(state.NodesToRead[ii].AttributeId));

                    item.SubItems.Add(Attributes.GetTypeInfo(state.NodesToRead[ii].AttributeId).ToString());
               
                    // A good result shows its value, and any other result shows its status code,
                    // so failed attributes still appear with a reason.
                    if (StatusCode.IsGood(values[ii].StatusCode))
                    {
                        item.SubItems.Add(values[ii].WrappedValue.ToString());
                    }
                    else
                    {
                        item.SubItems.Add(values[ii].StatusCode.ToString());
                    }

                    // The DataValue is stored on the request entry, and that entry becomes the row
                    // Tag. The Read command and the drag handler both read it back from there.
                    state.NodesToRead[ii].UserData = values[ii];
                    item.Tag = state.NodesToRead[ii];

                    AttributesLV.Items.Add(item);
                }

                foreach (ColumnHeader column in AttributesLV.Columns)
                {
                    // A width of -2 is the WinForms value that sizes a column to its heading.
                    column.Width = -2;
                }
            }
            catch (Exception e)
            {
                // A failure is reported only if the read used the current session; failures from a
                // replaced session are dropped silently.
                if (ReferenceEquals(state.Session, m_session))
                {
                    ExceptionDlg.Show(null, e);
                }
            }
        }

        /// <summary>
        /// The state of an async operation.
        /// </summary>
        private class AsyncState
        {
            /// <summary>
            /// Gets or sets the session.
            /// </summary>
            /// <value>The session.</value>
            public Session Session { get; set; }

            /// <summary>
            /// Gets or sets the nodes to read.
            /// </summary>
            /// <value>The nodes to read.</value>
            public ReadValueIdCollection NodesToRead { get; set; }
        }
        #endregion

        /// <summary>
        /// Called when a drag operation begins.
        /// </summary>
        private void AttributesLV_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                // Collects the ReadValueId tags of all selected rows, each still carrying its
                // DataValue in UserData.
                ReadValueIdCollection nodesToRead = new ReadValueIdCollection();

                foreach (ListViewItem item in AttributesLV.SelectedItems)
                {
                    nodesToRead.Add((ReadValueId)item.Tag);
                }

                // When no row is selected, no drag starts.
                if (nodesToRead.Count > 0)
                {
                    StringBuilder builder = new StringBuilder();

                    // Disposing the XmlWriter at the end of the using block flushes the XML into
                    // the builder before its text is taken.
                    using (XmlWriter writer = XmlWriter.Create(builder))
                    {
                        DataContractSerializer serializer = new DataContractSerializer(typeof(ReadValueIdCollection));
                        serializer.WriteObject(writer, nodesToRead);
                    }

                    // The XML text is the drag payload, offered for copy only.
                    AttributesLV.DoDragDrop(builder.ToString(), DragDropEffects.Copy);
                }
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(null, ex);
            }
        }

        /// <summary>
        /// Called when the user selects the Read command.
        /// </summary>
        private void Attributes_ReadMI_Click(object sender, EventArgs e)
        {
            try
            {
                // Runs only when exactly one row is selected; a double-click on the list also
                // comes here.
                if (AttributesLV.SelectedItems.Count != 1)
                {
                    return;
                }

                ReadValueId itemToRead = (ReadValueId)AttributesLV.SelectedItems[0].Tag;

                // The title uses the node's display text from the session cache.
                string title = "Attribute for " + m_session.Cache.GetDisplayText(itemToRead.NodeId);

                // This is the DataValue stored when the row was filled; the server is not read
                // again.
                DataValue value = (DataValue)itemToRead.UserData;

                EditComplexValueDlg dlg = new EditComplexValueDlg();


                // Shows the stored value under the attribute's display name, so it reflects the
                // last time the list was filled.
                dlg.ShowDialog(Attributes.GetDisplayText(itemToRead.AttributeId), value.Value, title, true);
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(null, ex);
            }
        }
    }
}
