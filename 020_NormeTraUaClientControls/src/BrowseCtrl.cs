/*
 * Shows a server's address space as a tree that grows on demand. Each node gets one empty
 * placeholder child, and expanding the node replaces the placeholder with the results of an
 * asynchronous browse. Reset builds the root when the session is connected. ChangeSession swaps
 * sessions and subscribes to connection status, so the tree is rebuilt on reconnect.
 * BrowseTV_BeforeExpand starts browses, and OnBrowseComplete finishes them on the UI thread,
 * paging through continuation points with an optional user filter. Selections are saved as
 * reference chains by GetSelectedHierarchy, and SelectNode walks a chain back down, using m_data
 * to resume after an expansion's browse finishes.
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
    /// Displays the address space of a server as a tree.
    /// </summary>
    public partial class BrowseCtrl : System.Windows.Forms.UserControl, ISessionControl
    {
        #region Private Fields

        /// <summary>
        /// Its ConnectionStatusUpdate event stays subscribed for as long as it is the current
        /// session.
        /// </summary>
        private Session m_session;
        /// <summary>
        /// The caller's requested root, stored even when null so a rebuild on reconnect repeats the
        /// same request; null falls back to ObjectsFolder inside Reset.
        /// </summary>
        private NodeId m_rootId;
        /// <summary>
        /// Reference type followed by every browse; Reset replaces null with
        /// HierarchicalReferences.
        /// </summary>
        private NodeId m_referenceTypeId;
        /// <summary>
        /// Set once the user chooses to fetch every remaining page, so later pages of that
        /// expansion skip the dialog; cleared at each expansion.
        /// </summary>
        private bool m_browseAll;
        /// <summary>
        /// Text filter from FilterBrowseDlg, applied to each reference's text without regard to
        /// case; cleared at each expansion.
        /// </summary>
        private string m_filter;
        /// <summary>
        /// The handler is kept so the same delegate instance can be removed from the old session.
        /// </summary>
        private ServerConnectionStatusUpdateEventHandler m_StatusUpdate;
        /// <summary>
        /// A SelectNode walk waiting for a node's browse to finish; Reset clears it.
        /// </summary>
        private SelectNodeAsyncData m_data;
        /// <summary>
        /// Chain of the last selection, from the selected node upward, which Reset uses to restore
        /// the selection.
        /// </summary>
        private List<ReferenceDescription> m_selectionContext;

        #endregion

        #region Public Methods
        /// <summary>
        /// Initializes the control.
        /// </summary>
        public BrowseCtrl()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets the selected node id.
        /// </summary>
        /// <value>The selecte node id.</value>
        public NodeId SelectedNodeId
        {
            get
            {
                // Returns null when nothing is selected.
                if (BrowseTV.SelectedNode == null)
                {
                    return null;
                }

                ReferenceDescription reference = (ReferenceDescription)BrowseTV.SelectedNode.Tag;

                if (NodeId.IsNull(reference.NodeId) || reference.NodeId.IsAbsolute && m_session == null)
                {
                    return null;
                }

                // Converts the expanded id using the current session's namespace URIs.
                return reference.NodeId.ToNodeId(m_session.NamespaceUris);
            }
        }
        #endregion

        #region Public Events
        /// <summary>
        /// Raised when a node is selected.
        /// </summary>
        public event NodeSelectedEventHandler NodeSelected;
        #endregion

        #region ISessionControl Members
        /// <summary>
        /// Changes the current session
        /// </summary>
        /// <param name="session">The session.</param>
        public void ChangeSession(Session session)
        {
            // Passing the current session again keeps the tree and the subscription as they are.
            if (Object.ReferenceEquals(session, m_session))
            {
                return;
            }

            if (m_session != null)
            {
                // Unsubscribing means status changes on the old session no longer rebuild this
                // tree.
                m_session.ConnectionStatusUpdate -= m_StatusUpdate;
                m_session = null;
            }

            BrowseTV.Nodes.Clear();
            m_session = session;
            // The old selection path is dropped, so the new tree falls back to selecting its root.
            m_selectionContext = null;

            if (m_session != null)
            {
                // One handler instance is created and reused for every later session.
                if (m_StatusUpdate == null)
                {
                    m_StatusUpdate = new ServerConnectionStatusUpdateEventHandler(Session_ConnectionStatusUpdate);
                }

                // The tree is built now only if the session is connected; otherwise a later
                // Connected status triggers Reset.
                if (m_session.ConnectionStatus == ServerConnectionStatus.Connected)
                {
                    Reset(m_rootId, m_referenceTypeId);
                }

                m_session.ConnectionStatusUpdate += m_StatusUpdate;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Resets the control.
        /// </summary>
        public void Reset(
            NodeId rootId,
            NodeId referenceTypeId)
        {
            BrowseTV.Nodes.Clear();
            m_data = null;
            m_rootId = rootId;
            // The requested ids are stored before the connection check, so a reconnect can rebuild
            // with them.
            m_referenceTypeId = referenceTypeId;

            // Without a connected session the tree stays empty, and the stored ids wait for the
            // Connected event.
            if (m_session == null || m_session.ConnectionStatus != ServerConnectionStatus.Connected)
            {
                return;
            }

            if (NodeId.IsNull(rootId))
            {
                // Only the local copy is replaced; m_rootId keeps the caller's value, including
                // null.
                rootId = ObjectIds.ObjectsFolder;
            }

            if (NodeId.IsNull(referenceTypeId))
            {
                // Unlike the root, the default reference type is written to the field, so every
                // later browse uses it.
                m_referenceTypeId = ReferenceTypeIds.HierarchicalReferences;
            }

            // The root was not reached through a browse, so its reference is assembled from the
            // BrowseName, DisplayName and NodeClass attributes in the session cache.
            ReferenceDescription rootReference = new ReferenceDescription()
            {
                NodeId = rootId,
                BrowseName = m_session.Cache.GetAttribute<QualifiedName>(rootId, Attributes.BrowseName),
                DisplayName = m_session.Cache.GetAttribute<LocalizedText>(rootId, Attributes.DisplayName),
                NodeClass = m_session.Cache.GetAttribute<NodeClass>(rootId, Attributes.NodeClass),
            };

            TreeNode root = new TreeNode(rootReference.ToString());
            // The empty placeholder makes the node expandable; BeforeExpand recognises an
            // unbrowsed node by a single child with empty text.
            root.Nodes.Add(new TreeNode());
            root.Tag = rootReference;
            BrowseTV.Nodes.Add(root);

            // Tries to restore the saved selection; if that fails, the public SelectNode falls
            // back to the root.
            SelectNode(m_selectionContext);
        }

        /// <summary>
        /// Selects the node in the tree.
        /// </summary>
        public void SelectNode(IList<ReferenceDescription> references)
        {
            bool success = false;

            // Chains are stored leaf first, so the walk starts at the last entry, the topmost
            // node, and matches it against the tree's top level.
            if (references != null && SelectNode(references, references.Count - 1, BrowseTV.Nodes))
            {
                success = true;
            }

            if (!success && BrowseTV.Nodes.Count > 0)
            {
                // If the path cannot be matched, the root is selected and expanded, which starts
                // its first browse.
                BrowseTV.SelectedNode = BrowseTV.Nodes[0];
                BrowseTV.SelectedNode.Expand();
            }
        }

        /// <summary>
        /// Selects the node in the tree.
        /// </summary>
        private bool SelectNode(IList<ReferenceDescription> references, int index, TreeNodeCollection nodes)
        {
            // Returns false for an index past the end of the chain or for a level with no nodes.
            if (references.Count <= index || nodes.Count == 0)
            {
                return false;
            }

            for (int ii = 0; ii < nodes.Count; ii++)
            {
                TreeNode node = nodes[ii];
                ReferenceDescription reference = (ReferenceDescription)node.Tag;

                // Matches by NodeId alone; the first child with that id wins.
                if (reference.NodeId == references[index].NodeId)
                {
                    // Each matched level is selected on the way down, which raises AfterSelect and
                    // replaces m_selectionContext. The list being walked is a different object and
                    // is not changed.
                    BrowseTV.SelectedNode = node;

                    // all done when  leaf is reached.
                    if (index == 0)
                    {
                        // Example: for a chain [C, B, A], index 2 matches A at the top, index 1
                        // matches B among A's children, and index 0 matches C here and ends the
                        // walk.
                        return true;
                    }

                    // need to expand node if does not contain any children.
                    if (node.Nodes.Count == 1 && node.Nodes[0].Text.Length == 0)
                    {
                        // The node's children are not fetched yet, so the rest of the path is
                        // parked in m_data. Expand then starts a browse, and its completion
                        // resumes the walk at index-1 under this node.
                        m_data = new SelectNodeAsyncData()
                        {
                            References = references,
                            Index = index-1,
                            Node = node
                        };

                        node.Expand();
                        return true;
                    }
                    
                    // continue recursively.
                    SelectNode(references, index-1, node.Nodes);
                    // Returns true once this level matched, even if deeper levels fail, so the
                    // caller does not fall back to the root.
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Gets a hierarchy of references that identity the selected node.
        /// </summary>
        public ReferenceDescriptionCollection GetSelectedHierarchy(bool stopAtType)
        {
            // The chain is built leaf first, from the selected node up through its parents.
            ReferenceDescriptionCollection hierarchy = new ReferenceDescriptionCollection();

            // A node must be selected; otherwise reading its Tag throws.
            TreeNode BrowsePath = BrowseTV.SelectedNode;
            ReferenceDescription Browsereference = (ReferenceDescription)BrowsePath.Tag;
            hierarchy.Add(Browsereference);

            BrowsePath = BrowsePath.Parent;
            bool foundType = false;

            while (BrowsePath != null)
            {
                // check for a valid reference.
                if (!Browsereference.IsForward || !m_session.Cache.IsTypeOf(Browsereference.ReferenceTypeId, ReferenceTypeIds.HierarchicalReferences))
                {
                    break;
                }

                // add type reference.
                Browsereference = (ReferenceDescription)BrowsePath.Tag;
                hierarchy.Add(Browsereference);

                // all done if stopping at type.
                if ((Browsereference.NodeClass & (NodeClass.Object | NodeClass.Variable | NodeClass.Method)) == 0)
                {
                    foundType = true;

                    if (stopAtType)
                    {
                        break;
                    }
                }

                // next level.
                BrowsePath = BrowsePath.Parent;
            }

            // only want the actual node if there is no type node to read.
            if (stopAtType && !foundType && hierarchy.Count > 1)
            {
                // When types were wanted but none was found, only the selected node is kept.
                // Example: a variable under two objects first gives three entries, which are
                // trimmed to one.
                hierarchy.RemoveRange(1, hierarchy.Count - 1);
            }

            return hierarchy;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Called when the connection status of the session changes.
        /// </summary>
        private void Session_ConnectionStatusUpdate(Session sender, ServerConnectionStatusUpdateEventArgs e)
        {
            // Status events may arrive on another thread, so the handler marshals to the UI thread
            // before touching the tree.
            if (this.InvokeRequired)
            {
                BeginInvoke(new ServerConnectionStatusUpdateEventHandler(Session_ConnectionStatusUpdate), new object[] { sender, e });
                return;
            }

            try
            {
                // Only a change to Connected rebuilds the tree, using the stored root, the stored
                // reference type and the saved selection.
                if (e.Status == ServerConnectionStatus.Connected)
                {
                    // update tree.
                    Reset(m_rootId, m_referenceTypeId);
                }
            }
            catch (Exception exception)
            {
                // Errors are shown only for the current session and only while the control is
                // visible.
                if (ReferenceEquals(sender, m_session) && this.Visible)
                {
                    ExceptionDlg.Show(this.Text, exception);
                }
            }
        }
        #endregion

        /// <summary>
        /// Called when the mouse is pressed down on the tree view.
        /// </summary>
        private void BrowseTV_MouseDown(object sender, MouseEventArgs e)
        {
            TreeNode node = BrowseTV.GetNodeAt(e.Location);

            if (node != null)
            {
                // Pressing any mouse button selects the node under the pointer, so the context
                // menu commands, which use SelectedNode, act on the clicked node.
                BrowseTV.SelectedNode = node;
            }
        }

        /// <summary>
        /// Expands the node in the tree.
        /// </summary>
        private void BrowseTV_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            try
            {
                // check if the children have been initialized already.
                if (e.Node.Nodes.Count != 1 || !String.IsNullOrEmpty(e.Node.Nodes[0].Text))
                {
                    // A node that was already browsed expands without a new request; only a single
                    // child with empty text marks an unbrowsed node.
                    return;
                }

                ReferenceDescription reference = (ReferenceDescription)e.Node.Tag;

                // clear the placeholder node.
                e.Node.Nodes.Clear();

                // fetch the children.
                BrowseContext BrowseContext = new BrowseContext();
                // Forward browse along m_referenceTypeId and its subtypes, with the node class
                // mask set to Unspecified and all result fields, at most 50 references per page;
                // further pages come through continuation points.
                BrowseContext.BrowseDirection = BrowseDirection.Forward;
                BrowseContext.ReferenceTypeId = m_referenceTypeId;
                BrowseContext.IncludeSubtypes = true;
                BrowseContext.NodeClassMask = (uint)NodeClass.Unspecified;
                BrowseContext.ResultMask = (uint)BrowseResultMask.All;
                BrowseContext.MaxReferencesToReturn = 50;
                // Each expansion starts with no filter and without browse-all, so the filter
                // dialog can appear again for this node.
                m_browseAll = false;
                m_filter = null;

                // The state names the issuing session, so the callback can detect a session
                // change, and the tree node that receives the children.
                AsyncState state = new AsyncState()
                {
                    Session = m_session,
                    ParentNode = e.Node
                };

                // This first page and every later page of this expansion complete in
                // OnBrowseComplete with the same state.
                state.Session.BeginBrowse(
                    (NodeId)reference.NodeId,
                    BrowseContext,
                    OnBrowseComplete,
                    state);
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(null, ex);
            }
        }

        /// <summary>
        /// Called when an asynchronous browse completes.
        /// </summary>
        private void OnBrowseComplete(IAsyncResult result)
        {
            if (this.InvokeRequired)
            {
                // Tree nodes may only be changed on the UI thread, so the callback re-queues
                // itself there.
                BeginInvoke(new AsyncCallback(OnBrowseComplete), new object[] { result });
                return;
            }

            AsyncState state = (AsyncState)result.AsyncState;

            try
            {
                byte[] continuationPoint = null;

                // get the results.
                List<ReferenceDescription> references = state.Session.EndBrowse(result, out continuationPoint);
                
                // Pages from a replaced session are dropped, with no further browse calls.
                if (!ReferenceEquals(state.Session, m_session))
                {
                    return;
                }

                // ask the user to filter the results.
                bool? output = null;

                if (m_browseAll)
                {
                    // Once browse-all is set, later pages are processed without asking the user.
                    output = true;
                }
                else if (!ByteString.IsNull(continuationPoint))
                {
                    // The dialog appears only while more pages remain, and it may change m_filter
                    // through the ref argument.
                    FilterBrowseDlg dlg = new FilterBrowseDlg();
                    output = dlg.ShowDialog(ref m_filter);

                    // True sets browse-all; false continues one page at a time with the dialog
                    // shown again; null stops the browse.
                    if (output != null && output == true)
                    {
                        m_browseAll = true;
                    }
                }

                // process results.
                foreach (ReferenceDescription reference in references)
                {
                    // apply filter.
                    if (!String.IsNullOrEmpty(m_filter))
                    {
                        // Both texts are upper-cased, so the substring match ignores case.
                        if (!reference.ToString().ToUpperInvariant().Contains(m_filter.ToUpperInvariant()))
                        {
                            continue;
                        }
                    }

                    // don't add duplicates.
                    bool exists = false;

                    // A reference whose NodeId already appears under this parent is skipped, so a
                    // target reached through two references, or repeated on a later page, is
                    // listed once.
                    foreach (TreeNode child in state.ParentNode.Nodes)
                    {
                        ReferenceDescription current = (ReferenceDescription)child.Tag;

                        if (current.NodeId == reference.NodeId)
                        {
                            exists = true;
                            break;
                        }
                    }

                    if (exists)
                    {
                        continue;
                    }

                    TreeNode node = new TreeNode(reference.ToString());
                    // Each new child gets its own placeholder, so it can be browsed when expanded.
                    node.Nodes.Add(new TreeNode());
                    node.Tag = reference;
                    state.ParentNode.Nodes.Add(node);
                    node.EnsureVisible();
                }

                // handle any remaning results.
                if (!ByteString.IsNull(continuationPoint))
                {
                    // cancel operation if user does not want to continue.
                    if (output == null)
                    {
                        // A null answer releases the continuation point on the server instead of
                        // fetching more; that call also completes through this method with the
                        // same state.
                        state.Session.BeginReleaseBrowseContinuationPoint(continuationPoint, OnBrowseComplete, state);
                        return;
                    }

                    // continue browsing.
                    state.Session.BeginBrowseNext(continuationPoint, OnBrowseComplete, state);
                    // More pages follow, so the pending selection is not resumed until the last
                    // page arrives.
                    return;
                }

                // select node that user requested.
                if (m_data != null && ReferenceEquals(m_data.Node, state.ParentNode))
                {
                    // A pending SelectNode walk resumes only after the last page for the node it
                    // was waiting on. m_data is cleared first because the walk may park itself
                    // again one level deeper.
                    SelectNodeAsyncData data = m_data;
                    m_data = null;
                    SelectNode(data.References, data.Index, data.Node.Nodes);
                }
            }
            catch (Exception e)
            {
                if (ReferenceEquals(state.Session, m_session) && this.Visible)
                {
                    // Errors are shown only for the current session and only while the control is
                    // visible.
                    ExceptionDlg.Show(null, e);
                }
            }
        }

        /// <summary>
        /// Tracks state of async operation.
        /// </summary>
        private class AsyncState
        {
            /// <summary>
            /// Gets or sets the session.
            /// </summary>
            /// <value>The session.</value>
            public Session Session { get; set; }

            /// <summary>
            /// Gets or sets the parent node.
            /// </summary>
            /// <value>The parent node.</value>
            public TreeNode ParentNode { get; set; }
        }

        /// <summary>
        /// Tracks a node selection that waits for a browse to complete.
        /// </summary>
        private class SelectNodeAsyncData
        {
            /// <summary>
            /// Gets or sets the references that identify the node.
            /// </summary>
            /// <value>The references.</value>
            public IList<ReferenceDescription> References { get; set; }

            /// <summary>
            /// Gets or sets the index of the next reference to select.
            /// </summary>
            /// <value>The index.</value>
            public int Index { get; set; }

            /// <summary>
            /// Gets or sets the tree node being expanded.
            /// </summary>
            /// <value>The node.</value>
            public TreeNode Node { get; set; }
        }

        /// <summary>
        /// Called when a drag operation begins.
        /// </summary>
        private void BrowseTV_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                // With stopAtType set, the payload is the chain up to the nearest type node, or
                // the selected node alone when there is none.
                ReferenceDescriptionCollection hierarchy = GetSelectedHierarchy(true);

                if (hierarchy.Count > 0)
                {
                    StringBuilder builder = new StringBuilder();

                    // Disposing the writer flushes the serialized XML into the builder before its
                    // text is used.
                    using (XmlWriter writer = XmlWriter.Create(builder))
                    {
                        DataContractSerializer serializer = new DataContractSerializer(typeof(ReferenceDescriptionCollection));
                        serializer.WriteObject(writer, hierarchy);
                    }

                    // The XML text of the reference chain is the drag payload, offered for copy
                    // only.
                    BrowseTV.DoDragDrop(builder.ToString(), DragDropEffects.Copy);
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
        private void Browse_ReadMI_Click(object sender, EventArgs e)
        {
            try
            {
                if (BrowseTV.SelectedNode == null)
                {
                    return;
                }

                ReferenceDescription reference = (ReferenceDescription)BrowseTV.SelectedNode.Tag;

                if (NodeId.IsNull(reference.NodeId) || reference.NodeId.IsAbsolute && m_session == null)
                {
                    return;
                }

                string title = null;

                if (BrowseTV.SelectedNode != null)
                {
                    ReferenceDescription parent = (ReferenceDescription)BrowseTV.SelectedNode.Tag;
                    // The dialog title is the selected node's display text from the session cache.
                    title = m_session.Cache.GetDisplayText(parent.NodeId);
                }

                EditComplexValueDlg dlg = new EditComplexValueDlg();

                // The dialog shows the ReferenceDescription itself, not a value read from the
                // server.
                dlg.ShowDialog(null, reference, title, true);
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(null, ex);
            }
        }

        /// <summary>
        /// Called when the user selects the Refresh command.
        /// </summary>
        private void Browse_RefreshMI_Click(object sender, EventArgs e)
        {
            try
            {
                if (BrowseTV.SelectedNode == null)
                {
                    return;
                }

                // clear the node.
                BrowseTV.SelectedNode.Collapse();
                // Removing the children and restoring one placeholder makes the next expansion
                // browse the node again.
                BrowseTV.SelectedNode.Nodes.Clear();
                BrowseTV.SelectedNode.Nodes.Add(new TreeNode());
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(null, ex);
            }
        }

        /// <summary>
        /// Called when a node is selected.
        /// </summary>
        private void BrowseTV_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (BrowseTV.SelectedNode == null)
                {
                    return;
                }

                // Saves the full chain, without stopping at types, so Reset can restore this
                // selection after a reconnect.
                m_selectionContext = GetSelectedHierarchy(false);
                
                ReferenceDescription reference = (ReferenceDescription)BrowseTV.SelectedNode.Tag;

                // Raised for every selection, including those made by SelectNode while it walks a
                // saved path.
                if (NodeSelected != null)
                {
                    NodeSelected(this, new NodeSelectedEventArgs(reference));
                }
            }
            catch (Exception ex)
            {
                ExceptionDlg.Show(null, ex);
            }
        }
    }
}
