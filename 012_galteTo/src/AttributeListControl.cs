/*
 * Shows one browse-tree node's attributes as name/value rows in a two-column list. ReadAttributes
 * clears the list, takes the ReferenceDescription stored in the tree node's Tag, and builds one
 * request that holds every attribute id from NodeId to UserExecutable. Results are matched to
 * requests by position. Session must be set before any call, or nothing is read.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace galteTo
{
    /// <summary>
    /// The attributes of the node selected in the browse tree, read from the server in one call. Attributes the node
    /// does not have (BadAttributeIdInvalid) are left out; a failed read is reported through UpdateStatusLabel.
    /// </summary>
    public class AttributeListControl : UserControl
    {
        public delegate void UpdateStatusLabelEventHandler(String strMessage, bool bSuccess);
        public event UpdateStatusLabelEventHandler UpdateStatusLabel;

        private ListView m_attributeList;

        public AttributeListControl()
        {
            m_attributeList = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            m_attributeList.Columns.Add("Attribute", 140);
            m_attributeList.Columns.Add("Value", 220);
            Controls.Add(m_attributeList);
        }

        public Session Session { get; set; }

        public ListView AttributeList
        {
            get { return m_attributeList; }
        }

        public void ReadAttributes(TreeNode node)
        {
            // Clearing comes before the checks, so a null node, a node without a
            // ReferenceDescription, or a missing session leaves the list empty rather than still
            // showing the previous node.
            m_attributeList.Items.Clear();

            ReferenceDescription reference = (node != null) ? node.Tag as ReferenceDescription : null;

            if (Session == null || reference == null)
            {
                return;
            }

            try
            {
                List<ReadValueId> nodesToRead = new List<ReadValueId>();

                // Attribute ids are consecutive numbers, so this loop asks for every attribute in
                // the range, whatever the node class.
                for (uint attributeId = Attributes.NodeId; attributeId <= Attributes.UserExecutable; attributeId++)
                {
                    nodesToRead.Add(new ReadValueId { NodeId = (NodeId)reference.NodeId, AttributeId = attributeId });
                }

                List<DataValue> results = Session.Read(nodesToRead);

                for (int ii = 0; ii < results.Count; ii++)
                {
                    // Index ii works for both lists because the results come back in the same
                    // order as nodesToRead.
                    if (results[ii].StatusCode.Code == StatusCodes.BadAttributeIdInvalid)
                    {
                        continue;
                    }

                    ListViewItem item = new ListViewItem(Attributes.GetDisplayText(nodesToRead[ii].AttributeId));
                    // A good status shows the value's text. Any other status shows the status code
                    // in its place, so a denied or failed attribute still gets a row.
                    item.SubItems.Add(StatusCode.IsGood(results[ii].StatusCode) ? results[ii].WrappedValue.ToString() : results[ii].StatusCode.ToString());
                    m_attributeList.Items.Add(item);
                }
            }
            catch (Exception exception)
            {
                // With no subscriber, the exception is swallowed and the list simply stays empty
                // or partial.
                if (UpdateStatusLabel != null)
                {
                    UpdateStatusLabel(exception.Message, false);
                }
            }
        }
    }
}
