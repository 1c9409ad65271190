using System;
using System.Collections.Generic;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace galteTo
{
    /// <summary>
    /// The address space of the connected server as a tree, starting at the Objects folder. Children are browsed when
    /// a node is first expanded (every time with RebrowseOnNodeExpande). Selecting a node raises SelectionChanged;
    /// double-clicking a variable raises NodeActivated and dragging one hands the same text to the monitored items:
    /// "varNodeId nodeId name", where varNodeId is the node the variable belongs to (its parent in the tree).
    /// </summary>
    public class BrowseControl : UserControl
    {
        public delegate void SelectionChangedEventHandler(TreeNode node);
        public delegate void NodeActivatedEventHandler(String activatedNode);

        public event SelectionChangedEventHandler SelectionChanged;
        public event NodeActivatedEventHandler NodeActivated;

        private TreeView m_browseTree;

        public BrowseControl()
        {
            m_browseTree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
            m_browseTree.BeforeExpand += BrowseTree_BeforeExpand;
            m_browseTree.AfterSelect += BrowseTree_AfterSelect;
            m_browseTree.NodeMouseDoubleClick += BrowseTree_NodeMouseDoubleClick;
            m_browseTree.ItemDrag += BrowseTree_ItemDrag;
            Controls.Add(m_browseTree);
        }

        public Session Session { get; set; }

        public TreeView BrowseTree
        {
            get { return m_browseTree; }
        }

        public bool RebrowseOnNodeExpande { get; set; }

        public MonitoredItemsControl monitoredItemsControl { get; set; }

        public mnOPCDDEServer DDESvr { get; set; }

        /// <summary>
        /// Fills the children of a node; null starts again at the Objects folder.
        /// </summary>
        public void Browse(TreeNode node)
        {
            if (Session == null)
            {
                return;
            }

            NodeId nodeId = (node == null) ? ObjectIds.ObjectsFolder : NodeOf(node);
            TreeNodeCollection nodes = (node == null) ? m_browseTree.Nodes : node.Nodes;

            m_browseTree.BeginUpdate();

            try
            {
                nodes.Clear();

                byte[] continuationPoint;
                List<ReferenceDescription> references = Session.Browse(nodeId, new BrowseContext(), new RequestSettings(), out continuationPoint);

                while (continuationPoint != null)
                {
                    references.AddRange(Session.BrowseNext(new RequestSettings(), ref continuationPoint));
                }

                foreach (ReferenceDescription reference in references)
                {
                    TreeNode child = new TreeNode(reference.DisplayName.Text);
                    child.Tag = reference;

                    // a placeholder child makes every node expandable until it is browsed.
                    child.Nodes.Add(new TreeNode());
                    nodes.Add(child);
                }
            }
            finally
            {
                m_browseTree.EndUpdate();
            }
        }

        private static NodeId NodeOf(TreeNode node)
        {
            ReferenceDescription reference = (node != null) ? node.Tag as ReferenceDescription : null;
            return (reference != null) ? (NodeId)reference.NodeId : ObjectIds.ObjectsFolder;
        }

        /// <summary>
        /// The text NodeActivated and drag and drop hand on for a variable, or null for other nodes.
        /// </summary>
        private static String ActivationText(TreeNode node)
        {
            ReferenceDescription reference = node.Tag as ReferenceDescription;

            if (reference == null || reference.NodeClass != NodeClass.Variable)
            {
                return null;
            }

            return NodeOf(node.Parent) + " " + NodeOf(node) + " " + reference.DisplayName.Text;
        }

        private void BrowseTree_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            bool placeholder = e.Node.Nodes.Count == 1 && e.Node.Nodes[0].Tag == null;

            if (!placeholder && !RebrowseOnNodeExpande)
            {
                return;
            }

            try
            {
                Browse(e.Node);
            }
            catch (Exception exception)
            {
                // the node shows the failure as its only child.
                e.Node.Nodes.Clear();
                e.Node.Nodes.Add(new TreeNode(exception.Message) { Tag = exception });
            }
        }

        private void BrowseTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (SelectionChanged != null)
            {
                SelectionChanged(e.Node);
            }
        }

        private void BrowseTree_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            String text = ActivationText(e.Node);

            if (text != null && NodeActivated != null)
            {
                NodeActivated(text);
            }
        }

        private void BrowseTree_ItemDrag(object sender, ItemDragEventArgs e)
        {
            String text = ActivationText((TreeNode)e.Item);

            if (text != null)
            {
                m_browseTree.DoDragDrop(text, DragDropEffects.Copy);
            }
        }
    }
}
