<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowResources
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowResources))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.bttDelResource = New System.Windows.Forms.Button()
        Me.bttAddResource = New System.Windows.Forms.Button()
        Me.tvRescource = New System.Windows.Forms.TreeView()
        Me.ilTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dgvTopologie = New System.Windows.Forms.DataGridView()
        Me.P = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Junction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Resource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cbTopology = New System.Windows.Forms.ComboBox()
        Me.pbTopology = New System.Windows.Forms.PictureBox()
        Me.chkBrowser = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtWebPage = New System.Windows.Forms.TextBox()
        Me.chkParallel = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbPlcType = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.bttEditBuffer = New System.Windows.Forms.Button()
        Me.bttEditOperation = New System.Windows.Forms.Button()
        Me.bttPicture = New System.Windows.Forms.Button()
        Me.txtPicture = New System.Windows.Forms.TextBox()
        Me.lPicture = New System.Windows.Forms.Label()
        Me.bttDeleteBuffer = New System.Windows.Forms.Button()
        Me.bttAddBuffer = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lvBuffers = New System.Windows.Forms.ListView()
        Me.BufNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Description = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Positions = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Type = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Zones = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BeltNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.bttEdit = New System.Windows.Forms.Button()
        Me.bttDeleteOperation = New System.Windows.Forms.Button()
        Me.bttAddOperation = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        Me.pbResource = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lvOperations = New System.Windows.Forms.ListView()
        Me.OpNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OpDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.WorkTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OffsetTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtResourceDescription = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtResourceName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtResourceId = New System.Windows.Forms.TextBox()
        Me.OpenFileDialogPicture = New System.Windows.Forms.OpenFileDialog()
        Me.cmsResource = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ilTopology = New System.Windows.Forms.ImageList(Me.components)
        Me.ElectricEnergy = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CompressedAir = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgvTopologie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTopology, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.pbResource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.cmsResource.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDelResource)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAddResource)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvRescource)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkBrowser)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label8)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtWebPage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkParallel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cbPlcType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEditBuffer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEditOperation)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttPicture)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtPicture)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lPicture)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttDeleteBuffer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttAddBuffer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttDeleteOperation)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttAddOperation)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pbResource)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtIPAddress)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtResourceDescription)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtResourceName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtResourceId)
        Me.SplitContainer1.Size = New System.Drawing.Size(945, 665)
        Me.SplitContainer1.SplitterDistance = 232
        Me.SplitContainer1.TabIndex = 0
        '
        'bttDelResource
        '
        Me.bttDelResource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelResource.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelResource.Enabled = False
        Me.bttDelResource.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelResource.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelResource.Location = New System.Drawing.Point(107, 630)
        Me.bttDelResource.Name = "bttDelResource"
        Me.bttDelResource.Size = New System.Drawing.Size(110, 23)
        Me.bttDelResource.TabIndex = 39
        Me.bttDelResource.Text = "Delete Resource"
        Me.bttDelResource.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelResource.UseVisualStyleBackColor = True
        '
        'bttAddResource
        '
        Me.bttAddResource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddResource.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddResource.Enabled = False
        Me.bttAddResource.Image = My.Resources.Resources.Add_16x16
        Me.bttAddResource.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddResource.Location = New System.Drawing.Point(3, 630)
        Me.bttAddResource.Name = "bttAddResource"
        Me.bttAddResource.Size = New System.Drawing.Size(98, 23)
        Me.bttAddResource.TabIndex = 38
        Me.bttAddResource.Text = "Add Resource"
        Me.bttAddResource.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddResource.UseVisualStyleBackColor = True
        '
        'tvRescource
        '
        Me.tvRescource.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvRescource.HideSelection = False
        Me.tvRescource.ImageIndex = 0
        Me.tvRescource.ImageList = Me.ilTreeView
        Me.tvRescource.Location = New System.Drawing.Point(0, 0)
        Me.tvRescource.Name = "tvRescource"
        Me.tvRescource.SelectedImageIndex = 0
        Me.tvRescource.Size = New System.Drawing.Size(229, 624)
        Me.tvRescource.TabIndex = 34
        '
        'ilTreeView
        '
        Me.ilTreeView.ImageStream = CType(resources.GetObject("ilTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTreeView.Images.SetKeyName(0, "nothing.png")
        Me.ilTreeView.Images.SetKeyName(1, "Configuration_24x24.png")
        Me.ilTreeView.Images.SetKeyName(2, "ListView_24x24.png")
        Me.ilTreeView.Images.SetKeyName(3, "Buffer_24x24.png")
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.dgvTopologie)
        Me.GroupBox3.Controls.Add(Me.cbTopology)
        Me.GroupBox3.Controls.Add(Me.pbTopology)
        Me.GroupBox3.Location = New System.Drawing.Point(292, 373)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(414, 251)
        Me.GroupBox3.TabIndex = 57
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Topology"
        '
        'dgvTopologie
        '
        Me.dgvTopologie.AllowUserToAddRows = False
        Me.dgvTopologie.AllowUserToDeleteRows = False
        Me.dgvTopologie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTopologie.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgvTopologie.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTopologie.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.P, Me.Junction, Me.Resource})
        Me.dgvTopologie.Enabled = False
        Me.dgvTopologie.GridColor = System.Drawing.SystemColors.ButtonHighlight
        Me.dgvTopologie.Location = New System.Drawing.Point(3, 136)
        Me.dgvTopologie.Name = "dgvTopologie"
        Me.dgvTopologie.ReadOnly = True
        Me.dgvTopologie.RowHeadersVisible = False
        Me.dgvTopologie.RowHeadersWidth = 40
        Me.dgvTopologie.Size = New System.Drawing.Size(405, 109)
        Me.dgvTopologie.TabIndex = 58
        '
        'P
        '
        Me.P.HeaderText = "Position (P)"
        Me.P.Name = "P"
        Me.P.ReadOnly = True
        Me.P.Width = 50
        '
        'Junction
        '
        Me.Junction.HeaderText = "Junction"
        Me.Junction.Name = "Junction"
        Me.Junction.ReadOnly = True
        Me.Junction.Width = 60
        '
        'Resource
        '
        Me.Resource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Resource.HeaderText = "Resource | Position"
        Me.Resource.Name = "Resource"
        Me.Resource.ReadOnly = True
        Me.Resource.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Resource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cbTopology
        '
        Me.cbTopology.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbTopology.Enabled = False
        Me.cbTopology.FormattingEnabled = True
        Me.cbTopology.Location = New System.Drawing.Point(196, 19)
        Me.cbTopology.Name = "cbTopology"
        Me.cbTopology.Size = New System.Drawing.Size(215, 21)
        Me.cbTopology.TabIndex = 57
        '
        'pbTopology
        '
        Me.pbTopology.Location = New System.Drawing.Point(6, 19)
        Me.pbTopology.Name = "pbTopology"
        Me.pbTopology.Size = New System.Drawing.Size(184, 111)
        Me.pbTopology.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbTopology.TabIndex = 56
        Me.pbTopology.TabStop = False
        '
        'chkBrowser
        '
        Me.chkBrowser.AutoSize = True
        Me.chkBrowser.Location = New System.Drawing.Point(595, 61)
        Me.chkBrowser.Name = "chkBrowser"
        Me.chkBrowser.Size = New System.Drawing.Size(15, 14)
        Me.chkBrowser.TabIndex = 55
        Me.chkBrowser.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(505, 61)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 54
        Me.Label8.Text = "Default Browser:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Web page:"
        '
        'txtWebPage
        '
        Me.txtWebPage.Location = New System.Drawing.Point(79, 58)
        Me.txtWebPage.Name = "txtWebPage"
        Me.txtWebPage.Size = New System.Drawing.Size(420, 20)
        Me.txtWebPage.TabIndex = 52
        '
        'chkParallel
        '
        Me.chkParallel.AutoSize = True
        Me.chkParallel.Location = New System.Drawing.Point(609, 35)
        Me.chkParallel.Name = "chkParallel"
        Me.chkParallel.Size = New System.Drawing.Size(15, 14)
        Me.chkParallel.TabIndex = 51
        Me.chkParallel.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(505, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Parallel Processing:"
        '
        'cbPlcType
        '
        Me.cbPlcType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlcType.Enabled = False
        Me.cbPlcType.FormattingEnabled = True
        Me.cbPlcType.Location = New System.Drawing.Point(548, 5)
        Me.cbPlcType.Name = "cbPlcType"
        Me.cbPlcType.Size = New System.Drawing.Size(121, 21)
        Me.cbPlcType.TabIndex = 49
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(485, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 13)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "PLC Type:"
        '
        'bttEditBuffer
        '
        Me.bttEditBuffer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttEditBuffer.Enabled = False
        Me.bttEditBuffer.Image = CType(resources.GetObject("bttEditBuffer.Image"), System.Drawing.Image)
        Me.bttEditBuffer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEditBuffer.Location = New System.Drawing.Point(11, 202)
        Me.bttEditBuffer.Name = "bttEditBuffer"
        Me.bttEditBuffer.Size = New System.Drawing.Size(97, 23)
        Me.bttEditBuffer.TabIndex = 46
        Me.bttEditBuffer.Text = "Edit Buffer"
        Me.bttEditBuffer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttEditBuffer.UseVisualStyleBackColor = True
        '
        'bttEditOperation
        '
        Me.bttEditOperation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttEditOperation.Enabled = False
        Me.bttEditOperation.Image = My.Resources.Resources.Edit_16x16
        Me.bttEditOperation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEditOperation.Location = New System.Drawing.Point(11, 344)
        Me.bttEditOperation.Name = "bttEditOperation"
        Me.bttEditOperation.Size = New System.Drawing.Size(97, 23)
        Me.bttEditOperation.TabIndex = 45
        Me.bttEditOperation.Text = "Edit Operation"
        Me.bttEditOperation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttEditOperation.UseVisualStyleBackColor = True
        '
        'bttPicture
        '
        Me.bttPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttPicture.Enabled = False
        Me.bttPicture.Location = New System.Drawing.Point(203, 595)
        Me.bttPicture.Name = "bttPicture"
        Me.bttPicture.Size = New System.Drawing.Size(75, 23)
        Me.bttPicture.TabIndex = 44
        Me.bttPicture.Text = "Picture"
        Me.bttPicture.UseVisualStyleBackColor = True
        Me.bttPicture.Visible = False
        '
        'txtPicture
        '
        Me.txtPicture.Enabled = False
        Me.txtPicture.Location = New System.Drawing.Point(67, 392)
        Me.txtPicture.Multiline = True
        Me.txtPicture.Name = "txtPicture"
        Me.txtPicture.Size = New System.Drawing.Size(203, 35)
        Me.txtPicture.TabIndex = 43
        Me.txtPicture.Visible = False
        '
        'lPicture
        '
        Me.lPicture.AutoSize = True
        Me.lPicture.Location = New System.Drawing.Point(18, 392)
        Me.lPicture.Name = "lPicture"
        Me.lPicture.Size = New System.Drawing.Size(43, 13)
        Me.lPicture.TabIndex = 42
        Me.lPicture.Text = "Picture:"
        Me.lPicture.Visible = False
        '
        'bttDeleteBuffer
        '
        Me.bttDeleteBuffer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDeleteBuffer.Enabled = False
        Me.bttDeleteBuffer.Image = My.Resources.Resources.Delete_16x16
        Me.bttDeleteBuffer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDeleteBuffer.Location = New System.Drawing.Point(203, 202)
        Me.bttDeleteBuffer.Name = "bttDeleteBuffer"
        Me.bttDeleteBuffer.Size = New System.Drawing.Size(95, 23)
        Me.bttDeleteBuffer.TabIndex = 40
        Me.bttDeleteBuffer.Text = "Delete Buffer"
        Me.bttDeleteBuffer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDeleteBuffer.UseVisualStyleBackColor = True
        '
        'bttAddBuffer
        '
        Me.bttAddBuffer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddBuffer.Enabled = False
        Me.bttAddBuffer.Image = My.Resources.Resources.Add_16x16
        Me.bttAddBuffer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddBuffer.Location = New System.Drawing.Point(114, 202)
        Me.bttAddBuffer.Name = "bttAddBuffer"
        Me.bttAddBuffer.Size = New System.Drawing.Size(83, 23)
        Me.bttAddBuffer.TabIndex = 39
        Me.bttAddBuffer.Text = "Add Buffer"
        Me.bttAddBuffer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddBuffer.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lvBuffers)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 84)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(695, 115)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Buffer"
        '
        'lvBuffers
        '
        Me.lvBuffers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.BufNo, Me.Description, Me.Positions, Me.Type, Me.Zones, Me.BeltNo})
        Me.lvBuffers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBuffers.FullRowSelect = True
        Me.lvBuffers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvBuffers.HideSelection = False
        Me.lvBuffers.Location = New System.Drawing.Point(3, 16)
        Me.lvBuffers.MultiSelect = False
        Me.lvBuffers.Name = "lvBuffers"
        Me.lvBuffers.Size = New System.Drawing.Size(689, 96)
        Me.lvBuffers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvBuffers.TabIndex = 0
        Me.lvBuffers.UseCompatibleStateImageBehavior = False
        Me.lvBuffers.View = System.Windows.Forms.View.Details
        '
        'BufNo
        '
        Me.BufNo.Text = "No."
        '
        'Description
        '
        Me.Description.Text = "Description"
        Me.Description.Width = 190
        '
        'Positions
        '
        Me.Positions.Text = "Positions"
        '
        'Type
        '
        Me.Type.Text = "Type"
        '
        'Zones
        '
        Me.Zones.Text = "Possible Parts"
        Me.Zones.Width = 254
        '
        'BeltNo
        '
        Me.BeltNo.Text = "BeltNo"
        Me.BeltNo.Width = 40
        '
        'bttEdit
        '
        Me.bttEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEdit.Enabled = False
        Me.bttEdit.Image = My.Resources.Resources.Edit_16x16
        Me.bttEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEdit.Location = New System.Drawing.Point(9, 630)
        Me.bttEdit.Name = "bttEdit"
        Me.bttEdit.Size = New System.Drawing.Size(52, 23)
        Me.bttEdit.TabIndex = 38
        Me.bttEdit.Text = "Edit"
        Me.bttEdit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttEdit.UseVisualStyleBackColor = True
        '
        'bttDeleteOperation
        '
        Me.bttDeleteOperation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDeleteOperation.Enabled = False
        Me.bttDeleteOperation.Image = My.Resources.Resources.Delete_16x16
        Me.bttDeleteOperation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDeleteOperation.Location = New System.Drawing.Point(216, 344)
        Me.bttDeleteOperation.Name = "bttDeleteOperation"
        Me.bttDeleteOperation.Size = New System.Drawing.Size(110, 23)
        Me.bttDeleteOperation.TabIndex = 37
        Me.bttDeleteOperation.Text = "Delete Operation"
        Me.bttDeleteOperation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDeleteOperation.UseVisualStyleBackColor = True
        '
        'bttAddOperation
        '
        Me.bttAddOperation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddOperation.Enabled = False
        Me.bttAddOperation.Image = My.Resources.Resources.Add_16x16
        Me.bttAddOperation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddOperation.Location = New System.Drawing.Point(112, 344)
        Me.bttAddOperation.Name = "bttAddOperation"
        Me.bttAddOperation.Size = New System.Drawing.Size(98, 23)
        Me.bttAddOperation.TabIndex = 36
        Me.bttAddOperation.Text = "Add Operation"
        Me.bttAddOperation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddOperation.UseVisualStyleBackColor = True
        '
        'bttSave
        '
        Me.bttSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttSave.Enabled = False
        Me.bttSave.Image = My.Resources.Resources.Save_16x16
        Me.bttSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttSave.Location = New System.Drawing.Point(67, 630)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 35
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'pbResource
        '
        Me.pbResource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbResource.Location = New System.Drawing.Point(9, 373)
        Me.pbResource.Name = "pbResource"
        Me.pbResource.Size = New System.Drawing.Size(277, 251)
        Me.pbResource.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbResource.TabIndex = 33
        Me.pbResource.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lvOperations)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 231)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(697, 110)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Operations"
        '
        'lvOperations
        '
        Me.lvOperations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.OpNo, Me.OpDescription, Me.WorkTime, Me.OffsetTime, Me.ElectricEnergy, Me.CompressedAir})
        Me.lvOperations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvOperations.FullRowSelect = True
        Me.lvOperations.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvOperations.HideSelection = False
        Me.lvOperations.Location = New System.Drawing.Point(3, 16)
        Me.lvOperations.MultiSelect = False
        Me.lvOperations.Name = "lvOperations"
        Me.lvOperations.Size = New System.Drawing.Size(691, 91)
        Me.lvOperations.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvOperations.TabIndex = 1
        Me.lvOperations.UseCompatibleStateImageBehavior = False
        Me.lvOperations.View = System.Windows.Forms.View.Details
        '
        'OpNo
        '
        Me.OpNo.Text = "No."
        '
        'OpDescription
        '
        Me.OpDescription.Text = "Description"
        Me.OpDescription.Width = 190
        '
        'WorkTime
        '
        Me.WorkTime.Text = "Work Time [s]"
        Me.WorkTime.Width = 79
        '
        'OffsetTime
        '
        Me.OffsetTime.Text = "Offset Time [s]"
        Me.OffsetTime.Width = 85
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(276, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "IP Address:"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(343, 6)
        Me.txtIPAddress.MaxLength = 15
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(136, 20)
        Me.txtIPAddress.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Description:"
        '
        'txtResourceDescription
        '
        Me.txtResourceDescription.Location = New System.Drawing.Point(78, 32)
        Me.txtResourceDescription.MaxLength = 69
        Me.txtResourceDescription.Name = "txtResourceDescription"
        Me.txtResourceDescription.Size = New System.Drawing.Size(421, 20)
        Me.txtResourceDescription.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(93, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Name:"
        '
        'txtResourceName
        '
        Me.txtResourceName.Location = New System.Drawing.Point(137, 6)
        Me.txtResourceName.MaxLength = 20
        Me.txtResourceName.Name = "txtResourceName"
        Me.txtResourceName.Size = New System.Drawing.Size(133, 20)
        Me.txtResourceName.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Id:"
        '
        'txtResourceId
        '
        Me.txtResourceId.Location = New System.Drawing.Point(31, 6)
        Me.txtResourceId.MaxLength = 6
        Me.txtResourceId.Name = "txtResourceId"
        Me.txtResourceId.Size = New System.Drawing.Size(54, 20)
        Me.txtResourceId.TabIndex = 24
        '
        'OpenFileDialogPicture
        '
        Me.OpenFileDialogPicture.Filter = "Pictures|*.png; *.jpg; *.gif; *.bmp; *.wmf"
        '
        'cmsResource
        '
        Me.cmsResource.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.cmsResource.Name = "cmsResource"
        Me.cmsResource.Size = New System.Drawing.Size(103, 26)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ilTopology
        '
        Me.ilTopology.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilTopology.ImageSize = New System.Drawing.Size(32, 32)
        Me.ilTopology.TransparentColor = System.Drawing.Color.Transparent
        '
        'ElectricEnergy
        '
        Me.ElectricEnergy.Text = "Electric Energy [1/10 mW]"
        Me.ElectricEnergy.Width = 140
        '
        'CompressedAir
        '
        Me.CompressedAir.Text = "Compressed Air [mNl]"
        Me.CompressedAir.Width = 114
        '
        'ShowResources
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(945, 665)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(961, 703)
        Me.Name = "ShowResources"
        Me.Text = "Resources"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.dgvTopologie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTopology, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.pbResource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.cmsResource.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvRescource As System.Windows.Forms.TreeView
    Friend WithEvents pbResource As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtResourceDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtResourceName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtResourceId As System.Windows.Forms.TextBox
    Friend WithEvents ilTreeView As System.Windows.Forms.ImageList
    Friend WithEvents bttDeleteOperation As System.Windows.Forms.Button
    Friend WithEvents bttAddOperation As System.Windows.Forms.Button
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents bttEdit As System.Windows.Forms.Button
    Friend WithEvents bttDeleteBuffer As System.Windows.Forms.Button
    Friend WithEvents bttAddBuffer As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lvBuffers As System.Windows.Forms.ListView
    Friend WithEvents BufNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Description As System.Windows.Forms.ColumnHeader
    Friend WithEvents Type As System.Windows.Forms.ColumnHeader
    Friend WithEvents Zones As System.Windows.Forms.ColumnHeader
    Friend WithEvents lPicture As System.Windows.Forms.Label
    Friend WithEvents txtPicture As System.Windows.Forms.TextBox
    Friend WithEvents bttPicture As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialogPicture As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Positions As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvOperations As System.Windows.Forms.ListView
    Friend WithEvents OpNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents WorkTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents bttDelResource As System.Windows.Forms.Button
    Friend WithEvents bttAddResource As System.Windows.Forms.Button
    Friend WithEvents bttEditOperation As System.Windows.Forms.Button
    Friend WithEvents bttEditBuffer As System.Windows.Forms.Button
    Friend WithEvents cbPlcType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkParallel As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents OffsetTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents BeltNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtWebPage As System.Windows.Forms.TextBox
    Friend WithEvents chkBrowser As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmsResource As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbTopology As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvTopologie As System.Windows.Forms.DataGridView
    Friend WithEvents cbTopology As System.Windows.Forms.ComboBox
    Friend WithEvents ilTopology As System.Windows.Forms.ImageList
    Friend WithEvents P As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Junction As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Resource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ElectricEnergy As System.Windows.Forms.ColumnHeader
    Friend WithEvents CompressedAir As System.Windows.Forms.ColumnHeader
End Class
