<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowResourcesStates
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowResourcesStates))
        Me.dgvStates = New System.Windows.Forms.DataGridView()
        Me.cmStates = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenWebPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvStates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmStates.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvStates
        '
        Me.dgvStates.AllowUserToAddRows = False
        Me.dgvStates.AllowUserToDeleteRows = False
        Me.dgvStates.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStates.ContextMenuStrip = Me.cmStates
        Me.dgvStates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvStates.Location = New System.Drawing.Point(0, 0)
        Me.dgvStates.MultiSelect = False
        Me.dgvStates.Name = "dgvStates"
        Me.dgvStates.ReadOnly = True
        Me.dgvStates.RowHeadersVisible = False
        Me.dgvStates.RowTemplate.Height = 44
        Me.dgvStates.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStates.Size = New System.Drawing.Size(962, 536)
        Me.dgvStates.TabIndex = 1
        '
        'cmStates
        '
        Me.cmStates.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenWebPageToolStripMenuItem})
        Me.cmStates.Name = "cmStates"
        Me.cmStates.Size = New System.Drawing.Size(158, 48)
        '
        'OpenWebPageToolStripMenuItem
        '
        Me.OpenWebPageToolStripMenuItem.Name = "OpenWebPageToolStripMenuItem"
        Me.OpenWebPageToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.OpenWebPageToolStripMenuItem.Text = "Open web page"
        '
        'ShowResourcesStates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(962, 536)
        Me.Controls.Add(Me.dgvStates)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ShowResourcesStates"
        Me.Text = "Resources"
        CType(Me.dgvStates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmStates.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvStates As System.Windows.Forms.DataGridView
    Friend WithEvents cmStates As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenWebPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
