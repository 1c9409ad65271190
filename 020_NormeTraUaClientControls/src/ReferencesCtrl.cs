/*
 * Lists every reference of one node, browsing through the current session in both directions over
 * all reference types. ChangeSession swaps the session and empties the list. DisplayNode starts a
 * browse tagged with a fresh BrowseState. The completion callback adds rows only while both the
 * session and that state are still current. It follows continuation points with BrowseNext using
 * the same state, so each batch appends to the list. Each row keeps its ReferenceDescription in
 * Tag, which the drag handler serializes to XML and the Read item opens in a dialog.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.IO;
using System.Xml;
using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Displays the references for a node.
    /// </summary>
    public partial class ReferencesCtrl : UserControl, ISessionControl
    {
        #region Public Methods
        /// <summary>
        /// Intializes the control.
        /// </summary>
        public ReferencesCtrl()
        {
            InitializeComponent();
        }
        #endregion

        #region ISessionControl Members
        /// <summary>
        /// Changes the session associated with the control.
        /// </summary>
        /// <param name="session">The session.</param>
        public void ChangeSession(Session session)
        {
            // Passing the session already in use does nothing, so the rows are kept.
            if (Object.ReferenceEquals(session, m_session))
            {
                return;
            }

            ReferencesLV.Items.Clear();
            m_session = session;
            // The node is forgotten, so nothing is shown until DisplayNode is called again.
            m_nodeId = null;
        }
        #endregion

        #region Control Event Handlers
        /// <summary>
        /// Displays the references of the node.
        /// </summary>
        public void DisplayNode(ExpandedNodeId nodeId)
        {
            try
            {
                ReferencesLV.Items.Clear();
                // Clearing the token first makes any browse still running for the previous node
                // stale, and its results are then discarded.
                m_browseState = null;

                // Null or absolute ids clear the node and stop without browsing.
                if (NodeId.IsNull(nodeId) || nodeId.IsAbsolute)
                {
                    m_nodeId = null;
                    return;
                }

                m_nodeId = (NodeId)nodeId;

                // Without a session the node id is kept, but nothing is browsed.
                if (m_session == null)
                {
                    return;
                }

                // construct browse context.
                BrowseContext browseContext = new BrowseContext();

                // References with subtypes in both directions covers every reference. In OPC UA a
                // NodeClassMask of 0 means no class filter, and a MaxReferencesToReturn of 0 means
                // no limit set by the client.
                browseContext.BrowseDirection = BrowseDirection.Both;
                browseContext.ReferenceTypeId = ReferenceTypeIds.References;
                browseContext.IncludeSubtypes = true;
                browseContext.NodeClassMask = 0;
                browseContext.ResultMask = (uint)BrowseResultMask.All;
                browseContext.MaxReferencesToReturn = 0;

                // The issuing session travels in the async state, so completion uses it even if
                // m_session has changed.
                m_browseState = new BrowseState();
                m_browseState.Session = m_session;
                m_session.BeginBrowse(m_nodeId, browseContext, OnBrowseReferencesComplete, m_browseState);
            }
            catch (Exception e)
            {
                ExceptionDlg.Show(null, e);
            }
        }

        /// <summary>
        /// Called when a Browse request completes.
        /// </summary>
        private void OnBrowseReferencesComplete(IAsyncResult result)
        {
            // Completions may arrive off the UI thread, so this re-posts itself with the same
            // result.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new AsyncCallback(OnBrowseReferencesComplete), result);
                return;
            }

            BrowseState state = (BrowseState)result.AsyncState;
            Session session = state.Session;

            try
            {
                byte[] continuationPoint = null;
                // EndBrowse runs before the staleness check, so the operation is completed even
                // when its results are thrown away.
                List<ReferenceDescription> references = session.EndBrowse(result, out continuationPoint);

                // Results are dropped if the session has changed or if a newer DisplayNode has
                // replaced the token.
                if (!object.ReferenceEquals(session, m_session) || !object.ReferenceEquals(state, m_browseState))
                {
                    return;
                }

                foreach (ReferenceDescription reference in references)
                {
                    ListViewItem item = new ListViewItem(m_session.Cache.GetDisplayText(reference.ReferenceTypeId));
                    item.SubItems.Add(reference.IsForward.ToString());
                    item.SubItems.Add(reference.ToString());
                    item.SubItems.Add(reference.NodeClass.ToString());
                    item.SubItems.Add(m_session.Cache.GetDisplayText(reference.TypeDefinition));
                    item.Tag = reference;

                    ReferencesLV.Items.Add(item);
                }

                foreach (ColumnHeader header in ReferencesLV.Columns)
                {
                    // A width of -2 sizes each column to fit its header and contents.
                    header.Width = -2;
                }

                // fetch the next batch of references.
                if (!ByteString.IsNull(continuationPoint))
                {
                    // Passing the same state lets each following batch pass the staleness check
                    // and append to the rows already shown.
                    session.BeginBrowseNext(continuationPoint, OnBrowseReferencesComplete, state);
                }
            }
            catch (Exception e)
            {
                // Errors from a session that has since been replaced are ignored without a dialog.
                if (object.ReferenceEquals(session, m_session))
                {
                    ExceptionDlg.Show(null, e);
                }
            }
        }
        #endregion

        #region Control Event Handlers
        /// <summary>
        /// Initiates a drag operation.
        /// </summary>
        private void ReferencesLV_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                ReferenceDescriptionCollection references = new ReferenceDescriptionCollection();

                foreach (ListViewItem item in ReferencesLV.SelectedItems)
                {
                    references.Add((ReferenceDescription)item.Tag);
                }

                if (references.Count > 0)
                {
                    StringBuilder buffer = new StringBuilder();

                    using (XmlWriter writer = XmlWriter.Create(buffer))
                    {
                        // The writer is disposed at the end of the using block, which flushes all
                        // XML into buffer before it is read.
                        new DataContractSerializer(typeof(ReferenceDescriptionCollection)).WriteObject(writer, references);
                    }

                    // The drag data is the XML text of every selected reference, offered as a
                    // copy.
                    this.ReferencesLV.DoDragDrop(buffer.ToString(), DragDropEffects.Copy);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(null, exception);
            }
        }

        /// <summary>
        /// Opens a dialog to display the selected reference.
        /// </summary>
        private void References_ReadMI_Click(object sender, EventArgs e)
        {
            try
            {
                // Also runs on double-click. It acts only when exactly one row is selected.
                if (ReferencesLV.SelectedItems.Count != 1)
                {
                    return;
                }

                ReferenceDescription reference = (ReferenceDescription)ReferencesLV.SelectedItems[0].Tag;

                // References whose target is null or absolute are ignored.
                if (NodeId.IsNull(reference.NodeId) || reference.NodeId.IsAbsolute)
                {
                    return;
                }

                // The title names the node whose references are listed, not the reference target.
                string title = "Reference from " + m_session.Cache.GetDisplayText(m_nodeId);

                EditComplexValueDlg dialog = new EditComplexValueDlg();
                dialog.ShowDialog(null, reference, title, true);
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(null, exception);
            }
        }
        #endregion

        #region Private Members
        private Session m_session;
        private NodeId m_nodeId;
        private BrowseState m_browseState;

        /// <summary>
        /// A new instance is created for each DisplayNode call. It serves as the identity of one
        /// browse chain and also carries the session that issued it.
        /// </summary>
        private class BrowseState
        {
            public Session Session;
        }
        #endregion
    }
}
