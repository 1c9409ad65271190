/*
 * Edits an event filter made of select clauses, which choose the fields returned with each event,
 * and where clauses, which choose which events are returned. ShowDialog(filter) fills two list
 * views with one row per clause, keeping each operand or element in the row's Tag. On OK it builds
 * a new ItemEventFilter from those Tags in list order; on Cancel it returns null. Rows are added
 * from a browse dialog or by dropping serialized references, and edited in sub-dialogs. The
 * session from ChangeSession is used for display text and handed to every sub-dialog.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Drawing;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace NormeTra.UaClient.Controls
{
    #region EventFilterDlg Class
    /// <summary>
    /// A dialog for modifying the parameters for a MonitoredEvent object.
    /// </summary>
    public partial class EventFilterDlg : System.Windows.Forms.Form, ISessionControl
    {
        #region Private Fields
        /// <summary>
        /// Null until ChangeSession is called; while null, type ids are shown with NodeId.ToString
        /// and the sub-dialogs receive null.
        /// </summary>
        private Session m_session = null;
        /// <summary>
        /// The modeless browse dialog opened by BrowseBTN_Click. It is reused while it stays open
        /// and cleared by Browse_FormClosing, so only one is tracked at a time.
        /// </summary>
        private BrowseDlg m_dialog;
        #endregion

        #region Public Methods
        /// <summary>
        /// Initializes the control.
        /// </summary>
        public EventFilterDlg()
        {
            InitializeComponent();
            Icon = GuiUtils.GetDefaultIcon();
            // Lets Escape close the dialog with DialogResult.Cancel, the same as the Cancel
            // button.
            CancelButton = CancelBTN;
        }

        /// <seealso cref="ISessionControl.ChangeSession"/>
        public void ChangeSession(Session session)
        {
            m_session = session;
        }

        /// <summary>
        /// Shows the dialog.
        /// </summary>
        public ItemEventFilter ShowDialog(ItemEventFilter filter)
        {
            // Rejects a null filter before any rows are added.
            if (filter == null)
            {
                throw new ArgumentNullException("filter");
            }

            // update the dialog.
            for (int ii = 0; ii < filter.SelectClauses.Count; ii++)
            {
                // The position becomes the row label, so the rows read "[0]", "[1]" and so on.
                AddSelectClause(ii, filter.SelectClauses[ii]);
            }
            
            foreach (ColumnHeader column in SelectClauseLV.Columns)
            {
                // Runs after the rows are filled; in WinForms a width of -2 sizes the column to
                // its heading, and the last column stretches to fill the rest.
                column.Width = -2;
            }
            
            for (int ii = 0; ii < filter.WhereClauses.Count; ii++)
            {
                AddWhereClause(ii, filter.WhereClauses[ii]);
            }
            
            foreach (ColumnHeader column in WhereClauseLV.Columns)
            {
                column.Width = -2;
            }
            
            // show the dialog.
            if (ShowDialog() == DialogResult.Cancel)
            {            
                // Any close that yields Cancel, including the window's close box, discards all
                // edits.
                return null;
            }

            // gather the parameters.
            ItemEventFilter output = new ItemEventFilter();
            // The output follows the current row order, so deleted rows are left out and edited
            // rows carry their replacement objects.
            foreach (ListViewItem item in SelectClauseLV.Items)
            {
                // Each Tag is the object stored by UpdateSelectClause or UpdateWhereClause, so the
                // same instances go into the output.
                SimpleAttributeOperand operand = (SimpleAttributeOperand)item.Tag;
                output.SelectClauses.Add(operand);
            }

            foreach (ListViewItem item in WhereClauseLV.Items)
            {
                ContentFilterElement element = (ContentFilterElement)item.Tag;
                output.WhereClauses.Add(element);
            }

            return output;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Adds a select clause to the list.
        /// </summary>
        private ListViewItem AddSelectClause(int index, SimpleAttributeOperand operand)
        {
            ListViewItem item = new ListViewItem();
            // Two empty sub-items create SubItems[1] and [2], which UpdateSelectClause then writes
            // by index.
            item.SubItems.Add(String.Empty);
            item.SubItems.Add(String.Empty);
            UpdateSelectClause(item, index, operand);
            SelectClauseLV.Items.Add(item);
            return item;
        }

        /// <summary>
        /// Updates a select clause.
        /// </summary>
        private void UpdateSelectClause(ListViewItem item, int index, SimpleAttributeOperand operand)
        {
            // Sets the missing type definition on the operand itself, so the default also appears
            // in the returned filter.
            if (operand.TypeDefinitionId == null)
            {
                operand.TypeDefinitionId = ObjectTypeIds.BaseEventType;
            }

            item.Text = "[" + index.ToString("0") + "]";
            // With a session, the cache supplies readable text for the type; without one, the raw
            // NodeId text is shown.
            item.SubItems[1].Text = (m_session != null)?m_session.Cache.GetDisplayText(operand.TypeDefinitionId):operand.TypeDefinitionId.ToString();
            item.SubItems[2].Text = AbsoluteName.ToString(operand.BrowsePath);
            item.Tag = operand;
        }
        

        /// <summary>
        /// Adds a where clause to the list.
        /// </summary>
        private ListViewItem AddWhereClause(int index, ContentFilterElement element)
        {
            ListViewItem item = new ListViewItem();
            // One empty sub-item creates SubItems[1] for the Element column.
            item.SubItems.Add(String.Empty);
            UpdateWhereClause(item, index, element);
            WhereClauseLV.Items.Add(item);
            return item;
        }

        /// <summary>
        /// Updates a where clause.
        /// </summary>
        private void UpdateWhereClause(ListViewItem item, int index, ContentFilterElement element)
        {
            item.Text = "[" + index.ToString("0") + "]";
            // The session is passed even when null, so ItemEventFilter.ToString must render the
            // element without it.
            item.SubItems[1].Text = ItemEventFilter.ToString(m_session, element);
            item.Tag = element;
        }

        /// <summary>
        /// Shows the browse dialog.
        /// </summary>
        private void BrowseBTN_Click(object sender, EventArgs e)
        {
            // Opens or reuses a modeless browse dialog and places it beside this form; errors are
            // reported, not thrown.
            try
            {
                // check if a browser dialog is already showing.
                BrowseDlg dialog = m_dialog;

                // create a new dialog if none exists.
                if (dialog == null)
                {
                    dialog = new BrowseDlg();
                    dialog.FormClosing += Browse_FormClosing;
                    // Show is non-modal; the browse starts at BaseEventType and follows
                    // hierarchical references.
                    dialog.Show(m_session, ObjectTypeIds.BaseEventType, ReferenceTypeIds.HierarchicalReferences);
                    m_dialog = dialog;
                }

                dialog.ChangeSession(m_session);
                dialog.StartPosition = FormStartPosition.Manual;
                // Puts the browser to the left of this form when there is room, else at X = 0. For
                // example, X = 500 with a browser 384 wide gives 116, while X = 300 gives 0. The
                // size used is the browser's size before the next line changes it.
                dialog.Location = new Point((Location.X > dialog.Size.Width)?Location.X-dialog.Size.Width:0, Location.Y);            
                // Makes the browser the same size as this form.
                dialog.Size = new Size(this.Size.Width, this.Size.Height);
                dialog.BringToFront();
            }
            catch (Exception exception)
            {    
                ExceptionDlg.Show(Text, exception);
            }
        }
        #endregion

        #region Event Handlers
        private void Browse_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only the tracked dialog clears the field, so closing some other browser instance
            // leaves it intact.
            if (m_dialog == sender)
            {
                m_dialog = null;
            }
        }

        private void EventFilterDlg_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closes the modeless browser together with this dialog, so it does not outlive it.
            if (m_dialog != null)
            {
                m_dialog.Close();
            }
        }

        private void EventFilterDlg_DragEnter(object sender, DragEventArgs e)
        {
            // Only string data is accepted; for anything else Effect stays None and the drop is
            // refused.
            if (e.Data.GetDataPresent(typeof(string)))
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        private void EventFilterDlg_DragDrop(object sender, DragEventArgs e)
        {
            // Shared by both lists; the sender decides whether a select clause or a where clause
            // is added.
            string text = (string)e.Data.GetData(typeof(string));

            try
            {
                using (System.Xml.XmlReader reader = new System.Xml.XmlTextReader(new System.IO.StringReader(text)))
                {
                    // The text must be XML of a DataContract-serialized
                    // ReferenceDescriptionCollection; a parse or cast failure goes to the catch
                    // below.
                    ReferenceDescriptionCollection references = (ReferenceDescriptionCollection)new DataContractSerializer(typeof(ReferenceDescriptionCollection)).ReadObject(reader);

                    SimpleAttributeOperand operand = new SimpleAttributeOperand();
                    // The last reference is the type at the root of the path, and the first is the
                    // dropped node. A Variable reads its Value attribute; other node classes read
                    // NodeId. An empty collection makes this index throw, which the catch handles.
                    operand.TypeDefinitionId = (NodeId)references[references.Count - 1].NodeId;
                    operand.AttributeId = (references[0].NodeClass == NodeClass.Variable)?Attributes.Value:Attributes.NodeId;

                    if (references.Count > 1)
                    {
                        // Builds the browse path from the root outward to the leaf. With three
                        // references [leaf, mid, type], it adds mid and then leaf; with one
                        // reference, the path stays empty.
                        for (int jj = references.Count - 2; jj >= 0; jj--)
                        {
                            operand.BrowsePath.Add(references[jj].BrowseName);
                        }
                    }

                    if (sender == SelectClauseLV)
                    {
                        AddSelectClause(SelectClauseLV.Items.Count, operand);
                    }

                    if (sender == WhereClauseLV)
                    {
                        ContentFilterElement element = new ContentFilterElement();

                        // A dropped non-ObjectType node becomes Equals(operand, literal 1). A
                        // dropped ObjectType becomes OfType with that type's NodeId.
                        if (references[0].NodeClass != NodeClass.ObjectType)
                        {
                            element.FilterOperator = FilterOperator.Equals;
                            element.FilterOperands.Add(new ExtensionObject(operand));
                            element.FilterOperands.Add(new ExtensionObject(new LiteralOperand() { Value = new Variant(1) }));
                        }
                        else
                        {
                            element.FilterOperator = FilterOperator.OfType;
                            element.FilterOperands.Add(new ExtensionObject(new LiteralOperand() { Value = new Variant((NodeId)references[0].NodeId) }));
                        }

                        AddWhereClause(WhereClauseLV.Items.Count, element);

                        // From the second where row on, an And element joining the last two rows
                        // is appended. For example, the first drop adds row 0 only. The second
                        // adds row 1 and then And(0,1) as row 2. The third adds row 3 and then
                        // And(2,3) as row 4, which chains the earlier And with the new element.
                        if (WhereClauseLV.Items.Count > 1)
                        {
                            ContentFilterElement extraElement = new ContentFilterElement();
                            extraElement.FilterOperator = FilterOperator.And;
                            extraElement.FilterOperands.Add(new ExtensionObject(new ElementOperand() { Index = (uint)(WhereClauseLV.Items.Count - 2) }));
                            extraElement.FilterOperands.Add(new ExtensionObject(new ElementOperand() { Index = (uint)(WhereClauseLV.Items.Count - 1) }));
                            AddWhereClause(WhereClauseLV.Items.Count, extraElement);
                        }
                    }
                }
            }
            catch
            {
                // Any failure while reading or building, including text that is not XML, shows
                // this message and adds no row.
                MessageDialog.Show(this, "Do not recognize the data dropped in the control.", Text, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        #endregion

        private void Select_AddMI_Click(object sender, EventArgs e)
        {
            try
            {
                // Unlike BrowseBTN_Click, this browser is modal and returns the chosen path
                // directly.
                BrowseDlg dialog = new BrowseDlg();
                dialog.StartPosition = FormStartPosition.CenterParent;
                // Matches this form's width but is never less than 400 high.
                dialog.Size = new Size(this.Width, Math.Max(400, this.Height));
                dialog.Location = Location;

                List<ReferenceDescription> browsePath = dialog.ShowDialog(m_session, ObjectTypeIds.BaseEventType, ReferenceTypeIds.HierarchicalReferences, null);

                // A null path means the user cancelled, so nothing is added.
                if (browsePath == null) return;

                SimpleAttributeOperand operand = new SimpleAttributeOperand();
                // Maps the path to an operand the same way the drop handler does: the last entry
                // gives the type and the first gives the attribute.
                operand.TypeDefinitionId = (NodeId)browsePath[browsePath.Count - 1].NodeId;
                operand.AttributeId = (browsePath[0].NodeClass == NodeClass.Variable)?Attributes.Value:Attributes.NodeId;

                if (browsePath.Count > 1)
                {
                    for (int ii = browsePath.Count - 2; ii >= 0; ii--)
                    {
                        operand.BrowsePath.Add(browsePath[ii].BrowseName);
                    }
                }

                AddSelectClause(SelectClauseLV.Items.Count, operand);

                // Refits the columns to the new row's text.
                foreach (ColumnHeader column in SelectClauseLV.Columns)
                {
                    column.Width = -2;
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        private void Select_EditMI_Click(object sender, EventArgs e)
        {
            try
            {
                // Works only with exactly one selected row; double-clicking the list also comes
                // here.
                if (SelectClauseLV.SelectedItems.Count != 1) return;

                ListViewItem item = SelectClauseLV.SelectedItems[0];
                SimpleAttributeOperand operand = (SimpleAttributeOperand)item.Tag;

                EditComplexValueDlg dialog = new EditComplexValueDlg();
                dialog.ChangeSession(m_session);
                dialog.StartPosition = FormStartPosition.Manual;
                dialog.Size = this.Size;
                dialog.Location = this.Location;

                // A clone is edited, so cancelling leaves the stored operand untouched. A non-null
                // result is an ExtensionObject whose Body is the edited operand.
                object value = dialog.ShowDialog((string)null, (object)((FilterOperand)operand).Clone(), (string)null, false);

                if (value != null)
                {
                    // The edited operand replaces the Tag, and the row is relabelled with its
                    // current position.
                    UpdateSelectClause(item, item.Index, (SimpleAttributeOperand)((ExtensionObject)value).Body);
                    
                    foreach (ColumnHeader column in SelectClauseLV.Columns)
                    {
                        column.Width = -2;
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        private void Select_DeleteMI_Click(object sender, EventArgs e)
        {
            try
            {
                if (SelectClauseLV.SelectedItems.Count == 0) return;

                // The selection is copied first, because removing rows changes SelectedItems while
                // it is being enumerated.
                List<ListViewItem> itemsToDelete = new List<ListViewItem>();

                foreach (ListViewItem item in SelectClauseLV.SelectedItems)
                {
                    itemsToDelete.Add(item);
                }

                foreach (ListViewItem item in itemsToDelete)
                {
                    item.Remove();
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        /// <summary>
        /// The where menu's "Add..." item. It browses for a node and builds a where element the
        /// same way the drop handler does.
        /// </summary>
        private void Add_EditMI_Click(object sender, EventArgs e)
        {
            try
            {
                BrowseDlg dialog = new BrowseDlg();
                dialog.StartPosition = FormStartPosition.CenterParent;
                dialog.Size = new Size(this.Width, Math.Max(400, this.Height));
                dialog.Location = Location;

                List<ReferenceDescription> browsePath = dialog.ShowDialog(m_session, ObjectTypeIds.BaseEventType, ReferenceTypeIds.HierarchicalReferences, null);

                if (browsePath == null) return;

                SimpleAttributeOperand operand = new SimpleAttributeOperand();
                operand.TypeDefinitionId = (NodeId)browsePath[browsePath.Count - 1].NodeId;
                operand.AttributeId = (browsePath[0].NodeClass == NodeClass.Variable)?Attributes.Value:Attributes.NodeId;

                if (browsePath.Count > 1)
                {
                    for (int ii = browsePath.Count - 2; ii >= 0; ii--)
                    {
                        operand.BrowsePath.Add(browsePath[ii].BrowseName);
                    }
                }

                ContentFilterElement element = new ContentFilterElement();
                
                // An ObjectType gives an OfType test on that type; any other node gives an Equals
                // test against literal 1.
                if (browsePath[0].NodeClass != NodeClass.ObjectType)
                {
                    element.FilterOperator = FilterOperator.Equals;
                    element.FilterOperands.Add(new ExtensionObject(operand));
                    element.FilterOperands.Add(new ExtensionObject(new LiteralOperand() { Value = new Variant(1) }));
                }
                else
                {
                    element.FilterOperator = FilterOperator.OfType;
                    element.FilterOperands.Add(new ExtensionObject(new LiteralOperand() { Value = new Variant((NodeId)browsePath[0].NodeId) }));
                }

                AddWhereClause(WhereClauseLV.Items.Count, element);

                // Appends an And over the last two rows, exactly as in EventFilterDlg_DragDrop.
                if (WhereClauseLV.Items.Count > 1)
                {
                    ContentFilterElement extraElement = new ContentFilterElement();
                    extraElement.FilterOperator = FilterOperator.And;
                    extraElement.FilterOperands.Add(new ExtensionObject(new ElementOperand() { Index = (uint)(WhereClauseLV.Items.Count - 2) }));
                    extraElement.FilterOperands.Add(new ExtensionObject(new ElementOperand() { Index = (uint)(WhereClauseLV.Items.Count - 1) }));
                    AddWhereClause(WhereClauseLV.Items.Count, extraElement);
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        private void Where_EditMI_Click(object sender, EventArgs e)
        {
            try
            {
                // Works only with exactly one selected row; double-clicking the list also comes
                // here.
                if (WhereClauseLV.SelectedIndices.Count != 1) return;

                ListViewItem item = WhereClauseLV.SelectedItems[0];

                // The whole list is passed so the element can be edited alongside the others, and
                // the selected index tells the content filter dialog which element to edit.
                ContentFilter filter = new ContentFilter();

                foreach (ListViewItem wli in WhereClauseLV.Items)
                {
                    ContentFilterElement element = (ContentFilterElement)wli.Tag;
                    filter.Elements.Add(element);
                }

                ContentFilterDlg dialog = new ContentFilterDlg();
                dialog.ChangeSession(m_session);
                dialog.StartPosition = FormStartPosition.Manual;
                dialog.Size = this.Size;
                dialog.Location = this.Location;

                ContentFilterElement value = dialog.ShowDialog(filter, WhereClauseLV.SelectedIndices[0]);

                if (value != null)
                {
                    // The returned element replaces the Tag and the row text; a null return leaves
                    // the row unchanged.
                    UpdateWhereClause(item, item.Index, value);

                    foreach (ColumnHeader column in WhereClauseLV.Columns)
                    {
                        column.Width = -2;
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        private void Where_DeleteMI_Click(object sender, EventArgs e)
        {
            try
            {
                if (WhereClauseLV.SelectedItems.Count == 0) return;

                // The selection is copied before removal for the same reason as in
                // Select_DeleteMI_Click.
                List<ListViewItem> itemsToDelete = new List<ListViewItem>();

                foreach (ListViewItem item in WhereClauseLV.SelectedItems)
                {
                    itemsToDelete.Add(item);
                }

                foreach (ListViewItem item in itemsToDelete)
                {
                    item.Remove();
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }
    }
    #endregion
}
