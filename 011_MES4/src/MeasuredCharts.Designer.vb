<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MeasuredCharts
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
        Dim ChartArea25 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend25 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series25 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea26 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend26 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series26 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series27 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.cbPart = New System.Windows.Forms.ComboBox()
        Me.pbPNo = New System.Windows.Forms.PictureBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cbChart = New System.Windows.Forms.ComboBox()
        Me.dtEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bttLoad = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.chTime = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chGauss = New System.Windows.Forms.DataVisualization.Charting.Chart()
        CType(Me.pbPNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.chTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chGauss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbPart
        '
        Me.cbPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPart.FormattingEnabled = True
        Me.cbPart.Location = New System.Drawing.Point(12, 132)
        Me.cbPart.Name = "cbPart"
        Me.cbPart.Size = New System.Drawing.Size(174, 21)
        Me.cbPart.TabIndex = 0
        '
        'pbPNo
        '
        Me.pbPNo.Location = New System.Drawing.Point(12, 12)
        Me.pbPNo.Name = "pbPNo"
        Me.pbPNo.Size = New System.Drawing.Size(174, 114)
        Me.pbPNo.TabIndex = 1
        Me.pbPNo.TabStop = False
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbChart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dtEnd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pbPNo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dtStart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbPart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttLoad)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(930, 626)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.TabIndex = 2
        '
        'cbChart
        '
        Me.cbChart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbChart.FormattingEnabled = True
        Me.cbChart.Location = New System.Drawing.Point(12, 159)
        Me.cbChart.Name = "cbChart"
        Me.cbChart.Size = New System.Drawing.Size(174, 21)
        Me.cbChart.TabIndex = 19
        '
        'dtEnd
        '
        Me.dtEnd.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEnd.Location = New System.Drawing.Point(12, 253)
        Me.dtEnd.Name = "dtEnd"
        Me.dtEnd.ShowUpDown = True
        Me.dtEnd.Size = New System.Drawing.Size(174, 20)
        Me.dtEnd.TabIndex = 15
        Me.dtEnd.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 237)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "to"
        '
        'dtStart
        '
        Me.dtStart.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStart.Location = New System.Drawing.Point(12, 214)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.ShowUpDown = True
        Me.dtStart.Size = New System.Drawing.Size(174, 20)
        Me.dtStart.TabIndex = 14
        Me.dtStart.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 198)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Date and Time from"
        '
        'bttLoad
        '
        Me.bttLoad.Location = New System.Drawing.Point(12, 279)
        Me.bttLoad.Name = "bttLoad"
        Me.bttLoad.Size = New System.Drawing.Size(75, 23)
        Me.bttLoad.TabIndex = 16
        Me.bttLoad.Text = "Load"
        Me.bttLoad.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.chTime)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.chGauss)
        Me.SplitContainer2.Size = New System.Drawing.Size(726, 626)
        Me.SplitContainer2.SplitterDistance = 298
        Me.SplitContainer2.TabIndex = 0
        '
        'chTime
        '
        ChartArea25.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.All
        ChartArea25.AxisX.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea25.AxisX.IntervalAutoMode = System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.VariableCount
        ChartArea25.CursorX.IsUserSelectionEnabled = True
        ChartArea25.CursorY.IsUserSelectionEnabled = True
        ChartArea25.Name = "ChartArea1"
        ChartArea25.ShadowOffset = 1
        Me.chTime.ChartAreas.Add(ChartArea25)
        Me.chTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.chTime.Dock = System.Windows.Forms.DockStyle.Fill
        Legend25.Name = "Legend1"
        Me.chTime.Legends.Add(Legend25)
        Me.chTime.Location = New System.Drawing.Point(0, 0)
        Me.chTime.Name = "chTime"
        Me.chTime.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.chTime.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.Red, System.Drawing.Color.Red, System.Drawing.Color.Lime, System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(220, Byte), Integer))}
        Series25.ChartArea = "ChartArea1"
        Series25.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series25.CustomProperties = "IsXAxisQuantitative=False"
        Series25.Legend = "Legend1"
        Series25.Name = "Series1"
        Me.chTime.Series.Add(Series25)
        Me.chTime.Size = New System.Drawing.Size(726, 298)
        Me.chTime.TabIndex = 0
        Me.chTime.Text = "Chart1"
        '
        'chGauss
        '
        ChartArea26.BorderWidth = 2
        ChartArea26.CursorX.IsUserEnabled = True
        ChartArea26.CursorX.IsUserSelectionEnabled = True
        ChartArea26.CursorY.IsUserEnabled = True
        ChartArea26.CursorY.IsUserSelectionEnabled = True
        ChartArea26.Name = "ChartArea1"
        Me.chGauss.ChartAreas.Add(ChartArea26)
        Me.chGauss.Dock = System.Windows.Forms.DockStyle.Fill
        Legend26.Name = "Legend1"
        Me.chGauss.Legends.Add(Legend26)
        Me.chGauss.Location = New System.Drawing.Point(0, 0)
        Me.chGauss.Name = "chGauss"
        Me.chGauss.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.chGauss.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(220, Byte), Integer)), System.Drawing.Color.Lime, System.Drawing.Color.Red, System.Drawing.Color.Red}
        Series26.ChartArea = "ChartArea1"
        Series26.Legend = "Legend1"
        Series26.MarkerSize = 2
        Series26.Name = "Bar"
        Series26.YValuesPerPoint = 3
        Series27.ChartArea = "ChartArea1"
        Series27.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
        Series27.Legend = "Legend1"
        Series27.Name = "Spline"
        Me.chGauss.Series.Add(Series26)
        Me.chGauss.Series.Add(Series27)
        Me.chGauss.Size = New System.Drawing.Size(726, 324)
        Me.chGauss.TabIndex = 0
        Me.chGauss.Text = "Chart2"
        '
        'MeasuredCharts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(930, 626)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "MeasuredCharts"
        Me.Text = "Charts (SPC)"
        CType(Me.pbPNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.chTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chGauss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbPart As System.Windows.Forms.ComboBox
    Friend WithEvents pbPNo As System.Windows.Forms.PictureBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dtEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bttLoad As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents chGauss As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents cbChart As System.Windows.Forms.ComboBox
    Friend WithEvents chTime As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
