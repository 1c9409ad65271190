<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetNewProdOrder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetNewProdOrder))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tvOrder = New System.Windows.Forms.TreeView()
        Me.cmsPositions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bttDelPos = New System.Windows.Forms.Button()
        Me.txtONo = New System.Windows.Forms.TextBox()
        Me.bttAddPosition = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtPlanedStart = New System.Windows.Forms.DateTimePicker()
        Me.bttCreateActiveOrder = New System.Windows.Forms.Button()
        Me.bttCreateOrder = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lvBillOfMaterials = New System.Windows.Forms.ListView()
        Me.cPart = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cQuantity = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.cmsPositions.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.tvOrder)
        Me.GroupBox1.Controls.Add(Me.bttDelPos)
        Me.GroupBox1.Controls.Add(Me.txtONo)
        Me.GroupBox1.Controls.Add(Me.bttAddPosition)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dtPlanedStart)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 518)
        Me.GroupBox1.TabIndex = 47
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Order"
        '
        'tvOrder
        '
        Me.tvOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvOrder.ContextMenuStrip = Me.cmsPositions
        Me.tvOrder.Location = New System.Drawing.Point(9, 70)
        Me.tvOrder.Name = "tvOrder"
        Me.tvOrder.Size = New System.Drawing.Size(267, 412)
        Me.tvOrder.TabIndex = 50
        '
        'cmsPositions
        '
        Me.cmsPositions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.cmsPositions.Name = "cmsPositions"
        Me.cmsPositions.Size = New System.Drawing.Size(108, 48)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'bttDelPos
        '
        Me.bttDelPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelPos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelPos.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelPos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelPos.Location = New System.Drawing.Point(101, 489)
        Me.bttDelPos.Name = "bttDelPos"
        Me.bttDelPos.Size = New System.Drawing.Size(76, 23)
        Me.bttDelPos.TabIndex = 48
        Me.bttDelPos.Text = "Delete All"
        Me.bttDelPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelPos.UseVisualStyleBackColor = True
        '
        'txtONo
        '
        Me.txtONo.Enabled = False
        Me.txtONo.Location = New System.Drawing.Point(79, 18)
        Me.txtONo.Name = "txtONo"
        Me.txtONo.Size = New System.Drawing.Size(62, 20)
        Me.txtONo.TabIndex = 33
        '
        'bttAddPosition
        '
        Me.bttAddPosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddPosition.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddPosition.Image = My.Resources.Resources.Add_16x16
        Me.bttAddPosition.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddPosition.Location = New System.Drawing.Point(3, 489)
        Me.bttAddPosition.Name = "bttAddPosition"
        Me.bttAddPosition.Size = New System.Drawing.Size(92, 23)
        Me.bttAddPosition.TabIndex = 45
        Me.bttAddPosition.Text = "Add Position"
        Me.bttAddPosition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddPosition.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Order (ONo):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Start Date and Time:"
        '
        'dtPlanedStart
        '
        Me.dtPlanedStart.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtPlanedStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPlanedStart.Location = New System.Drawing.Point(117, 44)
        Me.dtPlanedStart.Name = "dtPlanedStart"
        Me.dtPlanedStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dtPlanedStart.ShowUpDown = True
        Me.dtPlanedStart.Size = New System.Drawing.Size(159, 20)
        Me.dtPlanedStart.TabIndex = 8
        Me.dtPlanedStart.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'bttCreateActiveOrder
        '
        Me.bttCreateActiveOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttCreateActiveOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttCreateActiveOrder.Image = My.Resources.Resources.Start_24x24
        Me.bttCreateActiveOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttCreateActiveOrder.Location = New System.Drawing.Point(113, 536)
        Me.bttCreateActiveOrder.Name = "bttCreateActiveOrder"
        Me.bttCreateActiveOrder.Size = New System.Drawing.Size(95, 23)
        Me.bttCreateActiveOrder.TabIndex = 50
        Me.bttCreateActiveOrder.Text = "Start Order"
        Me.bttCreateActiveOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttCreateActiveOrder.UseVisualStyleBackColor = True
        '
        'bttCreateOrder
        '
        Me.bttCreateOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttCreateOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttCreateOrder.Image = My.Resources.Resources.Clock
        Me.bttCreateOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttCreateOrder.Location = New System.Drawing.Point(12, 536)
        Me.bttCreateOrder.Name = "bttCreateOrder"
        Me.bttCreateOrder.Size = New System.Drawing.Size(95, 23)
        Me.bttCreateOrder.TabIndex = 49
        Me.bttCreateOrder.Text = "Plan Order"
        Me.bttCreateOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttCreateOrder.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lvBillOfMaterials)
        Me.GroupBox3.Location = New System.Drawing.Point(300, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(302, 518)
        Me.GroupBox3.TabIndex = 77
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bill of Materials"
        '
        'lvBillOfMaterials
        '
        Me.lvBillOfMaterials.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvBillOfMaterials.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cPart, Me.cQuantity})
        Me.lvBillOfMaterials.Location = New System.Drawing.Point(6, 19)
        Me.lvBillOfMaterials.Name = "lvBillOfMaterials"
        Me.lvBillOfMaterials.Size = New System.Drawing.Size(290, 493)
        Me.lvBillOfMaterials.TabIndex = 0
        Me.lvBillOfMaterials.UseCompatibleStateImageBehavior = False
        Me.lvBillOfMaterials.View = System.Windows.Forms.View.Details
        '
        'cPart
        '
        Me.cPart.Text = "Part"
        Me.cPart.Width = 210
        '
        'cQuantity
        '
        Me.cQuantity.Text = "Quantity"
        '
        'SetNewProdOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 571)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.bttCreateActiveOrder)
        Me.Controls.Add(Me.bttCreateOrder)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(630, 609)
        Me.Name = "SetNewProdOrder"
        Me.Text = "Production Order"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.cmsPositions.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bttDelPos As System.Windows.Forms.Button
    Friend WithEvents txtONo As System.Windows.Forms.TextBox
    Friend WithEvents bttAddPosition As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtPlanedStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents bttCreateActiveOrder As System.Windows.Forms.Button
    Friend WithEvents bttCreateOrder As System.Windows.Forms.Button
    Friend WithEvents tvOrder As System.Windows.Forms.TreeView
    Friend WithEvents cmsPositions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lvBillOfMaterials As System.Windows.Forms.ListView
    Friend WithEvents cPart As System.Windows.Forms.ColumnHeader
    Friend WithEvents cQuantity As System.Windows.Forms.ColumnHeader
End Class
