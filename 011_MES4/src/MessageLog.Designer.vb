Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageLog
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
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessageLog))
        Me.dgvMLog = New System.Windows.Forms.DataGridView()
        Me.bttClear = New System.Windows.Forms.Button()
        CType(Me.dgvMLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvMLog
        '
        Me.dgvMLog.AllowUserToAddRows = False
        Me.dgvMLog.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.NullValue = Nothing
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMLog.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvMLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMLog.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvMLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMLog.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgvMLog.Location = New System.Drawing.Point(0, 0)
        Me.dgvMLog.MultiSelect = False
        Me.dgvMLog.Name = "dgvMLog"
        Me.dgvMLog.ReadOnly = True
        Me.dgvMLog.RowHeadersVisible = False
        Me.dgvMLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvMLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMLog.ShowCellErrors = False
        Me.dgvMLog.ShowCellToolTips = False
        Me.dgvMLog.ShowEditingIcon = False
        Me.dgvMLog.ShowRowErrors = False
        Me.dgvMLog.Size = New System.Drawing.Size(565, 305)
        Me.dgvMLog.TabIndex = 0
        '
        'bttClear
        '
        Me.bttClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttClear.Location = New System.Drawing.Point(478, 311)
        Me.bttClear.Name = "bttClear"
        Me.bttClear.Size = New System.Drawing.Size(75, 23)
        Me.bttClear.TabIndex = 1
        Me.bttClear.Text = "Clear"
        Me.bttClear.UseVisualStyleBackColor = True
        '
        'MessageLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(565, 346)
        Me.Controls.Add(Me.bttClear)
        Me.Controls.Add(Me.dgvMLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MessageLog"
        Me.Text = "Messages"
        CType(Me.dgvMLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvMLog As System.Windows.Forms.DataGridView
    Friend WithEvents bttClear As System.Windows.Forms.Button
End Class
