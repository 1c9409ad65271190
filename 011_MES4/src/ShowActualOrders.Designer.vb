<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowActualOrders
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowActualOrders))
        Me.tvOrder = New System.Windows.Forms.TreeView()
        Me.bttDisableAllOrders = New System.Windows.Forms.Button()
        Me.bttDeleteAllOrders = New System.Windows.Forms.Button()
        Me.cmTreeView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DisableOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.StartStepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FinishStepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FinishStepWithErrorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetPositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowWorkPlanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmTreeView.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvOrder
        '
        Me.tvOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tvOrder.Location = New System.Drawing.Point(12, 12)
        Me.tvOrder.Name = "tvOrder"
        Me.tvOrder.ShowNodeToolTips = True
        Me.tvOrder.Size = New System.Drawing.Size(645, 486)
        Me.tvOrder.TabIndex = 0
        '
        'bttDisableAllOrders
        '
        Me.bttDisableAllOrders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDisableAllOrders.Image = My.Resources.Resources.Disabled_16x16
        Me.bttDisableAllOrders.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.bttDisableAllOrders.Location = New System.Drawing.Point(128, 510)
        Me.bttDisableAllOrders.Name = "bttDisableAllOrders"
        Me.bttDisableAllOrders.Size = New System.Drawing.Size(117, 23)
        Me.bttDisableAllOrders.TabIndex = 42
        Me.bttDisableAllOrders.Text = "Disable all Orders"
        Me.bttDisableAllOrders.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDisableAllOrders.UseVisualStyleBackColor = True
        '
        'bttDeleteAllOrders
        '
        Me.bttDeleteAllOrders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDeleteAllOrders.Image = My.Resources.Resources.DeleteAll_16x16
        Me.bttDeleteAllOrders.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.bttDeleteAllOrders.Location = New System.Drawing.Point(12, 510)
        Me.bttDeleteAllOrders.Name = "bttDeleteAllOrders"
        Me.bttDeleteAllOrders.Size = New System.Drawing.Size(113, 23)
        Me.bttDeleteAllOrders.TabIndex = 41
        Me.bttDeleteAllOrders.Text = "Delete all Orders"
        Me.bttDeleteAllOrders.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDeleteAllOrders.UseVisualStyleBackColor = True
        '
        'cmTreeView
        '
        Me.cmTreeView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisableOrderToolStripMenuItem, Me.DeleteOrderToolStripMenuItem, Me.ToolStripSeparator2, Me.StartStepToolStripMenuItem, Me.ResetOrderToolStripMenuItem, Me.FinishStepToolStripMenuItem, Me.FinishStepWithErrorToolStripMenuItem, Me.ResetPositionToolStripMenuItem, Me.ToolStripSeparator1, Me.ShowDetailsToolStripMenuItem, Me.ShowWorkPlanToolStripMenuItem})
        Me.cmTreeView.Name = "cmTreeView"
        Me.cmTreeView.Size = New System.Drawing.Size(186, 214)
        '
        'DisableOrderToolStripMenuItem
        '
        Me.DisableOrderToolStripMenuItem.Name = "DisableOrderToolStripMenuItem"
        Me.DisableOrderToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DisableOrderToolStripMenuItem.Text = "Disable Order"
        '
        'DeleteOrderToolStripMenuItem
        '
        Me.DeleteOrderToolStripMenuItem.Name = "DeleteOrderToolStripMenuItem"
        Me.DeleteOrderToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DeleteOrderToolStripMenuItem.Text = "Delete Order"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(182, 6)
        '
        'StartStepToolStripMenuItem
        '
        Me.StartStepToolStripMenuItem.Name = "StartStepToolStripMenuItem"
        Me.StartStepToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.StartStepToolStripMenuItem.Text = "Start Step"
        '
        'ResetOrderToolStripMenuItem
        '
        Me.ResetOrderToolStripMenuItem.Name = "ResetOrderToolStripMenuItem"
        Me.ResetOrderToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ResetOrderToolStripMenuItem.Text = "Reset Step"
        '
        'FinishStepToolStripMenuItem
        '
        Me.FinishStepToolStripMenuItem.Name = "FinishStepToolStripMenuItem"
        Me.FinishStepToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.FinishStepToolStripMenuItem.Text = "Finish Step"
        '
        'FinishStepWithErrorToolStripMenuItem
        '
        Me.FinishStepWithErrorToolStripMenuItem.Name = "FinishStepWithErrorToolStripMenuItem"
        Me.FinishStepWithErrorToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.FinishStepWithErrorToolStripMenuItem.Text = "Finish Step with Error"
        '
        'ResetPositionToolStripMenuItem
        '
        Me.ResetPositionToolStripMenuItem.Name = "ResetPositionToolStripMenuItem"
        Me.ResetPositionToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ResetPositionToolStripMenuItem.Text = "Reset Position"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(182, 6)
        '
        'ShowDetailsToolStripMenuItem
        '
        Me.ShowDetailsToolStripMenuItem.Name = "ShowDetailsToolStripMenuItem"
        Me.ShowDetailsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ShowDetailsToolStripMenuItem.Text = "Show Details"
        '
        'ShowWorkPlanToolStripMenuItem
        '
        Me.ShowWorkPlanToolStripMenuItem.Name = "ShowWorkPlanToolStripMenuItem"
        Me.ShowWorkPlanToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ShowWorkPlanToolStripMenuItem.Text = "Show Work Plan"
        Me.ShowWorkPlanToolStripMenuItem.Visible = False
        '
        'ShowActualOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(669, 545)
        Me.Controls.Add(Me.bttDisableAllOrders)
        Me.Controls.Add(Me.bttDeleteAllOrders)
        Me.Controls.Add(Me.tvOrder)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(385, 300)
        Me.Name = "ShowActualOrders"
        Me.Text = "Current Orders"
        Me.cmTreeView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvOrder As System.Windows.Forms.TreeView
    Friend WithEvents bttDisableAllOrders As System.Windows.Forms.Button
    Friend WithEvents bttDeleteAllOrders As System.Windows.Forms.Button
    Friend WithEvents cmTreeView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DisableOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FinishStepToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FinishStepWithErrorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowWorkPlanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartStepToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetPositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
