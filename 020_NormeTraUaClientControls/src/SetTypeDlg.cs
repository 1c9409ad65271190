/*
 * Edits the built-in data type, scalar or array shape, array dimensions and error-handling choice
 * of a variable, plus a structure type when ExtensionObject is chosen. A caller hands over a
 * session through ChangeSession and then calls ShowDialog(typeInfo, ...), which loads the controls
 * from its arguments and blocks. OkBTN_Click parses the dimension text with GetDimensions, builds
 * a SetTypeResult into m_result and closes with OK, so ShowDialog returns that result, or null on
 * cancel. A parse error is shown through ExceptionDlg and the dialog stays open. The
 * structure-type picker browses through the stored session.
 */
namespace NormeTra.UaClient.Controls
{
    #region Using Directives
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Text;
    using System.Windows.Forms;
    using NormeTra.UaBase;
    #endregion

    /// <summary>
    /// Allows the user to set the data type and scalar status of a variable or variable type.
    /// </summary>
    public class SetTypeDlg : Form, ISessionControl
    {
        /// <summary>
        /// Prompts the user to edit the data type/scalar status.
        /// </summary>
        /// <param name="typeInfo">The type info.</param>
        /// <param name="dimensions">The dimensions.</param>
        /// <param name="dataTypeId">The data type id.</param>
        /// <param name="canChangeType">if set to <c>true</c> [can change type].</param>
        /// <returns>The result, or null if the dialog was cancelled.</returns>
        public SetTypeResult ShowDialog(TypeInfo typeInfo, int[] dimensions, NodeId dataTypeId, bool canChangeType)
        {
            m_typeInfo = typeInfo;

            // When canChangeType is false the combo is only hidden, not disabled; its selection
            // still feeds OkBTN_Click, so the incoming built-in type comes back unchanged.
            DataTypeLB.Visible = canChangeType;
            DataTypeCB.Visible = canChangeType;
            // Changing the selection fires DataTypeCB_SelectedIndexChanged, which shows the
            // structure-type row only for ExtensionObject.
            DataTypeCB.SelectedItem = typeInfo.BuiltInType;
            // Only ValueRanks.Scalar ticks the box; any other rank leaves the box clear and the
            // dimension row visible.
            IsScalarCK.Checked = typeInfo.ValueRank == ValueRanks.Scalar;
            // Index 0 is "Use Default Value", so the result defaults to UseDefaultOnError = true.
            ErrorHandlingCB.SelectedIndex = 0;

            if (dataTypeId != null)
            {
                // The text is for display and the Tag keeps the NodeId; OkBTN_Click reads
                // StructureTypeBTN.SelectedNode for the result.
                StructureTypeTB.Text = dataTypeId.ToString();
                StructureTypeTB.Tag = dataTypeId;
            }

            // Joins the dimensions in the form GetDimensions parses back: {4, 5} becomes "4, 5",
            // and a null array gives an empty box.
            StringBuilder builder = new StringBuilder();

            if (dimensions != null)
            {
                for (int ii = 0; ii < dimensions.Length; ii++)
                {
                    // Only entries after the first get a separator.
                    if (builder.Length > 0)
                    {
                        builder.Append(", ");
                    }

                    builder.Append(dimensions[ii]);
                }
            }

            ArrayDimensionsTB.Text = builder.ToString();

            // The Cancel button, set as CancelButton, and closing the window both return something
            // other than OK, so the caller gets null.
            if (base.ShowDialog() != DialogResult.OK)
            {
                return null;
            }

            // Holds the result built by the last OkBTN_Click that completed.
            return m_result;
        }

        /// <summary>
        /// Parses the array dimensions from the text box.
        /// </summary>
        /// <returns>The dimensions; throws if the dimensions are invalid.</returns>
        private int[] GetDimensions()
        {
            System.Collections.Generic.List<int> buffer = new System.Collections.Generic.List<int>();

            // Empty or all-whitespace text gives an empty array, which OkBTN_Click turns into a
            // Scalar rank.
            string text = ArrayDimensionsTB.Text.Trim();

            if (!String.IsNullOrEmpty(text))
            {
                int dimension = 0;
                
				// Walks the text one character at a time, building the current number digit by
				// digit. Example "4, 5": '4' gives 4, ',' stores 4, ' ' is skipped, '5' gives 5,
				// and the end stores 5, giving [4, 5].
				for (int ii = 0; ii < text.Length; ii++)
                {
                    // Whitespace is ignored anywhere, even inside a number, so "1 2" reads as 12.
                    if (Char.IsWhiteSpace(text, ii))
                    {
                        continue;
                    }

                    if (text[ii] == ',')
                    {
                        // An empty entry is stored as 0: ",3" gives [0, 3] and "3," gives [3, 0].
                        buffer.Add(dimension);
                        dimension = 0;
                        continue;
                    }

                    if (!Char.IsDigit(text, ii))
                    {
                        // Characters such as '-' or '.' end the parse; OkBTN_Click catches and
                        // shows the exception.
                        throw new System.FormatException("Invalid character in array index. Use numbers seperated by commas.");
                    }

                    // Base-ten accumulation: '1' then '2' gives 1*10+2 = 12, with IndexOf mapping
                    // '0' to '9' onto 0 to 9.
                    dimension *= 10;
                    dimension += "0123456789".IndexOf(text[ii]);
                }

                // The last number has no trailing comma, so it is stored here.
                buffer.Add(dimension);
            }

            return buffer.ToArray();
        }

        /// <summary>
        /// Null until OK succeeds; each successful OK replaces it with a new object.
        /// </summary>
        private SetTypeResult m_result;
        private TypeInfo m_typeInfo;
        /// <summary>
        /// Set by ChangeSession and passed to BrowseDlg when picking a structure type.
        /// </summary>
        private Session m_session;

        /// <summary>
        /// Initializes a new instance of the <see cref="SetTypeDlg"/> class.
        /// </summary>
        public SetTypeDlg()
        {
            InitializeComponent();
            Icon = GuiUtils.GetDefaultIcon();

            // Lists every BuiltInType value numerically from Boolean to ExtensionObject, in enum
            // order.
            for (BuiltInType datatype = BuiltInType.Boolean; datatype <= BuiltInType.ExtensionObject; datatype++)
            {
                DataTypeCB.Items.Add(datatype);
            }

            // Selecting index 0 fires DataTypeCB_SelectedIndexChanged, so the structure-type row
            // starts hidden unless ExtensionObject is chosen.
            DataTypeCB.SelectedIndex = 0;

            // The order matters: OkBTN_Click treats index 0 as UseDefaultOnError = true and index
            // 1 as false.
            ErrorHandlingCB.Items.Add("Use Default Value");
            ErrorHandlingCB.Items.Add("Throw Exception");

            // Limits the node picker to subtypes of Structure reached through HasSubtype
            // references.
            StructureTypeBTN.RootId = DataTypeIds.Structure;
            StructureTypeBTN.ReferenceTypeId = ReferenceTypeIds.HasSubtype;
        }

        #region Structure Type Dialog Event Handlers

        /// <summary>
        /// Updates the dialog after returning from the node browser.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void StructureTypeBTN_Click(object sender, EventArgs e)
        {
            try
            {
                NodeId nodeId = new BrowseDlg().ShowDialog(m_session, DataTypeIds.Structure, ReferenceTypeIds.HasSubtype);

                // A null result leaves the current structure type as it was.
                if (nodeId != null)
                {
                    StructureTypeTB.Text = nodeId.ToString();
                    StructureTypeTB.Tag = nodeId;
                }
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }

        /// <summary>
        /// Validates the settings.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void OkBTN_Click(object sender, EventArgs e)
        {
            try
            { 
            
                // Validate that the dimensions are valid numbers.
			    int[] dimensions = IsScalarCK.Checked ? new int[0] : GetDimensions();

			    // The rank comes only from the dimensions (none when Scalar is checked): an empty list gives Scalar,
			    // otherwise the count of entries, so "4, 5" gives rank 2.
			    int valueRank = (dimensions.Length < 1)?ValueRanks.Scalar:dimensions.Length;

                // A fresh result is built on every OK, so an earlier OK cannot leak values into
                // this one.
                m_result = new SetTypeResult();
                // Uses the rank worked out above, so the scalar box and the dimension count decide
                // it together.
                m_result.TypeInfo = new TypeInfo((BuiltInType)DataTypeCB.SelectedItem,valueRank);
                m_result.ArrayDimensions = dimensions;
                m_result.UseDefaultOnError = ErrorHandlingCB.SelectedIndex == 0;

                // update data type id.
                if ((BuiltInType)DataTypeCB.SelectedItem == BuiltInType.ExtensionObject)
                {
                    // For any other type DataTypeId stays null.
                    m_result.DataTypeId = StructureTypeBTN.SelectedNode;
                }

                // Closes the modal form; if any earlier step throws, this line is skipped and the
                // user can correct the input.
                DialogResult = DialogResult.OK;
                
            }
            catch (Exception exception)
            {
                ExceptionDlg.Show(Text, exception);
            }
        }
		#endregion

        #region UI Events

        /// <summary>
        /// Hides controls that are not applicable.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void DataTypeCB_SelectedIndexChanged(object sender, EventArgs e)
        {
            BuiltInType datatype = (BuiltInType)DataTypeCB.SelectedItem;

            // The structure-type label, box and picker apply only to ExtensionObject.
            StructureTypeLB.Visible = datatype == BuiltInType.ExtensionObject;
            StructureTypeTB.Visible = datatype == BuiltInType.ExtensionObject;
            StructureTypeBTN.Visible = datatype == BuiltInType.ExtensionObject;
        }

        /// <summary>
        /// Hides controls that are not applicable.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void IsScalarCK_CheckedChanged(object sender, EventArgs e)
        {
            ArrayDimensionsLB.Visible = !IsScalarCK.Checked;
            ArrayDimensionsTB.Visible = !IsScalarCK.Checked;

            // Unticking Scalar with an empty box puts "1" there; an empty box would parse to no
            // dimensions and yield a Scalar rank, while "1" gives a one-dimensional array of
            // length 1.
            if (!IsScalarCK.Checked && String.IsNullOrEmpty(ArrayDimensionsTB.Text))
            {
                ArrayDimensionsTB.Text = "1";
            }
        }

        #endregion

        /// <summary>
        /// Allows a view to control the current session.
        /// </summary>
        /// <param name="session">The session.</param>
        public void ChangeSession(Session session)
        {
            // Replaces the session used by later structure-type browsing.
            m_session = session;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components may still be null, so it is checked before disposal.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private IContainer components = null;
        private Button CancelBTN;
        private Button OkBTN;
        private Panel BottomPN;
        private TextBox ArrayDimensionsTB;
        private TableLayoutPanel MainPN;
        private Label ErrorHandlingLB;
        private Label ArrayDimensionsLB;
        private Label StructureTypeLB;
        private TextBox StructureTypeTB;
        private ComboBox ErrorHandlingCB;
        private SelectNodeCtrl StructureTypeBTN;
        private Label DataTypeLB;
        private Label IsScalarLB;
        private ComboBox DataTypeCB;
        private CheckBox IsScalarCK;

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SetTypeDlg));
            this.CancelBTN = new Button();
            this.OkBTN = new Button();
            this.BottomPN = new Panel();
            this.MainPN = new TableLayoutPanel();
            this.IsScalarLB = new Label();
            this.DataTypeCB = new ComboBox();
            this.DataTypeLB = new Label();
            this.ErrorHandlingLB = new Label();
            this.ArrayDimensionsLB = new Label();
            this.StructureTypeLB = new Label();
            this.ArrayDimensionsTB = new TextBox();
            this.ErrorHandlingCB = new ComboBox();
            this.StructureTypeBTN = new SelectNodeCtrl();
            this.StructureTypeTB = new TextBox();
            this.IsScalarCK = new CheckBox();
            this.BottomPN.SuspendLayout();
            this.MainPN.SuspendLayout();
            this.SuspendLayout();
            // 
            // CancelBTN
            // 
            this.CancelBTN.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.CancelBTN.DialogResult = DialogResult.Cancel;
            this.CancelBTN.Location = new Point(200, 4);
            this.CancelBTN.Name = "CancelBTN";
            this.CancelBTN.Size = new Size(75, 23);
            this.CancelBTN.TabIndex = 0;
            this.CancelBTN.Text = "Cancel";
            this.CancelBTN.UseVisualStyleBackColor = true;
            // 
            // OkBTN
            // 
            this.OkBTN.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.OkBTN.Location = new Point(3, 4);
            this.OkBTN.Name = "OkBTN";
            this.OkBTN.Size = new Size(75, 23);
            this.OkBTN.TabIndex = 1;
            this.OkBTN.Text = "OK";
            this.OkBTN.UseVisualStyleBackColor = true;
            this.OkBTN.Click += new EventHandler(this.OkBTN_Click);
            // 
            // BottomPN
            // 
            this.BottomPN.Controls.Add(this.OkBTN);
            this.BottomPN.Controls.Add(this.CancelBTN);
            this.BottomPN.Dock = DockStyle.Bottom;
            this.BottomPN.Location = new Point(0, 119);
            this.BottomPN.Name = "BottomPN";
            this.BottomPN.Size = new Size(277, 30);
            this.BottomPN.TabIndex = 0;
            // 
            // MainPN
            // 
            this.MainPN.AutoSize = true;
            this.MainPN.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.MainPN.ColumnCount = 3;
            this.MainPN.ColumnStyles.Add(new ColumnStyle());
            this.MainPN.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.MainPN.ColumnStyles.Add(new ColumnStyle());
            this.MainPN.Controls.Add(this.IsScalarLB, 0, 2);
            this.MainPN.Controls.Add(this.DataTypeCB, 1, 0);
            this.MainPN.Controls.Add(this.DataTypeLB, 0, 0);
            this.MainPN.Controls.Add(this.ErrorHandlingLB, 0, 4);
            this.MainPN.Controls.Add(this.ArrayDimensionsLB, 0, 3);
            this.MainPN.Controls.Add(this.StructureTypeLB, 0, 1);
            this.MainPN.Controls.Add(this.ArrayDimensionsTB, 1, 3);
            this.MainPN.Controls.Add(this.ErrorHandlingCB, 1, 4);
            this.MainPN.Controls.Add(this.StructureTypeBTN, 2, 1);
            this.MainPN.Controls.Add(this.IsScalarCK, 1, 2);
            this.MainPN.Controls.Add(this.StructureTypeTB, 1, 1);
            this.MainPN.Dock = DockStyle.Fill;
            this.MainPN.Location = new Point(0, 0);
            this.MainPN.Name = "MainPN";
            this.MainPN.RowCount = 6;
            this.MainPN.RowStyles.Add(new RowStyle());
            this.MainPN.RowStyles.Add(new RowStyle());
            this.MainPN.RowStyles.Add(new RowStyle());
            this.MainPN.RowStyles.Add(new RowStyle());
            this.MainPN.RowStyles.Add(new RowStyle());
            this.MainPN.RowStyles.Add(new RowStyle());
            this.MainPN.Size = new Size(277, 119);
            this.MainPN.TabIndex = 0;
            // 
            // IsScalarLB
            // 
            this.IsScalarLB.AutoSize = true;
            this.IsScalarLB.Dock = DockStyle.Fill;
            this.IsScalarLB.Location = new Point(3, 48);
            this.IsScalarLB.Name = "IsScalarLB";
            this.IsScalarLB.Size = new Size(88, 24);
            this.IsScalarLB.TabIndex = 11;
            this.IsScalarLB.Text = "Scalar";
            this.IsScalarLB.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // DataTypeCB
            // 
            this.DataTypeCB.Dock = DockStyle.Left;
            this.DataTypeCB.DropDownStyle = ComboBoxStyle.DropDownList;
            this.DataTypeCB.FormattingEnabled = true;
            this.DataTypeCB.Location = new Point(96, 2);
            this.DataTypeCB.Margin = new Padding(2, 2, 2, 1);
            this.DataTypeCB.Name = "DataTypeCB";
            this.DataTypeCB.RightToLeft = RightToLeft.No;
            this.DataTypeCB.Size = new Size(152, 21);
            this.DataTypeCB.TabIndex = 10;
            this.DataTypeCB.SelectedIndexChanged += new EventHandler(this.DataTypeCB_SelectedIndexChanged);
            // 
            // DataTypeLB
            // 
            this.DataTypeLB.AutoSize = true;
            this.DataTypeLB.Dock = DockStyle.Fill;
            this.DataTypeLB.Location = new Point(3, 0);
            this.DataTypeLB.Name = "DataTypeLB";
            this.DataTypeLB.Size = new Size(88, 24);
            this.DataTypeLB.TabIndex = 9;
            this.DataTypeLB.Text = "Data Type";
            this.DataTypeLB.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // ErrorHandlingLB
            // 
            this.ErrorHandlingLB.AutoSize = true;
            this.ErrorHandlingLB.Dock = DockStyle.Fill;
            this.ErrorHandlingLB.Location = new Point(3, 96);
            this.ErrorHandlingLB.Name = "ErrorHandlingLB";
            this.ErrorHandlingLB.Size = new Size(88, 24);
            this.ErrorHandlingLB.TabIndex = 7;
            this.ErrorHandlingLB.Text = "Error Handling";
            this.ErrorHandlingLB.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // ArrayDimensionsLB
            // 
            this.ArrayDimensionsLB.AutoSize = true;
            this.ArrayDimensionsLB.Dock = DockStyle.Fill;
            this.ArrayDimensionsLB.Location = new Point(3, 72);
            this.ArrayDimensionsLB.Name = "ArrayDimensionsLB";
            this.ArrayDimensionsLB.Size = new Size(88, 24);
            this.ArrayDimensionsLB.TabIndex = 5;
            this.ArrayDimensionsLB.Text = "Array Dimensions";
            this.ArrayDimensionsLB.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // StructureTypeLB
            // 
            this.StructureTypeLB.AutoSize = true;
            this.StructureTypeLB.Dock = DockStyle.Fill;
            this.StructureTypeLB.Location = new Point(3, 24);
            this.StructureTypeLB.Name = "StructureTypeLB";
            this.StructureTypeLB.Size = new Size(88, 24);
            this.StructureTypeLB.TabIndex = 2;
            this.StructureTypeLB.Text = "Structure Type";
            this.StructureTypeLB.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // ArrayDimensionsTB
            // 
            this.ArrayDimensionsTB.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.ArrayDimensionsTB.Location = new Point(96, 74);
            this.ArrayDimensionsTB.Margin = new Padding(2);
            this.ArrayDimensionsTB.Name = "ArrayDimensionsTB";
            this.ArrayDimensionsTB.Size = new Size(152, 20);
            this.ArrayDimensionsTB.TabIndex = 6;
            // 
            // ErrorHandlingCB
            // 
            this.ErrorHandlingCB.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ErrorHandlingCB.FormattingEnabled = true;
            this.ErrorHandlingCB.Location = new Point(96, 98);
            this.ErrorHandlingCB.Margin = new Padding(2, 2, 2, 1);
            this.ErrorHandlingCB.Name = "ErrorHandlingCB";
            this.ErrorHandlingCB.Size = new Size(152, 21);
            this.ErrorHandlingCB.TabIndex = 8;
            // 
            // StructureTypeBTN
            // 
            this.StructureTypeBTN.Location = new Point(250, 24);
            this.StructureTypeBTN.Margin = new Padding(0, 0, 3, 0);
            this.StructureTypeBTN.Name = "StructureTypeBTN";
            this.StructureTypeBTN.NodeControl = this.StructureTypeTB;
            this.StructureTypeBTN.RootId = null;
            this.StructureTypeBTN.SelectedNode = null;
            this.StructureTypeBTN.SelectedReference = null;
            this.StructureTypeBTN.Size = new Size(24, 24);
            this.StructureTypeBTN.TabIndex = 4;
            this.StructureTypeBTN.View = null;
            this.StructureTypeBTN.Click += new EventHandler(this.StructureTypeBTN_Click);
            // 
            // StructureTypeTB
            // 
            this.StructureTypeTB.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.StructureTypeTB.Location = new Point(96, 26);
            this.StructureTypeTB.Margin = new Padding(2);
            this.StructureTypeTB.Name = "StructureTypeTB";
            this.StructureTypeTB.ReadOnly = true;
            this.StructureTypeTB.Size = new Size(152, 20);
            this.StructureTypeTB.TabIndex = 3;
            // 
            // IsScalarCK
            // 
            this.IsScalarCK.AutoSize = true;
            this.IsScalarCK.Location = new Point(96, 53);
            this.IsScalarCK.Margin = new Padding(2, 5, 2, 5);
            this.IsScalarCK.Name = "IsScalarCK";
            this.IsScalarCK.Size = new Size(15, 14);
            this.IsScalarCK.TabIndex = 12;
            this.IsScalarCK.UseVisualStyleBackColor = true;
            this.IsScalarCK.CheckedChanged += new EventHandler(this.IsScalarCK_CheckedChanged);
            // 
            // SetTypeDlg
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.CancelButton = this.CancelBTN;
            this.ClientSize = new Size(277, 149);
            this.Controls.Add(this.MainPN);
            this.Controls.Add(this.BottomPN);
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.MaximizeBox = false;
            this.Name = "SetTypeDlg";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Set Data Type";
            this.BottomPN.ResumeLayout(false);
            this.MainPN.ResumeLayout(false);
            this.MainPN.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        /// <summary>A description of the result.</summary>
        public class SetTypeResult
        {
            /// <summary>
            /// Gets or sets the type info.
            /// </summary>
            /// <value>The type info.</value>
            public TypeInfo TypeInfo { get; set; }

            /// <summary>
            /// Gets or sets the data type ID.
            /// </summary>
            /// <value>The data type id.</value>
            public NodeId DataTypeId { get; set; }

            /// <summary>
            /// Gets or sets the dimensions.
            /// </summary>
            /// <value>The dimensions.</value>
            public int[] ArrayDimensions { get; set; }

            /// <summary>
            /// Gets or sets a value indicating whether [use default on error].
            /// </summary>
            /// <value><c>true</c> if [use default on error]; otherwise, <c>false</c>.</value>
            public bool UseDefaultOnError { get; set; }
        }

    }
}
