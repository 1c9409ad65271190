<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowBuffer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowBuffer))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvBuffers = New System.Windows.Forms.TreeView()
        Me.ilTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.bttLoad = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        Me.dgvBuffer = New System.Windows.Forms.DataGridView()
        Me.cmsBuffer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OrderDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UtilityDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sfdBuffer = New System.Windows.Forms.SaveFileDialog()
        Me.ofdBuffer = New System.Windows.Forms.OpenFileDialog()
        Me.cmsTreeView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToWatchWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvBuffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsBuffer.SuspendLayout()
        Me.cmsTreeView.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvBuffers)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttLoad)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvBuffer)
        Me.SplitContainer1.Size = New System.Drawing.Size(861, 682)
        Me.SplitContainer1.SplitterDistance = 224
        Me.SplitContainer1.TabIndex = 0
        '
        'tvBuffers
        '
        Me.tvBuffers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvBuffers.HideSelection = False
        Me.tvBuffers.ImageIndex = 0
        Me.tvBuffers.ImageList = Me.ilTreeView
        Me.tvBuffers.Location = New System.Drawing.Point(0, 0)
        Me.tvBuffers.Name = "tvBuffers"
        Me.tvBuffers.SelectedImageIndex = 0
        Me.tvBuffers.ShowNodeToolTips = True
        Me.tvBuffers.Size = New System.Drawing.Size(224, 682)
        Me.tvBuffers.TabIndex = 0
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
        'bttLoad
        '
        Me.bttLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttLoad.Image = My.Resources.Resources.Save_16x16
        Me.bttLoad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttLoad.Location = New System.Drawing.Point(3, 647)
        Me.bttLoad.Name = "bttLoad"
        Me.bttLoad.Size = New System.Drawing.Size(55, 23)
        Me.bttLoad.TabIndex = 40
        Me.bttLoad.Text = "Load"
        Me.bttLoad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttLoad.UseVisualStyleBackColor = True
        '
        'bttSave
        '
        Me.bttSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttSave.Image = My.Resources.Resources.Save_16x16
        Me.bttSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttSave.Location = New System.Drawing.Point(64, 647)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 39
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'dgvBuffer
        '
        Me.dgvBuffer.AllowUserToAddRows = False
        Me.dgvBuffer.AllowUserToDeleteRows = False
        Me.dgvBuffer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvBuffer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBuffer.ContextMenuStrip = Me.cmsBuffer
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Format = "G"
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvBuffer.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvBuffer.Location = New System.Drawing.Point(2, 3)
        Me.dgvBuffer.Name = "dgvBuffer"
        Me.dgvBuffer.ReadOnly = True
        Me.dgvBuffer.RowHeadersVisible = False
        Me.dgvBuffer.RowTemplate.Height = 44
        Me.dgvBuffer.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvBuffer.Size = New System.Drawing.Size(628, 638)
        Me.dgvBuffer.TabIndex = 0
        '
        'cmsBuffer
        '
        Me.cmsBuffer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem, Me.ClearToolStripMenuItem, Me.ToolStripSeparator1, Me.OrderDetailsToolStripMenuItem, Me.UtilityDetailsToolStripMenuItem})
        Me.cmsBuffer.Name = "cmsBuffer"
        Me.cmsBuffer.Size = New System.Drawing.Size(144, 98)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(140, 6)
        '
        'OrderDetailsToolStripMenuItem
        '
        Me.OrderDetailsToolStripMenuItem.Name = "OrderDetailsToolStripMenuItem"
        Me.OrderDetailsToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.OrderDetailsToolStripMenuItem.Text = "Order Details"
        '
        'UtilityDetailsToolStripMenuItem
        '
        Me.UtilityDetailsToolStripMenuItem.Name = "UtilityDetailsToolStripMenuItem"
        Me.UtilityDetailsToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.UtilityDetailsToolStripMenuItem.Text = "Utility Details"
        '
        'sfdBuffer
        '
        Me.sfdBuffer.DefaultExt = "xml"
        '
        'cmsTreeView
        '
        Me.cmsTreeView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToWatchWindowToolStripMenuItem})
        Me.cmsTreeView.Name = "cmsTreeView"
        Me.cmsTreeView.Size = New System.Drawing.Size(169, 26)
        '
        'ToWatchWindowToolStripMenuItem
        '
        Me.ToWatchWindowToolStripMenuItem.Name = "ToWatchWindowToolStripMenuItem"
        Me.ToWatchWindowToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ToWatchWindowToolStripMenuItem.Text = "To watch window"
        '
        'ShowBuffer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(861, 682)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ShowBuffer"
        Me.Text = "Buffers"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvBuffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsBuffer.ResumeLayout(False)
        Me.cmsTreeView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvBuffers As System.Windows.Forms.TreeView
    Friend WithEvents dgvBuffer As System.Windows.Forms.DataGridView
    Friend WithEvents ilTreeView As System.Windows.Forms.ImageList
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents bttLoad As System.Windows.Forms.Button
    Friend WithEvents cmsBuffer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sfdBuffer As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ofdBuffer As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OrderDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UtilityDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsTreeView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToWatchWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
