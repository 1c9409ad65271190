Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' The chart forms, opened from Main's tree (as a click on the node opens them) on the database stand-in behind the
''' licence check, on the seeded hour of the drilling station (resource 2, 2024-03-04 10:00 to 11:00; seed.sql):
''' states automatic from 10:00, busy 10:10, error level 1 10:40, manual and reset 10:50; 4 good parts and 1 scrap;
''' finished orders 931-934 of part 13 with the measured depths 9, 10, 10, 12 (limits 8 and 13, default 10);
''' order 935's drilling step planned in the hour and ended after it.
''' </summary>
Public Class ChartFormTests
    Private Shared ReadOnly HourStart As New Date(2024, 3, 4, 10, 0, 0)

    ''' <summary>Shows Main, clicks the tree node NodeName and checks on Main's UI thread the form it opens; no message box shows.</summary>
    Private Shared Sub WithForm(Of T As Form)(ByVal NodeName As String, ByVal Check As Action(Of MainWindow, T))
        Using W As New MainWindow
            ' The reports' default range runs from Main's start (in whole seconds) to now: a user opens
            ' them in a later second (OEE_Report divides by that range).
            Threading.Thread.Sleep(1000)
            W.OpenNode(NodeName)
            W.Run(Sub() Check(W, W.Form.MdiChildren.OfType(Of T)().Single()))
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    ''' <summary>Draws the chart (which binds its data source) and returns the points of a series.</summary>
    Private Shared Function Points(ByVal Chart As Chart, ByVal SeriesName As String) As DataPoint()
        Using Picture As New Bitmap(Chart.Width, Chart.Height)
            Chart.DrawToBitmap(Picture, New Rectangle(0, 0, Chart.Width, Chart.Height))
        End Using
        Return Chart.Series(SeriesName).Points.ToArray()
    End Function

    Private Shared Function YValues(ByVal Chart As Chart, ByVal SeriesName As String) As Double()
        Return Points(Chart, SeriesName).Select(Function(p) p.YValues(0)).ToArray()
    End Function

    ''' <summary>Sets the form's range to the seeded hour and applies it.</summary>
    Private Shared Sub ApplyHour(ByVal StartPicker As DateTimePicker, ByVal EndPicker As DateTimePicker, ByVal Apply As Button)
        StartPicker.Value = HourStart
        EndPicker.Value = HourStart.AddHours(1)
        Apply.PerformClick()
    End Sub

    Private Shared Sub SelectResource(ByVal Grid As DataGridView, ByVal ResourceID As Integer)
        For Each Row As DataGridViewRow In Grid.Rows
            Row.Selected = CInt(Row.Cells("ID").Value) = ResourceID
        Next
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub EfficiencyReportChartsDurationsAndQuantities(ByVal Sorted As Boolean)
        WithForm(Of MES4.EfficiencyReport)("Efficiency",
            Sub(W, Form)
                ApplyHour(Form.dtStart, Form.dtEnd, Form.bttLoad)
                ' Sorted: by ID, highest first, as a second click on the column's header sorts the grid.
                If Sorted Then Form.dgvMachineReport.Sort(Form.dgvMachineReport.Columns("ID"), ComponentModel.ListSortDirection.Descending)
                SelectResource(Form.dgvMachineReport, 2)
                ' Work: busy 10:10-10:40; idle: the rest of the hour; error: level 1 10:40-10:50; startup: manual
                ' and reset 10:50-11:00, each counted.
                Assert.Equal(New Double() {1800, 1800, 600, 1200}, YValues(Form.chEfficiency, "Serie1"))
                Assert.Equal({"Work", "Idle", "Error", "Startup"}, Form.chEfficiency.Series("Serie1").Points.Select(Function(p) p.AxisLabel))
                Assert.Equal(New Double() {4}, YValues(Form.chQunatity, "Yield"))
                Assert.Equal(New Double() {1}, YValues(Form.chQunatity, "Scrap"))
                Assert.Equal("2 | Drilling", Form.chQunatity.Series("Yield").Points(0).AxisLabel)
            End Sub)
    End Sub

    <Fact>
    Public Sub EfficiencyReportExportsTheMachineReportsOfTheRange()
        WithForm(Of MES4.EfficiencyReport)("Efficiency",
            Sub(W, Form)
                Dim FileName As String = Path.Combine(W.Folder, "hour.csv")
                ApplyHour(Form.dtStart, Form.dtEnd, Form.bttLoad)
                W.AnswerFileDialogs(FileName, Form.sfdExport)
                Form.bttExport.PerformClick()
                ' ID is the resource's (as in the report's grid); the states as 0 and 1; lines end with CR.
                Dim Lines As String() = File.ReadAllText(FileName).Split({ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                Assert.Equal("ID;TimeStamp;AutomaicMode;ManualMode;Busy;Reset;ErrorL0;ErrorL1;ErrorL2", Lines(0))
                Assert.Equal({"2;" & HourStart.ToString() & ";1;0;0;0;0;0;0",
                              "2;" & HourStart.AddMinutes(10).ToString() & ";1;0;1;0;0;0;0",
                              "2;" & HourStart.AddMinutes(40).ToString() & ";1;0;0;0;0;1;0",
                              "2;" & HourStart.AddMinutes(50).ToString() & ";0;1;0;1;0;0;0"}, Lines.Skip(1).OrderBy(Function(l) CDate(l.Split(";"c)(1))))
            End Sub)
    End Sub

    <Fact>
    Public Sub ReportsCountTheStatesInForceAtTheRangeStart()
        ' The drilling station is automatic from 10:00 to 10:50: from a start at 10:05 that is 45 minutes, from 10:45 (one
        ' entry in the range, 10:50) 5 minutes, as its entries of 10:00 and 10:40 set.
        WithForm(Of MES4.EfficiencyReport)("Efficiency",
            Sub(W, Form)
                For Each Range As Integer() In {New Integer() {5, 45}, New Integer() {45, 5}}
                    Form.dtStart.Value = HourStart.AddMinutes(Range(0))
                    Form.dtEnd.Value = HourStart.AddHours(1)
                    Form.bttLoad.PerformClick()
                    Dim Row As DataGridViewRow = Form.dgvMachineReport.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("ID").Value) = 2)
                    Assert.Equal(TimeSpan.FromMinutes(Range(1)), Row.Cells("Automatic Mode").Value)
                Next
            End Sub)
        ' Availability from 10:05: automatic 2700 of 3300 s.
        WithForm(Of MES4.OEE_Report)("OEE",
            Sub(W, Form)
                Form.dtStart.Value = HourStart.AddMinutes(5)
                Form.dtEnd.Value = HourStart.AddHours(1)
                Form.bttLoad.PerformClick()
                SelectResource(Form.dgvOeeReport, 2)
                Assert.Equal(2700 / 3300, YValues(Form.chOEE, "Availability").Single(), 12)
            End Sub)
    End Sub

    <Fact>
    Public Sub OeeReportChartsTheFactorsOfTheResource()
        WithForm(Of MES4.OEE_Report)("OEE",
            Sub(W, Form)
                ApplyHour(Form.dtStart, Form.dtEnd, Form.bttLoad)
                SelectResource(Form.dgvOeeReport, 2)
                ' Availability: automatic 3000 of 3600 s; efficiency: 4 of the 5 steps planned to end in the hour
                ' ended in it; quality: (4 good - 1 scrap) / 4 good.
                Dim Availability As Double = 3000 / 3600, Efficiency As Double = 4 / 5, Quality As Double = 3 / 4
                Assert.Equal(Availability, YValues(Form.chOEE, "Availability").Single(), 12)
                Assert.Equal(Efficiency, YValues(Form.chOEE, "Efficiency").Single(), 12)
                Assert.Equal(Quality, YValues(Form.chOEE, "Quality").Single(), 12)
                Assert.Equal(Availability * Efficiency * Quality, YValues(Form.chOEE, "OEE").Single(), 12)
                Assert.Equal("2 | Drilling", Form.chOEE.Series("OEE").Points(0).AxisLabel)
            End Sub)
    End Sub

    <Fact>
    Public Sub OeeReportOfARangeWithoutLengthChartsNoFactor()
        WithForm(Of MES4.OEE_Report)("OEE",
            Sub(W, Form)
                Form.dtStart.Value = HourStart
                Form.dtEnd.Value = HourStart
                Form.bttLoad.PerformClick()
                SelectResource(Form.dgvOeeReport, 2)
                For Each Factor As String In {"Availability", "Efficiency", "Quality", "OEE"}
                    Assert.Equal(0, YValues(Form.chOEE, Factor).Single())
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub SpcChartsTheMeasuredDepthsAgainstTheLimitsOfTheChartDefinition()
        WithForm(Of MES4.MeasuredCharts)("SPC",
            Sub(W, Form)
                Form.cbPart.SelectedValue = 13
                Form.cbChart.SelectedValue = 2
                ApplyHour(Form.dtStart, Form.dtEnd, Form.bttLoad)
                Assert.Equal(New Double() {9, 10, 10, 12}, Points(Form.chTime, "Values").OrderBy(Function(p) p.XValue).Select(Function(p) p.YValues(0)))
                Assert.Equal(New Double() {13, 13, 13, 13}, YValues(Form.chTime, "Upper Limit"))
                Assert.Equal(New Double() {8, 8, 8, 8}, YValues(Form.chTime, "Lower Limit"))
                Assert.Equal(New Double() {10, 10, 10, 10}, YValues(Form.chTime, "Default Value"))
                Assert.Equal(HourStart.AddMinutes(5).ToOADate(), Form.chTime.Series("Values").Points.Min(Function(p) p.XValue), 9)
                ' The range of 3 is below the 5 bins that 4 steps aim at: bins 2 wide at 8, 10 and 12 (default 10),
                ' 9 counts at 8, 10 and 10 at 10, 12 at 12; each bin is drawn from its left to its right edge. Limits
                ' and default stand 10 % above the highest bin.
                Assert.Equal(New Double() {1, 1, 2, 2, 1, 1}, YValues(Form.chGauss, "Parts"))
                Assert.Equal(New Double() {7, 9, 9, 11, 11, 13}, Form.chGauss.Series("Parts").Points.Select(Function(p) p.XValue))
                For Each Marker As String() In {New String() {"Default", "10"}, New String() {"Low Limit", "8"}, New String() {"Upper Limit", "13"}}
                    Assert.Equal(New Double() {2.2}, YValues(Form.chGauss, Marker(0)))
                    Assert.Equal(CDbl(Marker(1)), Form.chGauss.Series(Marker(0)).Points(0).XValue)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub SpcOfARangeWithoutMeasurementsChartsNoHistogram()
        WithForm(Of MES4.MeasuredCharts)("SPC",
            Sub(W, Form)
                Form.cbPart.SelectedValue = 13
                Form.cbChart.SelectedValue = 2
                ApplyHour(Form.dtStart, Form.dtEnd, Form.bttLoad)
                ' The same hour a day before: no depth was measured.
                Form.dtStart.Value = HourStart.AddDays(-1)
                Form.dtEnd.Value = HourStart.AddDays(-1).AddHours(1)
                Form.bttLoad.PerformClick()
                Assert.Empty(Points(Form.chGauss, "Parts"))
            End Sub)
    End Sub

    <Fact>
    Public Sub FinishedOrdersChartTheLeadTimesOfTheSelectedOrder()
        WithForm(Of MES4.ShowFinishedOrders)("FinishedOrders",
            Sub(W, Form)
                ApplyHour(Form.dtStart, Form.dtEnd, Form.bttLoad)
                ' Newest end first; 935 ended after the hour.
                Assert.Equal({"934", "933", "932", "931"}, Form.tvOrder.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name).Where(Function(n) n.StartsWith("93")))
                Form.tvOrder.SelectedNode = Form.tvOrder.Nodes("931")
                ' Position 1: 10:00:00-10:06:00, planned to 10:05:00; position 2: 10:01:00-10:05:30, planned to 10:05:00.
                Assert.Equal(New Double() {360, 270}, YValues(Form.chOrderTime, "Time [s]"))
                Assert.Equal(New Double() {300, 240}, YValues(Form.chOrderTime, "Calculated Time [s]"))
                Assert.Equal({"ONo: 931 [1]", "ONo: 931 [2]"}, Form.chOrderTime.Series("Time [s]").Points.Select(Function(p) p.AxisLabel))
            End Sub)
    End Sub
End Class
