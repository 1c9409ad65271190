<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowTcpConnections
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
        Me.components = New System.ComponentModel.Container
        Me.dgvTcpMessages = New System.Windows.Forms.DataGridView
        Me.dgvTcpStates = New System.Windows.Forms.DataGridView
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        CType(Me.dgvTcpMessages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTcpStates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvTcpMessages
        '
        Me.dgvTcpMessages.AllowUserToAddRows = False
        Me.dgvTcpMessages.AllowUserToDeleteRows = False
        Me.dgvTcpMessages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTcpMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvTcpMessages.Location = New System.Drawing.Point(3, 16)
        Me.dgvTcpMessages.MultiSelect = False
        Me.dgvTcpMessages.Name = "dgvTcpMessages"
        Me.dgvTcpMessages.ReadOnly = True
        Me.dgvTcpMessages.RowHeadersVisible = False
        Me.dgvTcpMessages.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgvTcpMessages.ShowCellToolTips = False
        Me.dgvTcpMessages.ShowEditingIcon = False
        Me.dgvTcpMessages.Size = New System.Drawing.Size(237, 374)
        Me.dgvTcpMessages.StandardTab = True
        Me.dgvTcpMessages.TabIndex = 1
        '
        'dgvTcpStates
        '
        Me.dgvTcpStates.AllowUserToAddRows = False
        Me.dgvTcpStates.AllowUserToDeleteRows = False
        Me.dgvTcpStates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTcpStates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvTcpStates.Location = New System.Drawing.Point(3, 16)
        Me.dgvTcpStates.MultiSelect = False
        Me.dgvTcpStates.Name = "dgvTcpStates"
        Me.dgvTcpStates.ReadOnly = True
        Me.dgvTcpStates.RowHeadersVisible = False
        Me.dgvTcpStates.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgvTcpStates.ShowCellToolTips = False
        Me.dgvTcpStates.ShowEditingIcon = False
        Me.dgvTcpStates.Size = New System.Drawing.Size(232, 374)
        Me.dgvTcpStates.StandardTab = True
        Me.dgvTcpStates.TabIndex = 2
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 250
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Size = New System.Drawing.Size(485, 393)
        Me.SplitContainer1.SplitterDistance = 243
        Me.SplitContainer1.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvTcpMessages)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(243, 393)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Messages"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dgvTcpStates)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(238, 393)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "States"
        '
        'ShowTcpConnections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 393)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ShowTcpConnections"
        Me.ShowIcon = False
        Me.Text = "Connections"
        CType(Me.dgvTcpMessages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTcpStates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvTcpMessages As System.Windows.Forms.DataGridView
    Friend WithEvents dgvTcpStates As System.Windows.Forms.DataGridView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
