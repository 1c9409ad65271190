<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowUtilities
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowUtilities))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.tvUtilitys = New System.Windows.Forms.TreeView()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.dgvUtility = New System.Windows.Forms.DataGridView()
        Me.cmsUtility = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OrderDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvPositions = New System.Windows.Forms.DataGridView()
        Me.cmsPosition = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OrderDetailsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvUtility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsUtility.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvPositions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsPosition.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.pbPart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvUtilitys)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Splitter1)
        Me.SplitContainer1.Size = New System.Drawing.Size(782, 624)
        Me.SplitContainer1.SplitterDistance = 243
        Me.SplitContainer1.TabIndex = 2
        '
        'pbPart
        '
        Me.pbPart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPart.Location = New System.Drawing.Point(0, 367)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(240, 257)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 1
        Me.pbPart.TabStop = False
        '
        'tvUtilitys
        '
        Me.tvUtilitys.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvUtilitys.HideSelection = False
        Me.tvUtilitys.Location = New System.Drawing.Point(0, 0)
        Me.tvUtilitys.Name = "tvUtilitys"
        Me.tvUtilitys.ShowNodeToolTips = True
        Me.tvUtilitys.Size = New System.Drawing.Size(243, 361)
        Me.tvUtilitys.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgvUtility)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer2.Size = New System.Drawing.Size(532, 624)
        Me.SplitContainer2.SplitterDistance = 370
        Me.SplitContainer2.TabIndex = 2
        '
        'dgvUtility
        '
        Me.dgvUtility.AllowUserToAddRows = False
        Me.dgvUtility.AllowUserToDeleteRows = False
        Me.dgvUtility.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvUtility.ColumnHeadersHeight = 22
        Me.dgvUtility.ContextMenuStrip = Me.cmsUtility
        Me.dgvUtility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvUtility.Location = New System.Drawing.Point(0, 0)
        Me.dgvUtility.MultiSelect = False
        Me.dgvUtility.Name = "dgvUtility"
        Me.dgvUtility.ReadOnly = True
        Me.dgvUtility.RowHeadersVisible = False
        Me.dgvUtility.RowTemplate.Height = 44
        Me.dgvUtility.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvUtility.Size = New System.Drawing.Size(532, 370)
        Me.dgvUtility.TabIndex = 2
        '
        'cmsUtility
        '
        Me.cmsUtility.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearToolStripMenuItem, Me.FillToolStripMenuItem, Me.EditToolStripMenuItem1, Me.ToolStripSeparator1, Me.OrderDetailsToolStripMenuItem})
        Me.cmsUtility.Name = "cmsUtility"
        Me.cmsUtility.Size = New System.Drawing.Size(143, 98)
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'FillToolStripMenuItem
        '
        Me.FillToolStripMenuItem.Name = "FillToolStripMenuItem"
        Me.FillToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.FillToolStripMenuItem.Text = "Fill"
        '
        'EditToolStripMenuItem1
        '
        Me.EditToolStripMenuItem1.Name = "EditToolStripMenuItem1"
        Me.EditToolStripMenuItem1.Size = New System.Drawing.Size(142, 22)
        Me.EditToolStripMenuItem1.Text = "Edit"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(139, 6)
        '
        'OrderDetailsToolStripMenuItem
        '
        Me.OrderDetailsToolStripMenuItem.Name = "OrderDetailsToolStripMenuItem"
        Me.OrderDetailsToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.OrderDetailsToolStripMenuItem.Text = "Order Details"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvPositions)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(532, 250)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Positions"
        '
        'dgvPositions
        '
        Me.dgvPositions.AllowUserToAddRows = False
        Me.dgvPositions.AllowUserToDeleteRows = False
        Me.dgvPositions.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvPositions.ColumnHeadersHeight = 22
        Me.dgvPositions.ContextMenuStrip = Me.cmsPosition
        Me.dgvPositions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPositions.Location = New System.Drawing.Point(3, 16)
        Me.dgvPositions.MultiSelect = False
        Me.dgvPositions.Name = "dgvPositions"
        Me.dgvPositions.ReadOnly = True
        Me.dgvPositions.RowHeadersVisible = False
        Me.dgvPositions.RowTemplate.Height = 44
        Me.dgvPositions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPositions.Size = New System.Drawing.Size(526, 231)
        Me.dgvPositions.TabIndex = 2
        '
        'cmsPosition
        '
        Me.cmsPosition.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OrderDetailsToolStripMenuItem1, Me.ToolStripSeparator2, Me.EditToolStripMenuItem})
        Me.cmsPosition.Name = "cmsPosition"
        Me.cmsPosition.Size = New System.Drawing.Size(153, 76)
        '
        'OrderDetailsToolStripMenuItem1
        '
        Me.OrderDetailsToolStripMenuItem1.Name = "OrderDetailsToolStripMenuItem1"
        Me.OrderDetailsToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.OrderDetailsToolStripMenuItem1.Text = "Order Details"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(149, 6)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 624)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'ShowUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 624)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(798, 662)
        Me.Name = "ShowUtilities"
        Me.Text = "Utilities"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvUtility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsUtility.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvPositions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsPosition.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvUtilitys As System.Windows.Forms.TreeView
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents dgvUtility As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgvPositions As System.Windows.Forms.DataGridView
    Friend WithEvents cmsUtility As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OrderDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsPosition As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OrderDetailsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FillToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
End Class
