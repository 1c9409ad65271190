// Stand-in for the GUI assembly of the missing NormeTra UA SDK: the small button beside a text box that
// stands for a chosen node (the text box shows the node id and keeps it in its Tag). Its owner handles
// Click and browses. Compiled into 020's NormeTra.UaClient.Controls assembly.
using System;
using System.Windows.Forms;
using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    public class SelectNodeCtrl : UserControl
    {
        private NodeId m_selectedNode;

        public SelectNodeCtrl()
        {
            Button button = new Button { Text = "...", Dock = DockStyle.Fill };
            button.Click += (sender, e) => OnClick(e);
            Controls.Add(button);
        }

        /// <summary>
        /// The control that shows the selected node.
        /// </summary>
        public Control NodeControl { get; set; }

        public NodeId RootId { get; set; }

        public NodeId ReferenceTypeId { get; set; }

        public NodeId View { get; set; }

        public ReferenceDescription SelectedReference { get; set; }

        /// <summary>
        /// The selected node: the node the NodeControl holds when there is one.
        /// </summary>
        public NodeId SelectedNode
        {
            get { return (NodeControl != null) ? NodeControl.Tag as NodeId : m_selectedNode; }

            set
            {
                m_selectedNode = value;

                if (NodeControl != null)
                {
                    NodeControl.Text = (value != null) ? value.ToString() : String.Empty;
                    NodeControl.Tag = value;
                }
            }
        }
    }
}
