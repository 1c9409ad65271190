// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the dialogs around 020's BrowseCtrl (choose a
// node of the address space; ask how to go on with a large browse result). Compiled into 020's assembly.
using System.Collections.Generic;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaBase.Windows;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Lets the user choose a node below a root node.
    /// </summary>
    public class BrowseDlg : DialogForm, ISessionControl
    {
        private readonly BrowseCtrl m_browseCtrl;

        public BrowseDlg() : base("Browse", 400, 500)
        {
            m_browseCtrl = SetContent(new BrowseCtrl());
            AddButton("Cancel", DialogResult.Cancel);
            AddButton("OK", DialogResult.OK);
        }

        public void ChangeSession(Session session)
        {
            m_browseCtrl.ChangeSession(session);
        }

        /// <summary>
        /// Shows the tree without waiting (nodes can be dragged from it).
        /// </summary>
        public void Show(Session session, NodeId rootId, NodeId referenceTypeId)
        {
            Browse(session, rootId, referenceTypeId);
            Show();
        }

        /// <summary>
        /// Returns the chosen node, or null when cancelled.
        /// </summary>
        public NodeId ShowDialog(Session session, NodeId rootId, NodeId referenceTypeId)
        {
            Browse(session, rootId, referenceTypeId);
            return (ShowDialog() == DialogResult.OK) ? m_browseCtrl.SelectedNodeId : null;
        }

        /// <summary>
        /// Returns the chosen node and its parents up to the nearest type (leaf first), or null when cancelled.
        /// </summary>
        public List<ReferenceDescription> ShowDialog(Session session, NodeId rootId, NodeId referenceTypeId, string caption)
        {
            if (caption != null)
            {
                Text = caption;
            }

            Browse(session, rootId, referenceTypeId);

            if (ShowDialog() != DialogResult.OK || m_browseCtrl.SelectedNodeId == null)
            {
                return null;
            }

            return new List<ReferenceDescription>(m_browseCtrl.GetSelectedHierarchy(true));
        }

        private void Browse(Session session, NodeId rootId, NodeId referenceTypeId)
        {
            m_browseCtrl.ChangeSession(session);
            m_browseCtrl.Reset(rootId, referenceTypeId);
        }
    }

    /// <summary>
    /// Asked when a browse returns more references than fit one page: fetch all, the next page, or stop;
    /// the filter keeps the references whose text contains it.
    /// </summary>
    public class FilterBrowseDlg : DialogForm
    {
        private readonly TextBox m_filterTB;

        public FilterBrowseDlg() : base("More References", 360, 70)
        {
            SetContent(new Label { Text = "The node has more references. Filter:" });
            m_filterTB = new TextBox { Dock = DockStyle.Bottom };
            Controls.Add(m_filterTB);
            m_filterTB.BringToFront();
            AddButton("Stop", DialogResult.Cancel);
            AddButton("Next Page", DialogResult.No);
            AcceptButton = AddButton("Fetch All", DialogResult.Yes);
        }

        /// <summary>
        /// True: fetch all; false: fetch the next page; null: stop.
        /// </summary>
        public bool? ShowDialog(ref string filter)
        {
            m_filterTB.Text = filter;
            DialogResult result = ShowDialog();
            filter = m_filterTB.Text;

            switch (result)
            {
                case DialogResult.Yes: return true;
                case DialogResult.No: return false;
                default: return null;
            }
        }
    }
}
