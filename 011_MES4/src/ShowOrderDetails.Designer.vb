<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowOrderDetails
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowOrderDetails))
        Me.tvPos = New System.Windows.Forms.TreeView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.dgvParameter = New System.Windows.Forms.DataGridView()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.dgvSteps = New System.Windows.Forms.DataGridView()
        Me.tAutoRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtWPNo = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtPallet = New System.Windows.Forms.TextBox()
        Me.cmBox = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtBoxTypeNo = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtCarrierId = New System.Windows.Forms.TextBox()
        Me.chkAutoRefresh = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtStep = New System.Windows.Forms.TextBox()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtPosDescription = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPosEnd = New System.Windows.Forms.TextBox()
        Me.txtPosStart = New System.Windows.Forms.TextBox()
        Me.txtPosPNo = New System.Windows.Forms.TextBox()
        Me.txtPosPlanedEnd = New System.Windows.Forms.TextBox()
        Me.txtPosPlanedStart = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.txtPlanedEnd = New System.Windows.Forms.TextBox()
        Me.txtPlanedStart = New System.Windows.Forms.TextBox()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.TxtCustomerName = New System.Windows.Forms.TextBox()
        Me.txtCNo = New System.Windows.Forms.TextBox()
        Me.txtONo = New System.Windows.Forms.TextBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.dgvParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dgvSteps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.cmBox.SuspendLayout()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvPos
        '
        Me.tvPos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvPos.HideSelection = False
        Me.tvPos.Location = New System.Drawing.Point(3, 16)
        Me.tvPos.Name = "tvPos"
        Me.tvPos.ShowNodeToolTips = True
        Me.tvPos.Size = New System.Drawing.Size(546, 215)
        Me.tvPos.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.tvPos)
        Me.GroupBox2.Location = New System.Drawing.Point(407, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(552, 234)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Positions"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.dgvParameter)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(287, 348)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Parameters"
        '
        'dgvParameter
        '
        Me.dgvParameter.AllowUserToAddRows = False
        Me.dgvParameter.AllowUserToDeleteRows = False
        Me.dgvParameter.AllowUserToResizeColumns = False
        Me.dgvParameter.AllowUserToResizeRows = False
        Me.dgvParameter.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgvParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvParameter.Enabled = False
        Me.dgvParameter.Location = New System.Drawing.Point(3, 16)
        Me.dgvParameter.MultiSelect = False
        Me.dgvParameter.Name = "dgvParameter"
        Me.dgvParameter.ReadOnly = True
        Me.dgvParameter.RowHeadersVisible = False
        Me.dgvParameter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvParameter.Size = New System.Drawing.Size(281, 329)
        Me.dgvParameter.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dgvSteps)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(660, 348)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Steps"
        '
        'dgvSteps
        '
        Me.dgvSteps.AllowUserToAddRows = False
        Me.dgvSteps.AllowUserToDeleteRows = False
        Me.dgvSteps.AllowUserToOrderColumns = True
        Me.dgvSteps.AllowUserToResizeColumns = False
        Me.dgvSteps.AllowUserToResizeRows = False
        Me.dgvSteps.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgvSteps.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.Format = "G"
        DataGridViewCellStyle4.NullValue = Nothing
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSteps.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvSteps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSteps.Location = New System.Drawing.Point(3, 16)
        Me.dgvSteps.Name = "dgvSteps"
        Me.dgvSteps.ReadOnly = True
        Me.dgvSteps.RowHeadersVisible = False
        Me.dgvSteps.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSteps.Size = New System.Drawing.Size(654, 329)
        Me.dgvSteps.TabIndex = 0
        '
        'tAutoRefresh
        '
        Me.tAutoRefresh.Interval = 500
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(951, 742)
        Me.SplitContainer1.SplitterDistance = 390
        Me.SplitContainer1.TabIndex = 30
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.txtWPNo)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.txtPallet)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.txtBoxTypeNo)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.txtCarrierId)
        Me.GroupBox3.Controls.Add(Me.chkAutoRefresh)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.txtState)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.txtStep)
        Me.GroupBox3.Controls.Add(Me.pbPart)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtPosDescription)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.txtPosEnd)
        Me.GroupBox3.Controls.Add(Me.txtPosStart)
        Me.GroupBox3.Controls.Add(Me.txtPosPNo)
        Me.GroupBox3.Controls.Add(Me.txtPosPlanedEnd)
        Me.GroupBox3.Controls.Add(Me.txtPosPlanedStart)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 240)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(951, 150)
        Me.GroupBox3.TabIndex = 32
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Details"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(188, 48)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(101, 13)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Work Plan (WPNo):"
        '
        'txtWPNo
        '
        Me.txtWPNo.Location = New System.Drawing.Point(293, 45)
        Me.txtWPNo.Name = "txtWPNo"
        Me.txtWPNo.ReadOnly = True
        Me.txtWPNo.Size = New System.Drawing.Size(137, 20)
        Me.txtWPNo.TabIndex = 36
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(789, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(36, 13)
        Me.Label17.TabIndex = 35
        Me.Label17.Text = "Pallet:"
        '
        'txtPallet
        '
        Me.txtPallet.ContextMenuStrip = Me.cmBox
        Me.txtPallet.Location = New System.Drawing.Point(878, 79)
        Me.txtPallet.Name = "txtPallet"
        Me.txtPallet.ReadOnly = True
        Me.txtPallet.Size = New System.Drawing.Size(51, 20)
        Me.txtPallet.TabIndex = 34
        '
        'cmBox
        '
        Me.cmBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetailsToolStripMenuItem})
        Me.cmBox.Name = "cmBox"
        Me.cmBox.Size = New System.Drawing.Size(110, 26)
        '
        'DetailsToolStripMenuItem
        '
        Me.DetailsToolStripMenuItem.Name = "DetailsToolStripMenuItem"
        Me.DetailsToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.DetailsToolStripMenuItem.Text = "Details"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(789, 53)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(83, 13)
        Me.Label18.TabIndex = 33
        Me.Label18.Text = "Box (Type/No.):"
        '
        'txtBoxTypeNo
        '
        Me.txtBoxTypeNo.Location = New System.Drawing.Point(878, 50)
        Me.txtBoxTypeNo.Name = "txtBoxTypeNo"
        Me.txtBoxTypeNo.ReadOnly = True
        Me.txtBoxTypeNo.Size = New System.Drawing.Size(51, 20)
        Me.txtBoxTypeNo.TabIndex = 32
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(789, 27)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(40, 13)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "Carrier:"
        '
        'txtCarrierId
        '
        Me.txtCarrierId.Location = New System.Drawing.Point(878, 24)
        Me.txtCarrierId.Name = "txtCarrierId"
        Me.txtCarrierId.ReadOnly = True
        Me.txtCarrierId.Size = New System.Drawing.Size(51, 20)
        Me.txtCarrierId.TabIndex = 30
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.AutoSize = True
        Me.chkAutoRefresh.Location = New System.Drawing.Point(789, 104)
        Me.chkAutoRefresh.Name = "chkAutoRefresh"
        Me.chkAutoRefresh.Size = New System.Drawing.Size(82, 17)
        Me.chkAutoRefresh.TabIndex = 29
        Me.chkAutoRefresh.Text = "auto refresh"
        Me.chkAutoRefresh.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(188, 126)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(35, 13)
        Me.Label16.TabIndex = 28
        Me.Label16.Text = "State:"
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(293, 123)
        Me.txtState.Name = "txtState"
        Me.txtState.ReadOnly = True
        Me.txtState.Size = New System.Drawing.Size(137, 20)
        Me.txtState.TabIndex = 27
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(188, 100)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 26
        Me.Label15.Text = "Actual step:"
        '
        'txtStep
        '
        Me.txtStep.Location = New System.Drawing.Point(293, 97)
        Me.txtStep.Name = "txtStep"
        Me.txtStep.ReadOnly = True
        Me.txtStep.Size = New System.Drawing.Size(137, 20)
        Me.txtStep.TabIndex = 25
        '
        'pbPart
        '
        Me.pbPart.Location = New System.Drawing.Point(12, 17)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(145, 108)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 24
        Me.pbPart.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(450, 105)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "End:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(188, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(63, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Description:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(450, 79)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(32, 13)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Start:"
        '
        'txtPosDescription
        '
        Me.txtPosDescription.Location = New System.Drawing.Point(293, 71)
        Me.txtPosDescription.Name = "txtPosDescription"
        Me.txtPosDescription.ReadOnly = True
        Me.txtPosDescription.Size = New System.Drawing.Size(137, 20)
        Me.txtPosDescription.TabIndex = 18
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(450, 53)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 13)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "Planed End:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(188, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Part Number (PNo):"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(450, 27)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "Planed Start:"
        '
        'txtPosEnd
        '
        Me.txtPosEnd.Location = New System.Drawing.Point(524, 102)
        Me.txtPosEnd.Name = "txtPosEnd"
        Me.txtPosEnd.ReadOnly = True
        Me.txtPosEnd.Size = New System.Drawing.Size(247, 20)
        Me.txtPosEnd.TabIndex = 19
        '
        'txtPosStart
        '
        Me.txtPosStart.Location = New System.Drawing.Point(524, 76)
        Me.txtPosStart.Name = "txtPosStart"
        Me.txtPosStart.ReadOnly = True
        Me.txtPosStart.Size = New System.Drawing.Size(247, 20)
        Me.txtPosStart.TabIndex = 18
        '
        'txtPosPNo
        '
        Me.txtPosPNo.Location = New System.Drawing.Point(293, 19)
        Me.txtPosPNo.Name = "txtPosPNo"
        Me.txtPosPNo.ReadOnly = True
        Me.txtPosPNo.Size = New System.Drawing.Size(137, 20)
        Me.txtPosPNo.TabIndex = 16
        '
        'txtPosPlanedEnd
        '
        Me.txtPosPlanedEnd.Location = New System.Drawing.Point(524, 50)
        Me.txtPosPlanedEnd.Name = "txtPosPlanedEnd"
        Me.txtPosPlanedEnd.ReadOnly = True
        Me.txtPosPlanedEnd.Size = New System.Drawing.Size(247, 20)
        Me.txtPosPlanedEnd.TabIndex = 17
        '
        'txtPosPlanedStart
        '
        Me.txtPosPlanedStart.Location = New System.Drawing.Point(524, 24)
        Me.txtPosPlanedStart.Name = "txtPosPlanedStart"
        Me.txtPosPlanedStart.ReadOnly = True
        Me.txtPosPlanedStart.Size = New System.Drawing.Size(247, 20)
        Me.txtPosPlanedStart.TabIndex = 16
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtEnd)
        Me.GroupBox1.Controls.Add(Me.txtStart)
        Me.GroupBox1.Controls.Add(Me.txtPlanedEnd)
        Me.GroupBox1.Controls.Add(Me.txtPlanedStart)
        Me.GroupBox1.Controls.Add(Me.txtCompany)
        Me.GroupBox1.Controls.Add(Me.TxtCustomerName)
        Me.GroupBox1.Controls.Add(Me.txtCNo)
        Me.GroupBox1.Controls.Add(Me.txtONo)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(401, 234)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Order Info"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 204)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "End:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 178)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Start:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Planed End:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 126)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Planed Start:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Company:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Customer Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Customer Number (CNo):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Order Number (ONo):"
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(136, 201)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.ReadOnly = True
        Me.txtEnd.Size = New System.Drawing.Size(247, 20)
        Me.txtEnd.TabIndex = 7
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(136, 175)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.ReadOnly = True
        Me.txtStart.Size = New System.Drawing.Size(247, 20)
        Me.txtStart.TabIndex = 6
        '
        'txtPlanedEnd
        '
        Me.txtPlanedEnd.Location = New System.Drawing.Point(136, 149)
        Me.txtPlanedEnd.Name = "txtPlanedEnd"
        Me.txtPlanedEnd.ReadOnly = True
        Me.txtPlanedEnd.Size = New System.Drawing.Size(247, 20)
        Me.txtPlanedEnd.TabIndex = 5
        '
        'txtPlanedStart
        '
        Me.txtPlanedStart.Location = New System.Drawing.Point(136, 123)
        Me.txtPlanedStart.Name = "txtPlanedStart"
        Me.txtPlanedStart.ReadOnly = True
        Me.txtPlanedStart.Size = New System.Drawing.Size(247, 20)
        Me.txtPlanedStart.TabIndex = 4
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(136, 97)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(247, 20)
        Me.txtCompany.TabIndex = 3
        '
        'TxtCustomerName
        '
        Me.TxtCustomerName.Location = New System.Drawing.Point(136, 71)
        Me.TxtCustomerName.Name = "TxtCustomerName"
        Me.TxtCustomerName.ReadOnly = True
        Me.TxtCustomerName.Size = New System.Drawing.Size(247, 20)
        Me.TxtCustomerName.TabIndex = 2
        '
        'txtCNo
        '
        Me.txtCNo.Location = New System.Drawing.Point(136, 45)
        Me.txtCNo.Name = "txtCNo"
        Me.txtCNo.ReadOnly = True
        Me.txtCNo.Size = New System.Drawing.Size(247, 20)
        Me.txtCNo.TabIndex = 1
        '
        'txtONo
        '
        Me.txtONo.Location = New System.Drawing.Point(136, 19)
        Me.txtONo.Name = "txtONo"
        Me.txtONo.ReadOnly = True
        Me.txtONo.Size = New System.Drawing.Size(247, 20)
        Me.txtONo.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox4)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox5)
        Me.SplitContainer2.Size = New System.Drawing.Size(951, 348)
        Me.SplitContainer2.SplitterDistance = 660
        Me.SplitContainer2.TabIndex = 0
        '
        'ShowOrderDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(951, 742)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ShowOrderDetails"
        Me.Text = "Show Order Details"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.dgvParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.dgvSteps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.cmBox.ResumeLayout(False)
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvPos As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvParameter As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSteps As System.Windows.Forms.DataGridView
    Friend WithEvents tAutoRefresh As System.Windows.Forms.Timer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents txtPlanedEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtPlanedStart As System.Windows.Forms.TextBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents TxtCustomerName As System.Windows.Forms.TextBox
    Friend WithEvents txtCNo As System.Windows.Forms.TextBox
    Friend WithEvents txtONo As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtStep As System.Windows.Forms.TextBox
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtPosDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPosEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtPosStart As System.Windows.Forms.TextBox
    Friend WithEvents txtPosPNo As System.Windows.Forms.TextBox
    Friend WithEvents txtPosPlanedEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtPosPlanedStart As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtPallet As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtBoxTypeNo As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtCarrierId As System.Windows.Forms.TextBox
    Friend WithEvents cmBox As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtWPNo As System.Windows.Forms.TextBox
End Class
