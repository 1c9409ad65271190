<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowParts
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowParts))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.bttDelPart = New System.Windows.Forms.Button()
        Me.tvParts = New System.Windows.Forms.TreeView()
        Me.bttAddPart = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabDefault = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lBasePallet = New System.Windows.Forms.Label()
        Me.cbBasePallet = New System.Windows.Forms.ComboBox()
        Me.lPicture = New System.Windows.Forms.Label()
        Me.txtPicture = New System.Windows.Forms.TextBox()
        Me.bttPicture = New System.Windows.Forms.Button()
        Me.txtPNo = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.TabMRP = New System.Windows.Forms.TabPage()
        Me.cbDispositionType = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMinLotSize = New System.Windows.Forms.TextBox()
        Me.txtSafetyStock = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabWorkplan = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lvBillOfMaterials = New System.Windows.Forms.ListView()
        Me.cPart = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cQuantity = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cbWorkPlan = New System.Windows.Forms.ComboBox()
        Me.lWorkPlan = New System.Windows.Forms.Label()
        Me.TabOtherSettings = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvGroups = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.bttEdit = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        Me.OpenFileDialogPicture = New System.Windows.Forms.OpenFileDialog()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabDefault.SuspendLayout()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabMRP.SuspendLayout()
        Me.TabWorkplan.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabOtherSettings.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDelPart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvParts)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAddPart)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(577, 488)
        Me.SplitContainer1.SplitterDistance = 194
        Me.SplitContainer1.TabIndex = 0
        '
        'bttDelPart
        '
        Me.bttDelPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelPart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelPart.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelPart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelPart.Location = New System.Drawing.Point(86, 445)
        Me.bttDelPart.Name = "bttDelPart"
        Me.bttDelPart.Size = New System.Drawing.Size(85, 23)
        Me.bttDelPart.TabIndex = 43
        Me.bttDelPart.Text = "Delete Part"
        Me.bttDelPart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelPart.UseVisualStyleBackColor = True
        '
        'tvParts
        '
        Me.tvParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvParts.HideSelection = False
        Me.tvParts.Location = New System.Drawing.Point(0, 0)
        Me.tvParts.Name = "tvParts"
        Me.tvParts.ShowNodeToolTips = True
        Me.tvParts.Size = New System.Drawing.Size(194, 439)
        Me.tvParts.TabIndex = 0
        '
        'bttAddPart
        '
        Me.bttAddPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddPart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddPart.Image = My.Resources.Resources.Add_16x16
        Me.bttAddPart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddPart.Location = New System.Drawing.Point(3, 445)
        Me.bttAddPart.Name = "bttAddPart"
        Me.bttAddPart.Size = New System.Drawing.Size(77, 23)
        Me.bttAddPart.TabIndex = 42
        Me.bttAddPart.Text = "Add Part"
        Me.bttAddPart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddPart.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabDefault)
        Me.TabControl1.Controls.Add(Me.TabMRP)
        Me.TabControl1.Controls.Add(Me.TabWorkplan)
        Me.TabControl1.Controls.Add(Me.TabOtherSettings)
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(379, 436)
        Me.TabControl1.TabIndex = 59
        '
        'TabDefault
        '
        Me.TabDefault.Controls.Add(Me.Label1)
        Me.TabDefault.Controls.Add(Me.lBasePallet)
        Me.TabDefault.Controls.Add(Me.cbBasePallet)
        Me.TabDefault.Controls.Add(Me.lPicture)
        Me.TabDefault.Controls.Add(Me.txtPicture)
        Me.TabDefault.Controls.Add(Me.bttPicture)
        Me.TabDefault.Controls.Add(Me.txtPNo)
        Me.TabDefault.Controls.Add(Me.txtDescription)
        Me.TabDefault.Controls.Add(Me.Label3)
        Me.TabDefault.Controls.Add(Me.Label2)
        Me.TabDefault.Controls.Add(Me.cbType)
        Me.TabDefault.Controls.Add(Me.pbPart)
        Me.TabDefault.Location = New System.Drawing.Point(4, 22)
        Me.TabDefault.Name = "TabDefault"
        Me.TabDefault.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDefault.Size = New System.Drawing.Size(371, 410)
        Me.TabDefault.TabIndex = 0
        Me.TabDefault.Text = " Default Settings "
        Me.TabDefault.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Part Number (PNo):"
        '
        'lBasePallet
        '
        Me.lBasePallet.AutoSize = True
        Me.lBasePallet.Location = New System.Drawing.Point(41, 94)
        Me.lBasePallet.Name = "lBasePallet"
        Me.lBasePallet.Size = New System.Drawing.Size(63, 13)
        Me.lBasePallet.TabIndex = 58
        Me.lBasePallet.Text = "Base Pallet:"
        '
        'cbBasePallet
        '
        Me.cbBasePallet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBasePallet.Enabled = False
        Me.cbBasePallet.FormattingEnabled = True
        Me.cbBasePallet.Location = New System.Drawing.Point(108, 91)
        Me.cbBasePallet.Name = "cbBasePallet"
        Me.cbBasePallet.Size = New System.Drawing.Size(190, 21)
        Me.cbBasePallet.TabIndex = 57
        '
        'lPicture
        '
        Me.lPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lPicture.AutoSize = True
        Me.lPicture.Location = New System.Drawing.Point(6, 387)
        Me.lPicture.Name = "lPicture"
        Me.lPicture.Size = New System.Drawing.Size(43, 13)
        Me.lPicture.TabIndex = 46
        Me.lPicture.Text = "Picture:"
        Me.lPicture.Visible = False
        '
        'txtPicture
        '
        Me.txtPicture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPicture.Enabled = False
        Me.txtPicture.Location = New System.Drawing.Point(55, 384)
        Me.txtPicture.Name = "txtPicture"
        Me.txtPicture.Size = New System.Drawing.Size(237, 20)
        Me.txtPicture.TabIndex = 47
        Me.txtPicture.Visible = False
        '
        'bttPicture
        '
        Me.bttPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttPicture.Enabled = False
        Me.bttPicture.Location = New System.Drawing.Point(298, 382)
        Me.bttPicture.Name = "bttPicture"
        Me.bttPicture.Size = New System.Drawing.Size(63, 23)
        Me.bttPicture.TabIndex = 48
        Me.bttPicture.Text = "Browse"
        Me.bttPicture.UseVisualStyleBackColor = True
        Me.bttPicture.Visible = False
        '
        'txtPNo
        '
        Me.txtPNo.Enabled = False
        Me.txtPNo.Location = New System.Drawing.Point(108, 12)
        Me.txtPNo.Name = "txtPNo"
        Me.txtPNo.Size = New System.Drawing.Size(83, 20)
        Me.txtPNo.TabIndex = 49
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(108, 38)
        Me.txtDescription.MaxLength = 30
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(190, 20)
        Me.txtDescription.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(68, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Type:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(39, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 52
        Me.Label2.Text = "Description:"
        '
        'cbType
        '
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.Enabled = False
        Me.cbType.FormattingEnabled = True
        Me.cbType.Location = New System.Drawing.Point(108, 64)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(190, 21)
        Me.cbType.TabIndex = 53
        '
        'pbPart
        '
        Me.pbPart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPart.Location = New System.Drawing.Point(4, 118)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(364, 258)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 45
        Me.pbPart.TabStop = False
        '
        'TabMRP
        '
        Me.TabMRP.Controls.Add(Me.cbDispositionType)
        Me.TabMRP.Controls.Add(Me.Label6)
        Me.TabMRP.Controls.Add(Me.txtMinLotSize)
        Me.TabMRP.Controls.Add(Me.txtSafetyStock)
        Me.TabMRP.Controls.Add(Me.Label5)
        Me.TabMRP.Controls.Add(Me.Label4)
        Me.TabMRP.Location = New System.Drawing.Point(4, 22)
        Me.TabMRP.Name = "TabMRP"
        Me.TabMRP.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMRP.Size = New System.Drawing.Size(371, 410)
        Me.TabMRP.TabIndex = 1
        Me.TabMRP.Text = "MRP"
        Me.TabMRP.ToolTipText = "Material Requirement Planning"
        Me.TabMRP.UseVisualStyleBackColor = True
        '
        'cbDispositionType
        '
        Me.cbDispositionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDispositionType.Enabled = False
        Me.cbDispositionType.FormattingEnabled = True
        Me.cbDispositionType.Location = New System.Drawing.Point(128, 6)
        Me.cbDispositionType.Name = "cbDispositionType"
        Me.cbDispositionType.Size = New System.Drawing.Size(177, 21)
        Me.cbDispositionType.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(61, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "MRP Type:"
        '
        'txtMinLotSize
        '
        Me.txtMinLotSize.Enabled = False
        Me.txtMinLotSize.Location = New System.Drawing.Point(128, 64)
        Me.txtMinLotSize.MaxLength = 2
        Me.txtMinLotSize.Name = "txtMinLotSize"
        Me.txtMinLotSize.Size = New System.Drawing.Size(24, 20)
        Me.txtMinLotSize.TabIndex = 3
        Me.txtMinLotSize.Text = "0"
        '
        'txtSafetyStock
        '
        Me.txtSafetyStock.Enabled = False
        Me.txtSafetyStock.Location = New System.Drawing.Point(128, 38)
        Me.txtSafetyStock.MaxLength = 2
        Me.txtSafetyStock.Name = "txtSafetyStock"
        Me.txtSafetyStock.Size = New System.Drawing.Size(24, 20)
        Me.txtSafetyStock.TabIndex = 2
        Me.txtSafetyStock.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = " Minimum lot size:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Safety stock level :"
        '
        'TabWorkplan
        '
        Me.TabWorkplan.Controls.Add(Me.GroupBox3)
        Me.TabWorkplan.Controls.Add(Me.cbWorkPlan)
        Me.TabWorkplan.Controls.Add(Me.lWorkPlan)
        Me.TabWorkplan.Location = New System.Drawing.Point(4, 22)
        Me.TabWorkplan.Name = "TabWorkplan"
        Me.TabWorkplan.Padding = New System.Windows.Forms.Padding(3)
        Me.TabWorkplan.Size = New System.Drawing.Size(371, 410)
        Me.TabWorkplan.TabIndex = 2
        Me.TabWorkplan.Text = "Work Plan"
        Me.TabWorkplan.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lvBillOfMaterials)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 33)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(347, 371)
        Me.GroupBox3.TabIndex = 78
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bill of Materials"
        '
        'lvBillOfMaterials
        '
        Me.lvBillOfMaterials.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvBillOfMaterials.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cPart, Me.cQuantity})
        Me.lvBillOfMaterials.Enabled = False
        Me.lvBillOfMaterials.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvBillOfMaterials.Location = New System.Drawing.Point(6, 19)
        Me.lvBillOfMaterials.Name = "lvBillOfMaterials"
        Me.lvBillOfMaterials.Size = New System.Drawing.Size(335, 346)
        Me.lvBillOfMaterials.TabIndex = 0
        Me.lvBillOfMaterials.UseCompatibleStateImageBehavior = False
        Me.lvBillOfMaterials.View = System.Windows.Forms.View.Details
        '
        'cPart
        '
        Me.cPart.Text = "Part"
        Me.cPart.Width = 255
        '
        'cQuantity
        '
        Me.cQuantity.Text = "Quantity"
        '
        'cbWorkPlan
        '
        Me.cbWorkPlan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWorkPlan.Enabled = False
        Me.cbWorkPlan.FormattingEnabled = True
        Me.cbWorkPlan.Location = New System.Drawing.Point(76, 6)
        Me.cbWorkPlan.Name = "cbWorkPlan"
        Me.cbWorkPlan.Size = New System.Drawing.Size(190, 21)
        Me.cbWorkPlan.TabIndex = 55
        '
        'lWorkPlan
        '
        Me.lWorkPlan.AutoSize = True
        Me.lWorkPlan.Location = New System.Drawing.Point(10, 9)
        Me.lWorkPlan.Name = "lWorkPlan"
        Me.lWorkPlan.Size = New System.Drawing.Size(59, 13)
        Me.lWorkPlan.TabIndex = 56
        Me.lWorkPlan.Text = "Work plan:"
        '
        'TabOtherSettings
        '
        Me.TabOtherSettings.Controls.Add(Me.GroupBox1)
        Me.TabOtherSettings.Location = New System.Drawing.Point(4, 22)
        Me.TabOtherSettings.Name = "TabOtherSettings"
        Me.TabOtherSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOtherSettings.Size = New System.Drawing.Size(371, 410)
        Me.TabOtherSettings.TabIndex = 3
        Me.TabOtherSettings.Text = "Other Settings"
        Me.TabOtherSettings.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dgvGroups)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(359, 154)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Groups"
        '
        'dgvGroups
        '
        Me.dgvGroups.AllowUserToAddRows = False
        Me.dgvGroups.AllowUserToDeleteRows = False
        Me.dgvGroups.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGroups.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.description, Me.selected})
        Me.dgvGroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvGroups.Enabled = False
        Me.dgvGroups.Location = New System.Drawing.Point(3, 16)
        Me.dgvGroups.MultiSelect = False
        Me.dgvGroups.Name = "dgvGroups"
        Me.dgvGroups.RowHeadersVisible = False
        Me.dgvGroups.Size = New System.Drawing.Size(353, 135)
        Me.dgvGroups.TabIndex = 46
        '
        'ID
        '
        Me.ID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ID.HeaderText = "Id"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 41
        '
        'description
        '
        Me.description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.description.HeaderText = "Description"
        Me.description.Name = "description"
        Me.description.ReadOnly = True
        Me.description.Width = 85
        '
        'selected
        '
        Me.selected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.selected.HeaderText = "Selected"
        Me.selected.Name = "selected"
        Me.selected.Width = 55
        '
        'bttEdit
        '
        Me.bttEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEdit.Image = My.Resources.Resources.Edit_16x16
        Me.bttEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEdit.Location = New System.Drawing.Point(15, 445)
        Me.bttEdit.Name = "bttEdit"
        Me.bttEdit.Size = New System.Drawing.Size(52, 23)
        Me.bttEdit.TabIndex = 40
        Me.bttEdit.Text = "Edit"
        Me.bttEdit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttEdit.UseVisualStyleBackColor = True
        '
        'bttSave
        '
        Me.bttSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttSave.Enabled = False
        Me.bttSave.Image = My.Resources.Resources.Save_16x16
        Me.bttSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttSave.Location = New System.Drawing.Point(73, 445)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 39
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'OpenFileDialogPicture
        '
        Me.OpenFileDialogPicture.Filter = "Pictures|*.png; *.jpg; *.gif; *.bmp; *.wmf"
        '
        'ShowParts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(577, 488)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ShowParts"
        Me.Text = "Parts"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabDefault.ResumeLayout(False)
        Me.TabDefault.PerformLayout()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabMRP.ResumeLayout(False)
        Me.TabMRP.PerformLayout()
        Me.TabWorkplan.ResumeLayout(False)
        Me.TabWorkplan.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.TabOtherSettings.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvParts As System.Windows.Forms.TreeView
    Friend WithEvents bttDelPart As System.Windows.Forms.Button
    Friend WithEvents bttAddPart As System.Windows.Forms.Button
    Friend WithEvents bttPicture As System.Windows.Forms.Button
    Friend WithEvents txtPicture As System.Windows.Forms.TextBox
    Friend WithEvents lPicture As System.Windows.Forms.Label
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPNo As System.Windows.Forms.TextBox
    Friend WithEvents bttEdit As System.Windows.Forms.Button
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialogPicture As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lWorkPlan As System.Windows.Forms.Label
    Friend WithEvents cbWorkPlan As System.Windows.Forms.ComboBox
    Friend WithEvents lBasePallet As System.Windows.Forms.Label
    Friend WithEvents cbBasePallet As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabDefault As System.Windows.Forms.TabPage
    Friend WithEvents TabMRP As System.Windows.Forms.TabPage
    Friend WithEvents cbDispositionType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMinLotSize As System.Windows.Forms.TextBox
    Friend WithEvents txtSafetyStock As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabWorkplan As System.Windows.Forms.TabPage
    Friend WithEvents TabOtherSettings As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvGroups As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lvBillOfMaterials As System.Windows.Forms.ListView
    Friend WithEvents cPart As System.Windows.Forms.ColumnHeader
    Friend WithEvents cQuantity As System.Windows.Forms.ColumnHeader
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents selected As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
