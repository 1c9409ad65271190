<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowPlanedOrders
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowPlanedOrders))
        Me.tvOrder = New System.Windows.Forms.TreeView()
        Me.bttWriteOrder = New System.Windows.Forms.Button()
        Me.bttReload = New System.Windows.Forms.Button()
        Me.cmTreeView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EnableOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bttPlanPos = New System.Windows.Forms.Button()
        Me.bttExport = New System.Windows.Forms.Button()
        Me.sfdExport = New System.Windows.Forms.SaveFileDialog()
        Me.bttImport = New System.Windows.Forms.Button()
        Me.ofdImport = New System.Windows.Forms.OpenFileDialog()
        Me.cmTreeView.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvOrder
        '
        Me.tvOrder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvOrder.Location = New System.Drawing.Point(12, 12)
        Me.tvOrder.Name = "tvOrder"
        Me.tvOrder.ShowNodeToolTips = True
        Me.tvOrder.Size = New System.Drawing.Size(645, 492)
        Me.tvOrder.TabIndex = 1
        '
        'bttWriteOrder
        '
        Me.bttWriteOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttWriteOrder.Image = Global.MES4.My.Resources.Resources.Ok_16x16
        Me.bttWriteOrder.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.bttWriteOrder.Location = New System.Drawing.Point(12, 510)
        Me.bttWriteOrder.Name = "bttWriteOrder"
        Me.bttWriteOrder.Size = New System.Drawing.Size(113, 23)
        Me.bttWriteOrder.TabIndex = 32
        Me.bttWriteOrder.Text = "Enable all Orders"
        Me.bttWriteOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttWriteOrder.UseVisualStyleBackColor = True
        '
        'bttReload
        '
        Me.bttReload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttReload.Image = Global.MES4.My.Resources.Resources.DeleteAll_16x16
        Me.bttReload.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.bttReload.Location = New System.Drawing.Point(131, 510)
        Me.bttReload.Name = "bttReload"
        Me.bttReload.Size = New System.Drawing.Size(107, 23)
        Me.bttReload.TabIndex = 31
        Me.bttReload.Text = "Delete all Orders"
        Me.bttReload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttReload.UseVisualStyleBackColor = True
        '
        'cmTreeView
        '
        Me.cmTreeView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableOrderToolStripMenuItem, Me.DeleteOrderToolStripMenuItem, Me.ToolStripSeparator1, Me.ShowDetailsToolStripMenuItem})
        Me.cmTreeView.Name = "cmTreeView"
        Me.cmTreeView.Size = New System.Drawing.Size(143, 76)
        '
        'EnableOrderToolStripMenuItem
        '
        Me.EnableOrderToolStripMenuItem.Name = "EnableOrderToolStripMenuItem"
        Me.EnableOrderToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.EnableOrderToolStripMenuItem.Text = "Enable Order"
        '
        'DeleteOrderToolStripMenuItem
        '
        Me.DeleteOrderToolStripMenuItem.Name = "DeleteOrderToolStripMenuItem"
        Me.DeleteOrderToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.DeleteOrderToolStripMenuItem.Text = "Delete Order"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(139, 6)
        '
        'ShowDetailsToolStripMenuItem
        '
        Me.ShowDetailsToolStripMenuItem.Name = "ShowDetailsToolStripMenuItem"
        Me.ShowDetailsToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.ShowDetailsToolStripMenuItem.Text = "Show Details"
        '
        'bttPlanPos
        '
        Me.bttPlanPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttPlanPos.Image = Global.MES4.My.Resources.Resources.Clock
        Me.bttPlanPos.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.bttPlanPos.Location = New System.Drawing.Point(585, 510)
        Me.bttPlanPos.Name = "bttPlanPos"
        Me.bttPlanPos.Size = New System.Drawing.Size(72, 23)
        Me.bttPlanPos.TabIndex = 33
        Me.bttPlanPos.Text = "Planning"
        Me.bttPlanPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttPlanPos.UseVisualStyleBackColor = True
        '
        'bttExport
        '
        Me.bttExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttExport.Location = New System.Drawing.Point(504, 510)
        Me.bttExport.Name = "bttExport"
        Me.bttExport.Size = New System.Drawing.Size(75, 23)
        Me.bttExport.TabIndex = 34
        Me.bttExport.Text = "Export"
        Me.bttExport.UseVisualStyleBackColor = True
        '
        'bttImport
        '
        Me.bttImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttImport.Location = New System.Drawing.Point(423, 510)
        Me.bttImport.Name = "bttImport"
        Me.bttImport.Size = New System.Drawing.Size(75, 23)
        Me.bttImport.TabIndex = 35
        Me.bttImport.Text = "Import"
        Me.bttImport.UseVisualStyleBackColor = True
        '
        'ShowPlanedOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(669, 545)
        Me.Controls.Add(Me.bttImport)
        Me.Controls.Add(Me.bttExport)
        Me.Controls.Add(Me.bttPlanPos)
        Me.Controls.Add(Me.bttWriteOrder)
        Me.Controls.Add(Me.bttReload)
        Me.Controls.Add(Me.tvOrder)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(385, 300)
        Me.Name = "ShowPlanedOrders"
        Me.Text = "Planned Orders"
        Me.cmTreeView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvOrder As System.Windows.Forms.TreeView
    Friend WithEvents bttWriteOrder As System.Windows.Forms.Button
    Friend WithEvents bttReload As System.Windows.Forms.Button
    Friend WithEvents cmTreeView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EnableOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bttPlanPos As System.Windows.Forms.Button
    Friend WithEvents bttExport As System.Windows.Forms.Button
    Friend WithEvents sfdExport As System.Windows.Forms.SaveFileDialog
    Friend WithEvents bttImport As System.Windows.Forms.Button
    Friend WithEvents ofdImport As System.Windows.Forms.OpenFileDialog
End Class
