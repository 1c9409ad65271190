<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowFinishedOrders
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowFinishedOrders))
        Me.tvOrder = New System.Windows.Forms.TreeView()
        Me.cmTreeView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteOrderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bttReload = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.sfdExport = New System.Windows.Forms.SaveFileDialog()
        Me.chOrderTime = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cb3D = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bttLoad = New System.Windows.Forms.Button()
        Me.dtEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.cmTreeView.SuspendLayout()
        CType(Me.chOrderTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvOrder
        '
        Me.tvOrder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvOrder.Location = New System.Drawing.Point(0, 0)
        Me.tvOrder.Name = "tvOrder"
        Me.tvOrder.ShowNodeToolTips = True
        Me.tvOrder.Size = New System.Drawing.Size(607, 159)
        Me.tvOrder.TabIndex = 2
        '
        'cmTreeView
        '
        Me.cmTreeView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteOrderToolStripMenuItem, Me.ToolStripSeparator1, Me.ShowDetailsToolStripMenuItem})
        Me.cmTreeView.Name = "cmTreeView"
        Me.cmTreeView.Size = New System.Drawing.Size(142, 54)
        '
        'DeleteOrderToolStripMenuItem
        '
        Me.DeleteOrderToolStripMenuItem.Name = "DeleteOrderToolStripMenuItem"
        Me.DeleteOrderToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.DeleteOrderToolStripMenuItem.Text = "Delete Order"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(138, 6)
        '
        'ShowDetailsToolStripMenuItem
        '
        Me.ShowDetailsToolStripMenuItem.Name = "ShowDetailsToolStripMenuItem"
        Me.ShowDetailsToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ShowDetailsToolStripMenuItem.Text = "Show Details"
        '
        'bttReload
        '
        Me.bttReload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttReload.Image = My.Resources.Resources.DeleteAll_16x16
        Me.bttReload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttReload.Location = New System.Drawing.Point(12, 429)
        Me.bttReload.Name = "bttReload"
        Me.bttReload.Size = New System.Drawing.Size(107, 23)
        Me.bttReload.TabIndex = 32
        Me.bttReload.Text = "Delete all Orders"
        Me.bttReload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttReload.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(544, 429)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 33
        Me.Button1.Text = "Export"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chOrderTime
        '
        ChartArea1.Area3DStyle.LightStyle = System.Windows.Forms.DataVisualization.Charting.LightStyle.Realistic
        ChartArea1.Area3DStyle.WallWidth = 4
        ChartArea1.AxisX.LabelStyle.Interval = 0.0R
        ChartArea1.AxisX.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.MaximumAutoSize = 35.0!
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisX2.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        ChartArea1.AxisY.IntervalAutoMode = System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.VariableCount
        ChartArea1.CursorX.IsUserEnabled = True
        ChartArea1.CursorX.IsUserSelectionEnabled = True
        ChartArea1.Name = "ChartArea1"
        Me.chOrderTime.ChartAreas.Add(ChartArea1)
        Me.chOrderTime.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Bottom
        Legend1.ItemColumnSpacing = 20
        Legend1.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Row
        Legend1.Name = "Legend1"
        Legend1.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chOrderTime.Legends.Add(Legend1)
        Me.chOrderTime.Location = New System.Drawing.Point(0, 0)
        Me.chOrderTime.Name = "chOrderTime"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = " "
        Me.chOrderTime.Series.Add(Series1)
        Me.chOrderTime.Size = New System.Drawing.Size(607, 219)
        Me.chOrderTime.TabIndex = 34
        Me.chOrderTime.Text = "Chart1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 41)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvOrder)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cb3D)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chOrderTime)
        Me.SplitContainer1.Size = New System.Drawing.Size(607, 382)
        Me.SplitContainer1.SplitterDistance = 159
        Me.SplitContainer1.TabIndex = 35
        '
        'cb3D
        '
        Me.cb3D.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb3D.AutoSize = True
        Me.cb3D.BackColor = System.Drawing.Color.White
        Me.cb3D.Location = New System.Drawing.Point(564, 3)
        Me.cb3D.Name = "cb3D"
        Me.cb3D.Size = New System.Drawing.Size(40, 17)
        Me.cb3D.TabIndex = 35
        Me.cb3D.Text = "3D"
        Me.cb3D.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(360, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "to"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(93, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Date and Time from"
        '
        'bttLoad
        '
        Me.bttLoad.Location = New System.Drawing.Point(12, 12)
        Me.bttLoad.Name = "bttLoad"
        Me.bttLoad.Size = New System.Drawing.Size(75, 23)
        Me.bttLoad.TabIndex = 16
        Me.bttLoad.Text = "Load"
        Me.bttLoad.UseVisualStyleBackColor = True
        '
        'dtEnd
        '
        Me.dtEnd.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEnd.Location = New System.Drawing.Point(382, 15)
        Me.dtEnd.Name = "dtEnd"
        Me.dtEnd.ShowUpDown = True
        Me.dtEnd.Size = New System.Drawing.Size(159, 20)
        Me.dtEnd.TabIndex = 15
        Me.dtEnd.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'dtStart
        '
        Me.dtStart.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStart.Location = New System.Drawing.Point(195, 15)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.ShowUpDown = True
        Me.dtStart.Size = New System.Drawing.Size(159, 20)
        Me.dtStart.TabIndex = 14
        Me.dtStart.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'ShowFinishedOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(631, 463)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.bttLoad)
        Me.Controls.Add(Me.dtEnd)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.dtStart)
        Me.Controls.Add(Me.bttReload)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(568, 501)
        Me.Name = "ShowFinishedOrders"
        Me.Text = "Finished Orders"
        Me.cmTreeView.ResumeLayout(False)
        CType(Me.chOrderTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvOrder As System.Windows.Forms.TreeView
    Friend WithEvents cmTreeView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bttReload As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents sfdExport As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chOrderTime As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cb3D As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bttLoad As System.Windows.Forms.Button
    Friend WithEvents dtEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtStart As System.Windows.Forms.DateTimePicker
End Class
