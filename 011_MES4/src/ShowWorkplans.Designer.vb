<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowWorkplans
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowWorkplans))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbWorkPlanType = New System.Windows.Forms.ComboBox()
        Me.bttDelWorkplan = New System.Windows.Forms.Button()
        Me.lvWorkplan = New System.Windows.Forms.ListView()
        Me.WPNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Description = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmsWorkplans = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bttAddWorkplan = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.cbPNo = New System.Windows.Forms.ComboBox()
        Me.lPNo = New System.Windows.Forms.Label()
        Me.cbWpType = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtWpDescription = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtWpShort = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtWPNo = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvSteps = New System.Windows.Forms.DataGridView()
        Me.bttDelStep = New System.Windows.Forms.Button()
        Me.bttAddStep = New System.Windows.Forms.Button()
        Me.GroupBoxDetails = New System.Windows.Forms.GroupBox()
        Me.bttSqlWrite = New System.Windows.Forms.Button()
        Me.chkErrorStep = New System.Windows.Forms.CheckBox()
        Me.chkLastStep = New System.Windows.Forms.CheckBox()
        Me.txtTransportTime = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.dgvParameter = New System.Windows.Forms.DataGridView()
        Me.GroupBoxParameter = New System.Windows.Forms.GroupBox()
        Me.cbValue = New System.Windows.Forms.ComboBox()
        Me.bttEditSelection = New System.Windows.Forms.Button()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkFirstStep = New System.Windows.Forms.CheckBox()
        Me.txtNextStep = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtErrorStep = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbResource = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtStepNo = New System.Windows.Forms.TextBox()
        Me.cbOperation = New System.Windows.Forms.ComboBox()
        Me.cmsOperations = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AllOperationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bttEdit = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.cmsWorkplans.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvSteps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxDetails.SuspendLayout()
        CType(Me.dgvParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxParameter.SuspendLayout()
        Me.cmsOperations.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbWorkPlanType)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDelWorkplan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvWorkplan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAddWorkplan)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(945, 619)
        Me.SplitContainer1.SplitterDistance = 297
        Me.SplitContainer1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Work Plan Type:"
        '
        'cbWorkPlanType
        '
        Me.cbWorkPlanType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbWorkPlanType.FormattingEnabled = True
        Me.cbWorkPlanType.Location = New System.Drawing.Point(95, 6)
        Me.cbWorkPlanType.Name = "cbWorkPlanType"
        Me.cbWorkPlanType.Size = New System.Drawing.Size(199, 21)
        Me.cbWorkPlanType.TabIndex = 44
        '
        'bttDelWorkplan
        '
        Me.bttDelWorkplan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelWorkplan.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelWorkplan.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelWorkplan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelWorkplan.Location = New System.Drawing.Point(117, 584)
        Me.bttDelWorkplan.Name = "bttDelWorkplan"
        Me.bttDelWorkplan.Size = New System.Drawing.Size(119, 23)
        Me.bttDelWorkplan.TabIndex = 43
        Me.bttDelWorkplan.Text = "Delete Work Plan"
        Me.bttDelWorkplan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelWorkplan.UseVisualStyleBackColor = True
        '
        'lvWorkplan
        '
        Me.lvWorkplan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvWorkplan.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.WPNo, Me.Description})
        Me.lvWorkplan.ContextMenuStrip = Me.cmsWorkplans
        Me.lvWorkplan.FullRowSelect = True
        Me.lvWorkplan.HideSelection = False
        Me.lvWorkplan.Location = New System.Drawing.Point(3, 33)
        Me.lvWorkplan.MultiSelect = False
        Me.lvWorkplan.Name = "lvWorkplan"
        Me.lvWorkplan.ShowItemToolTips = True
        Me.lvWorkplan.Size = New System.Drawing.Size(291, 545)
        Me.lvWorkplan.TabIndex = 0
        Me.lvWorkplan.UseCompatibleStateImageBehavior = False
        Me.lvWorkplan.View = System.Windows.Forms.View.Details
        '
        'WPNo
        '
        Me.WPNo.Text = "No."
        '
        'Description
        '
        Me.Description.Text = "Description"
        Me.Description.Width = 226
        '
        'cmsWorkplans
        '
        Me.cmsWorkplans.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.cmsWorkplans.Name = "cmsWorkplans"
        Me.cmsWorkplans.Size = New System.Drawing.Size(101, 26)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.CopyToolStripMenuItem.Text = "copy"
        '
        'bttAddWorkplan
        '
        Me.bttAddWorkplan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddWorkplan.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddWorkplan.Image = My.Resources.Resources.Add_16x16
        Me.bttAddWorkplan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddWorkplan.Location = New System.Drawing.Point(3, 584)
        Me.bttAddWorkplan.Name = "bttAddWorkplan"
        Me.bttAddWorkplan.Size = New System.Drawing.Size(108, 23)
        Me.bttAddWorkplan.TabIndex = 42
        Me.bttAddWorkplan.Text = "Add Work Plan"
        Me.bttAddWorkplan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddWorkplan.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.cbPNo)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lPNo)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cbWpType)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtWpDescription)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtWpShort)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label12)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtWPNo)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label11)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBoxDetails)
        Me.SplitContainer2.Size = New System.Drawing.Size(641, 575)
        Me.SplitContainer2.SplitterDistance = 335
        Me.SplitContainer2.SplitterWidth = 2
        Me.SplitContainer2.TabIndex = 46
        '
        'cbPNo
        '
        Me.cbPNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPNo.DropDownWidth = 200
        Me.cbPNo.Enabled = False
        Me.cbPNo.FormattingEnabled = True
        Me.cbPNo.Location = New System.Drawing.Point(510, 38)
        Me.cbPNo.Name = "cbPNo"
        Me.cbPNo.Size = New System.Drawing.Size(125, 21)
        Me.cbPNo.TabIndex = 81
        Me.cbPNo.Visible = False
        '
        'lPNo
        '
        Me.lPNo.AutoSize = True
        Me.lPNo.Location = New System.Drawing.Point(473, 41)
        Me.lPNo.Name = "lPNo"
        Me.lPNo.Size = New System.Drawing.Size(31, 13)
        Me.lPNo.TabIndex = 80
        Me.lPNo.Text = "PNo:"
        Me.lPNo.Visible = False
        '
        'cbWpType
        '
        Me.cbWpType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWpType.Enabled = False
        Me.cbWpType.FormattingEnabled = True
        Me.cbWpType.Location = New System.Drawing.Point(510, 8)
        Me.cbWpType.Name = "cbWpType"
        Me.cbWpType.Size = New System.Drawing.Size(125, 21)
        Me.cbWpType.TabIndex = 79
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(470, 12)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(34, 13)
        Me.Label14.TabIndex = 78
        Me.Label14.Text = "Type:"
        '
        'txtWpDescription
        '
        Me.txtWpDescription.Enabled = False
        Me.txtWpDescription.Location = New System.Drawing.Point(73, 38)
        Me.txtWpDescription.Name = "txtWpDescription"
        Me.txtWpDescription.Size = New System.Drawing.Size(391, 20)
        Me.txtWpDescription.TabIndex = 77
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(10, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 13)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "Description:"
        '
        'txtWpShort
        '
        Me.txtWpShort.Enabled = False
        Me.txtWpShort.Location = New System.Drawing.Point(238, 9)
        Me.txtWpShort.Name = "txtWpShort"
        Me.txtWpShort.Size = New System.Drawing.Size(226, 20)
        Me.txtWpShort.TabIndex = 75
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(194, 12)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(38, 13)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "Name:"
        '
        'txtWPNo
        '
        Me.txtWPNo.Enabled = False
        Me.txtWPNo.Location = New System.Drawing.Point(116, 9)
        Me.txtWPNo.Name = "txtWPNo"
        Me.txtWPNo.Size = New System.Drawing.Size(72, 20)
        Me.txtWPNo.TabIndex = 73
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 13)
        Me.Label11.TabIndex = 72
        Me.Label11.Text = "Work Plan Number:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvSteps)
        Me.GroupBox1.Controls.Add(Me.bttDelStep)
        Me.GroupBox1.Controls.Add(Me.bttAddStep)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(640, 270)
        Me.GroupBox1.TabIndex = 71
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Steps"
        '
        'dgvSteps
        '
        Me.dgvSteps.AllowUserToAddRows = False
        Me.dgvSteps.AllowUserToDeleteRows = False
        Me.dgvSteps.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSteps.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvSteps.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvSteps.BackgroundColor = System.Drawing.Color.White
        Me.dgvSteps.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSteps.GridColor = System.Drawing.Color.LightGray
        Me.dgvSteps.Location = New System.Drawing.Point(12, 19)
        Me.dgvSteps.MultiSelect = False
        Me.dgvSteps.Name = "dgvSteps"
        Me.dgvSteps.ReadOnly = True
        Me.dgvSteps.RowHeadersVisible = False
        Me.dgvSteps.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSteps.Size = New System.Drawing.Size(617, 214)
        Me.dgvSteps.TabIndex = 48
        '
        'bttDelStep
        '
        Me.bttDelStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelStep.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelStep.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelStep.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelStep.Location = New System.Drawing.Point(87, 239)
        Me.bttDelStep.Name = "bttDelStep"
        Me.bttDelStep.Size = New System.Drawing.Size(87, 23)
        Me.bttDelStep.TabIndex = 47
        Me.bttDelStep.Text = "Delete Step"
        Me.bttDelStep.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelStep.UseVisualStyleBackColor = True
        '
        'bttAddStep
        '
        Me.bttAddStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddStep.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddStep.Image = My.Resources.Resources.Add_16x16
        Me.bttAddStep.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddStep.Location = New System.Drawing.Point(6, 239)
        Me.bttAddStep.Name = "bttAddStep"
        Me.bttAddStep.Size = New System.Drawing.Size(75, 23)
        Me.bttAddStep.TabIndex = 46
        Me.bttAddStep.Text = "Add Step"
        Me.bttAddStep.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddStep.UseVisualStyleBackColor = True
        '
        'GroupBoxDetails
        '
        Me.GroupBoxDetails.AutoSize = True
        Me.GroupBoxDetails.Controls.Add(Me.bttSqlWrite)
        Me.GroupBoxDetails.Controls.Add(Me.chkErrorStep)
        Me.GroupBoxDetails.Controls.Add(Me.chkLastStep)
        Me.GroupBoxDetails.Controls.Add(Me.txtTransportTime)
        Me.GroupBoxDetails.Controls.Add(Me.Label15)
        Me.GroupBoxDetails.Controls.Add(Me.dgvParameter)
        Me.GroupBoxDetails.Controls.Add(Me.GroupBoxParameter)
        Me.GroupBoxDetails.Controls.Add(Me.txtDescription)
        Me.GroupBoxDetails.Controls.Add(Me.Label7)
        Me.GroupBoxDetails.Controls.Add(Me.chkFirstStep)
        Me.GroupBoxDetails.Controls.Add(Me.txtNextStep)
        Me.GroupBoxDetails.Controls.Add(Me.Label6)
        Me.GroupBoxDetails.Controls.Add(Me.txtErrorStep)
        Me.GroupBoxDetails.Controls.Add(Me.Label5)
        Me.GroupBoxDetails.Controls.Add(Me.Label4)
        Me.GroupBoxDetails.Controls.Add(Me.cbResource)
        Me.GroupBoxDetails.Controls.Add(Me.Label3)
        Me.GroupBoxDetails.Controls.Add(Me.txtStepNo)
        Me.GroupBoxDetails.Controls.Add(Me.cbOperation)
        Me.GroupBoxDetails.Controls.Add(Me.Label2)
        Me.GroupBoxDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxDetails.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxDetails.Name = "GroupBoxDetails"
        Me.GroupBoxDetails.Size = New System.Drawing.Size(641, 238)
        Me.GroupBoxDetails.TabIndex = 49
        Me.GroupBoxDetails.TabStop = False
        Me.GroupBoxDetails.Text = "Details"
        '
        'bttSqlWrite
        '
        Me.bttSqlWrite.Enabled = False
        Me.bttSqlWrite.Location = New System.Drawing.Point(507, 97)
        Me.bttSqlWrite.Name = "bttSqlWrite"
        Me.bttSqlWrite.Size = New System.Drawing.Size(99, 23)
        Me.bttSqlWrite.TabIndex = 43
        Me.bttSqlWrite.Text = "config"
        Me.bttSqlWrite.UseVisualStyleBackColor = True
        '
        'chkErrorStep
        '
        Me.chkErrorStep.AutoSize = True
        Me.chkErrorStep.Enabled = False
        Me.chkErrorStep.Location = New System.Drawing.Point(501, 20)
        Me.chkErrorStep.Name = "chkErrorStep"
        Me.chkErrorStep.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkErrorStep.Size = New System.Drawing.Size(76, 17)
        Me.chkErrorStep.TabIndex = 67
        Me.chkErrorStep.Text = ":Error Step"
        Me.chkErrorStep.UseVisualStyleBackColor = True
        '
        'chkLastStep
        '
        Me.chkLastStep.AutoSize = True
        Me.chkLastStep.Location = New System.Drawing.Point(421, 20)
        Me.chkLastStep.Name = "chkLastStep"
        Me.chkLastStep.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkLastStep.Size = New System.Drawing.Size(74, 17)
        Me.chkLastStep.TabIndex = 66
        Me.chkLastStep.Text = ":Last Step"
        Me.chkLastStep.UseVisualStyleBackColor = True
        '
        'txtTransportTime
        '
        Me.txtTransportTime.Enabled = False
        Me.txtTransportTime.Location = New System.Drawing.Point(444, 99)
        Me.txtTransportTime.Name = "txtTransportTime"
        Me.txtTransportTime.Size = New System.Drawing.Size(40, 20)
        Me.txtTransportTime.TabIndex = 65
        Me.txtTransportTime.Text = "0"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(343, 103)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(95, 13)
        Me.Label15.TabIndex = 64
        Me.Label15.Text = "Transport Time [s]:"
        '
        'dgvParameter
        '
        Me.dgvParameter.AllowUserToAddRows = False
        Me.dgvParameter.AllowUserToDeleteRows = False
        Me.dgvParameter.AllowUserToResizeColumns = False
        Me.dgvParameter.AllowUserToResizeRows = False
        Me.dgvParameter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvParameter.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvParameter.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvParameter.BackgroundColor = System.Drawing.Color.White
        Me.dgvParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameter.GridColor = System.Drawing.Color.LightGray
        Me.dgvParameter.Location = New System.Drawing.Point(9, 139)
        Me.dgvParameter.MultiSelect = False
        Me.dgvParameter.Name = "dgvParameter"
        Me.dgvParameter.ReadOnly = True
        Me.dgvParameter.RowHeadersVisible = False
        Me.dgvParameter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvParameter.Size = New System.Drawing.Size(319, 93)
        Me.dgvParameter.TabIndex = 63
        '
        'GroupBoxParameter
        '
        Me.GroupBoxParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxParameter.Controls.Add(Me.cbValue)
        Me.GroupBoxParameter.Controls.Add(Me.bttEditSelection)
        Me.GroupBoxParameter.Controls.Add(Me.cbType)
        Me.GroupBoxParameter.Controls.Add(Me.Label10)
        Me.GroupBoxParameter.Controls.Add(Me.txtValue)
        Me.GroupBoxParameter.Controls.Add(Me.Label9)
        Me.GroupBoxParameter.Location = New System.Drawing.Point(334, 139)
        Me.GroupBoxParameter.Name = "GroupBoxParameter"
        Me.GroupBoxParameter.Size = New System.Drawing.Size(299, 93)
        Me.GroupBoxParameter.TabIndex = 61
        Me.GroupBoxParameter.TabStop = False
        Me.GroupBoxParameter.Text = "Parameter"
        '
        'cbValue
        '
        Me.cbValue.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cbValue.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbValue.Enabled = False
        Me.cbValue.Location = New System.Drawing.Point(49, 18)
        Me.cbValue.Name = "cbValue"
        Me.cbValue.Size = New System.Drawing.Size(235, 21)
        Me.cbValue.TabIndex = 42
        '
        'bttEditSelection
        '
        Me.bttEditSelection.Enabled = False
        Me.bttEditSelection.Location = New System.Drawing.Point(209, 43)
        Me.bttEditSelection.Name = "bttEditSelection"
        Me.bttEditSelection.Size = New System.Drawing.Size(75, 23)
        Me.bttEditSelection.TabIndex = 41
        Me.bttEditSelection.Text = "edit "
        Me.bttEditSelection.UseVisualStyleBackColor = True
        '
        'cbType
        '
        Me.cbType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cbType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.Enabled = False
        Me.cbType.Location = New System.Drawing.Point(49, 45)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(154, 21)
        Me.cbType.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Type:"
        '
        'txtValue
        '
        Me.txtValue.Enabled = False
        Me.txtValue.Location = New System.Drawing.Point(49, 19)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(100, 20)
        Me.txtValue.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Value:"
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(75, 96)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(252, 37)
        Me.txtDescription.TabIndex = 57
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 56
        Me.Label7.Text = "Description:"
        '
        'chkFirstStep
        '
        Me.chkFirstStep.AutoSize = True
        Me.chkFirstStep.Location = New System.Drawing.Point(342, 20)
        Me.chkFirstStep.Name = "chkFirstStep"
        Me.chkFirstStep.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkFirstStep.Size = New System.Drawing.Size(73, 17)
        Me.chkFirstStep.TabIndex = 55
        Me.chkFirstStep.Text = ":First Step"
        Me.chkFirstStep.UseVisualStyleBackColor = True
        '
        'txtNextStep
        '
        Me.txtNextStep.Enabled = False
        Me.txtNextStep.Location = New System.Drawing.Point(406, 46)
        Me.txtNextStep.Name = "txtNextStep"
        Me.txtNextStep.Size = New System.Drawing.Size(72, 20)
        Me.txtNextStep.TabIndex = 53
        Me.txtNextStep.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(343, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "Next Step:"
        '
        'txtErrorStep
        '
        Me.txtErrorStep.Enabled = False
        Me.txtErrorStep.Location = New System.Drawing.Point(406, 73)
        Me.txtErrorStep.Name = "txtErrorStep"
        Me.txtErrorStep.Size = New System.Drawing.Size(72, 20)
        Me.txtErrorStep.TabIndex = 51
        Me.txtErrorStep.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(343, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 13)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "Error Step:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Resource:"
        '
        'cbResource
        '
        Me.cbResource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResource.Enabled = False
        Me.cbResource.FormattingEnabled = True
        Me.cbResource.Location = New System.Drawing.Point(68, 69)
        Me.cbResource.Name = "cbResource"
        Me.cbResource.Size = New System.Drawing.Size(189, 21)
        Me.cbResource.TabIndex = 48
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Operation:"
        '
        'txtStepNo
        '
        Me.txtStepNo.Enabled = False
        Me.txtStepNo.Location = New System.Drawing.Point(39, 16)
        Me.txtStepNo.Name = "txtStepNo"
        Me.txtStepNo.Size = New System.Drawing.Size(72, 20)
        Me.txtStepNo.TabIndex = 47
        '
        'cbOperation
        '
        Me.cbOperation.ContextMenuStrip = Me.cmsOperations
        Me.cbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOperation.Enabled = False
        Me.cbOperation.FormattingEnabled = True
        Me.cbOperation.Location = New System.Drawing.Point(68, 42)
        Me.cbOperation.Name = "cbOperation"
        Me.cbOperation.Size = New System.Drawing.Size(189, 21)
        Me.cbOperation.TabIndex = 46
        '
        'cmsOperations
        '
        Me.cmsOperations.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllOperationsToolStripMenuItem})
        Me.cmsOperations.Name = "cmsOperations"
        Me.cmsOperations.ShowCheckMargin = True
        Me.cmsOperations.ShowImageMargin = False
        Me.cmsOperations.Size = New System.Drawing.Size(146, 26)
        '
        'AllOperationsToolStripMenuItem
        '
        Me.AllOperationsToolStripMenuItem.Name = "AllOperationsToolStripMenuItem"
        Me.AllOperationsToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.AllOperationsToolStripMenuItem.Text = "all operations"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "No.:"
        '
        'bttEdit
        '
        Me.bttEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEdit.Image = My.Resources.Resources.Edit_16x16
        Me.bttEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEdit.Location = New System.Drawing.Point(6, 584)
        Me.bttEdit.Name = "bttEdit"
        Me.bttEdit.Size = New System.Drawing.Size(52, 23)
        Me.bttEdit.TabIndex = 45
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
        Me.bttSave.Location = New System.Drawing.Point(64, 584)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 44
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'ShowWorkplans
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(945, 619)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(871, 615)
        Me.Name = "ShowWorkplans"
        Me.Text = "Work Plans"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.cmsWorkplans.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvSteps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxDetails.ResumeLayout(False)
        Me.GroupBoxDetails.PerformLayout()
        CType(Me.dgvParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxParameter.ResumeLayout(False)
        Me.GroupBoxParameter.PerformLayout()
        Me.cmsOperations.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lvWorkplan As System.Windows.Forms.ListView
    Friend WithEvents WPNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Description As System.Windows.Forms.ColumnHeader
    Friend WithEvents bttDelWorkplan As System.Windows.Forms.Button
    Friend WithEvents bttAddWorkplan As System.Windows.Forms.Button
    Friend WithEvents bttEdit As System.Windows.Forms.Button
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbWorkPlanType As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents cbWpType As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtWpDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtWpShort As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtWPNo As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvSteps As System.Windows.Forms.DataGridView
    Friend WithEvents bttDelStep As System.Windows.Forms.Button
    Friend WithEvents bttAddStep As System.Windows.Forms.Button
    Friend WithEvents GroupBoxDetails As System.Windows.Forms.GroupBox
    Friend WithEvents txtTransportTime As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents dgvParameter As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBoxParameter As System.Windows.Forms.GroupBox
    Friend WithEvents cbValue As System.Windows.Forms.ComboBox
    Friend WithEvents bttEditSelection As System.Windows.Forms.Button
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkFirstStep As System.Windows.Forms.CheckBox
    Friend WithEvents txtNextStep As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtErrorStep As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbResource As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtStepNo As System.Windows.Forms.TextBox
    Friend WithEvents cbOperation As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkLastStep As System.Windows.Forms.CheckBox
    Friend WithEvents chkErrorStep As System.Windows.Forms.CheckBox
    Friend WithEvents cmsOperations As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AllOperationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbPNo As System.Windows.Forms.ComboBox
    Friend WithEvents lPNo As System.Windows.Forms.Label
    Friend WithEvents cmsWorkplans As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bttSqlWrite As System.Windows.Forms.Button

End Class
