<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlanningOrders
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlanningOrders))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtPlanedEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtPlanedStart = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtOPos = New System.Windows.Forms.TextBox()
        Me.txtONo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.dgvOrdersPos = New System.Windows.Forms.DataGridView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvOrdersPos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dtPlanedEnd)
        Me.GroupBox1.Controls.Add(Me.dtPlanedStart)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtOPos)
        Me.GroupBox1.Controls.Add(Me.txtONo)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(558, 67)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Details"
        '
        'dtPlanedEnd
        '
        Me.dtPlanedEnd.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtPlanedEnd.Enabled = False
        Me.dtPlanedEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPlanedEnd.Location = New System.Drawing.Point(235, 39)
        Me.dtPlanedEnd.Name = "dtPlanedEnd"
        Me.dtPlanedEnd.ShowUpDown = True
        Me.dtPlanedEnd.Size = New System.Drawing.Size(159, 20)
        Me.dtPlanedEnd.TabIndex = 10
        Me.dtPlanedEnd.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'dtPlanedStart
        '
        Me.dtPlanedStart.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtPlanedStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPlanedStart.Location = New System.Drawing.Point(235, 13)
        Me.dtPlanedStart.Name = "dtPlanedStart"
        Me.dtPlanedStart.ShowUpDown = True
        Me.dtPlanedStart.Size = New System.Drawing.Size(159, 20)
        Me.dtPlanedStart.TabIndex = 9
        Me.dtPlanedStart.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(164, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Planed End:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(164, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Planed Start:"
        '
        'txtOPos
        '
        Me.txtOPos.Location = New System.Drawing.Point(88, 39)
        Me.txtOPos.Name = "txtOPos"
        Me.txtOPos.ReadOnly = True
        Me.txtOPos.Size = New System.Drawing.Size(70, 20)
        Me.txtOPos.TabIndex = 3
        '
        'txtONo
        '
        Me.txtONo.Location = New System.Drawing.Point(88, 13)
        Me.txtONo.Name = "txtONo"
        Me.txtONo.ReadOnly = True
        Me.txtONo.Size = New System.Drawing.Size(70, 20)
        Me.txtONo.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Order Position:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Order Number:"
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(486, 76)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 30
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(405, 76)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 29
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'dgvOrdersPos
        '
        Me.dgvOrdersPos.AllowUserToAddRows = False
        Me.dgvOrdersPos.AllowUserToDeleteRows = False
        Me.dgvOrdersPos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgvOrdersPos.ColumnHeadersHeight = 22
        Me.dgvOrdersPos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOrdersPos.Location = New System.Drawing.Point(0, 0)
        Me.dgvOrdersPos.MultiSelect = False
        Me.dgvOrdersPos.Name = "dgvOrdersPos"
        Me.dgvOrdersPos.RowHeadersVisible = False
        DataGridViewCellStyle1.Format = "G"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.dgvOrdersPos.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvOrdersPos.RowTemplate.Height = 44
        Me.dgvOrdersPos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOrdersPos.Size = New System.Drawing.Size(564, 385)
        Me.dgvOrdersPos.TabIndex = 31
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvOrdersPos)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttOk)
        Me.SplitContainer1.Size = New System.Drawing.Size(564, 492)
        Me.SplitContainer1.SplitterDistance = 385
        Me.SplitContainer1.TabIndex = 32
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(260, 76)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'PlanningOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 492)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(423, 274)
        Me.Name = "PlanningOrders"
        Me.Text = "Planning Orders"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvOrdersPos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOPos As System.Windows.Forms.TextBox
    Friend WithEvents txtONo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtPlanedEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtPlanedStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvOrdersPos As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
