''' <summary>
''' Displays a per-resource efficiency report for a time window chosen with two date pickers, and
''' charts the resources selected in the grid. FillData rebuilds the shared table dtEffReport from
''' the database: yield and scrap counts, time spent in each machine state, and total window time
''' for every resource with an ID above zero. The grid is bound to that table, and both chart
''' builders look rows up in it by ID. createEffReportTable must run before FillData because
''' FillData adds rows by column position. The load and close handlers restore and save the window's
''' size and position in Main.dtWindowsPos, and ExportOrders writes the raw machine report rows for
''' the same window to a CSV file.
''' </summary>
Public Class EfficiencyReport
    ''' <summary>
    ''' Holds one row per resource. FillData fills it, the grid displays it, and both diagram
    ''' builders look rows up in it by the "ID" column.
    ''' </summary>
    Dim dtEffReport As DataTable


    Private Sub EfficiencyReport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim rFormPos As DataRow()
        ' Window geometry is keyed by the form's Name; if no row exists yet, the designer size and
        ' position are kept.
        rFormPos = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")

        If rFormPos.Count > 0 Then
            Me.Height = CInt(rFormPos(0).Item("Height"))
            Me.Width = CInt(rFormPos(0).Item("Width"))
            Me.Location = New Point(CInt(rFormPos(0).Item("X")), CInt(rFormPos(0).Item("Y")))
        End If

        'Datecheck
        dtStart.CustomFormat = Main.DateTimeFormat
        dtEnd.CustomFormat = Main.DateTimeFormat
        ' The default window starts at Main.startTime or one hour ago, whichever is later, and
        ' ends now.
        If Main.startTime > Now.AddHours(-1) Then
            dtStart.Text = Main.startTime
        Else
            dtStart.Text = Now.AddHours(-1)
        End If

        dtEnd.Text = Now

        ' The table must exist before FillData clears it and adds rows, and it is bound to the
        ' grid only after it is filled.
        createEffReportTable()
        FillData()

        dgvMachineReport.DataSource = dtEffReport
    End Sub

    Private Sub createEffReportTable()
        Dim dcPicture As New DataColumn("Picture")
        dcPicture.DataType = GetType(Bitmap)
        Dim dcID As New DataColumn("ID")
        dcID.DataType = GetType(Integer)
        Dim dcName As New DataColumn("Name")
        dcName.DataType = GetType(String)
        Dim dcCalculatedProductionTime As New DataColumn("Automatic Mode")
        dcCalculatedProductionTime.DataType = GetType(TimeSpan)
        Dim dcCalculatedLoadTime As New DataColumn("Manual Mode")
        dcCalculatedLoadTime.DataType = GetType(TimeSpan)
        Dim dcCalculatedWorktime As New DataColumn("Busy")
        dcCalculatedWorktime.DataType = GetType(TimeSpan)
        Dim dcCalculatedReset As New DataColumn("Reset")
        dcCalculatedReset.DataType = GetType(TimeSpan)
        Dim dcCalculatedError_L0 As New DataColumn("ErrorL0")
        dcCalculatedError_L0.DataType = GetType(TimeSpan)
        Dim dcCalculatedError_L1 As New DataColumn("ErrorL1")
        dcCalculatedError_L1.DataType = GetType(TimeSpan)
        Dim dcCalculatedError_L2 As New DataColumn("ErrorL2")
        dcCalculatedError_L2.DataType = GetType(TimeSpan)
        Dim dcCalculatedTotal As New DataColumn("Total Time")
        dcCalculatedTotal.DataType = GetType(TimeSpan)
        Dim dcCalculatedYield As New DataColumn("Yield")
        dcCalculatedYield.DataType = GetType(Integer)
        Dim dcCalculatedScrap As New DataColumn("Scrap")
        dcCalculatedScrap.DataType = GetType(Integer)

        ' Columns are added in a different order from their declarations, and FillData's Rows.Add
        ' is positional: Picture, ID, Name, Yield, Scrap, the seven state times, then Total Time.
        dtEffReport = New DataTable
        dtEffReport.Columns.Add(dcPicture)
        dtEffReport.Columns.Add(dcID)
        dtEffReport.Columns.Add(dcName)
        dtEffReport.Columns.Add(dcCalculatedYield)
        dtEffReport.Columns.Add(dcCalculatedScrap)
        dtEffReport.Columns.Add(dcCalculatedProductionTime)
        dtEffReport.Columns.Add(dcCalculatedLoadTime)
        dtEffReport.Columns.Add(dcCalculatedWorktime)
        dtEffReport.Columns.Add(dcCalculatedReset)
        dtEffReport.Columns.Add(dcCalculatedError_L0)
        dtEffReport.Columns.Add(dcCalculatedError_L1)
        dtEffReport.Columns.Add(dcCalculatedError_L2)
        dtEffReport.Columns.Add(dcCalculatedTotal)
    End Sub

    Sub FillData()
        Dim dbcmd As New DbCommand

        ' The picker text is converted back to a Date so it can be reformatted for the SQL text
        ' below.
        Dim StartTime As Date = dtStart.Text
        Dim EndTime As Date = dtEnd.Text
        ' These strings are embedded between # delimiters as date literals, so both bounds of the
        ' window are inclusive in the query.
        Dim startTimeformatted As String = StartTime.ToString("yyyy-MM-dd HH:mm:ss")
        Dim endTimeformatted As String = EndTime.ToString("yyyy-MM-dd HH:mm:ss")

        dbcmd.Open()

        'Load list of resources
        Dim dtResourceList As DataTable = dbcmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.IP, tblResource.Picture FROM tblResource WHERE (((tblResource.ResourceID)>0));")
        'Loads list of parts for time calculation
        Dim dtMachineReport As DataTable = dbcmd.SqlCommand("SELECT tblMachineReport.* FROM tblMachineReport WHERE (((tblMachineReport.[TimeStamp])<=#" & endTimeformatted & "#) AND ((tblMachineReport.[TimeStamp])>=#" & startTimeformatted & "#))")

        ' Rows are cleared first so that reloading replaces the report instead of appending a
        ' second copy.
        dtEffReport.Rows.Clear()

        'Calculated Times
        For Each drResource As DataRow In dtResourceList.Rows
            'Clear rounded values of calculated Times
            'Reference
            'ae(0)=Automatik
            'ae(1)=CalculatedLoad
            'ae(2)=CalculatedWorktime
            'ae(3)=Reset
            'ae(4)=ErrorL0
            'ae(5)=ErrorL1
            'ae(6)=ErrorL2
            Dim ae(7) As Integer

            ' ae accumulates whole seconds per state; entry n is fed by machine report column n+2,
            ' which is read as a true/false state flag.
            Dim ResourceID As Integer = drResource("ResourceID")

            'Filter datatable for the selected resource ID
            Dim drCurrentMachineReport() As DataRow
            ' Sorting newest first is essential: each entry's state is taken to last from its own
            ' timestamp until the next newer entry, or until EndTime for the newest.
            drCurrentMachineReport = dtMachineReport.Select("ResourceID=" & drResource("ResourceID"), "TimeStamp DESC")

            'Calculate Duration Time of each States. drCurrentMachineReport() contains the list of entries
            If drCurrentMachineReport.Count > 0 Then 'if there is history report...
                Dim timecnt As Integer = 0
                ' prevtime always holds the timestamp of the newer neighbour. It starts at EndTime
                ' so that a single entry falls into the last branch and is measured from EndTime.
                Dim prevtime As Date = EndTime
                For Each dr As DataRow In drCurrentMachineReport
                    'Is first run? If yes, the timespan from n-1 to now will be added to ae()
                    If timecnt = 0 And drCurrentMachineReport.Count > 1 Then
                        Dim time As Date = CDate(dr("TimeStamp"))
                        ' Example window 08:00–09:00 with entries at 08:50, 08:30 and 08:10: this
                        ' first branch credits 600 s, 09:00 minus 08:50, to each state flagged in
                        ' the 08:50 entry.
                        Dim result As TimeSpan = EndTime - time
                        'for each column of the datatable a column will be added to ae()
                        For column = 2 To dtMachineReport.Columns.Count - 1
                            'if true, the current active property will be added to ae() with the calculated timespan
                            If dr(column) Then
                                ae(column - 2) += result.TotalSeconds
                            End If
                        Next
                        'IF its the n-x time
                    ElseIf timecnt > 0 And timecnt < drCurrentMachineReport.Count - 1 Then
                        Dim time As Date = CDate(dr("TimeStamp"))
                        ' In the example, the 08:30 entry receives 1200 s (08:50 minus 08:30).
                        Dim result As TimeSpan = prevtime - time
                        'for each column of the datatable a column will be added to ae()
                        For column = 2 To dtMachineReport.Columns.Count - 1
                            'if true, the current active property will be added to ae() with the calculated timespan
                            If dr(column) Then
                                ae(column - 2) += result.TotalSeconds
                            End If
                        Next
                    ElseIf timecnt = drCurrentMachineReport.Count - 1 Then
                        Dim time As Date = CDate(dr("TimeStamp"))
                        ' The oldest entry in the window receives the gap to its newer neighbour;
                        ' in the example, 1200 s for 08:10.
                        Dim result As TimeSpan = prevtime - time
                        'for each column of the datatable a column will be added to ae()
                        For column = 2 To dtMachineReport.Columns.Count - 1
                            'if true, the current active property will be added to ae() with the calculated timespan
                            If dr(column) Then
                                ae(column - 2) += result.TotalSeconds
                            End If
                        Next
                        prevtime = CDate(dr("TimeStamp"))
                        ' The stretch from StartTime to the oldest entry (08:10 minus 08:00 = 600
                        ' s in the example) is credited to the states of the newest record before
                        ' the window, so the four spans add up to the full 3600 s.
                        result = prevtime - StartTime
                        ' Separate query per resource: the latest report for this ResourceID with
                        ' a timestamp strictly before the window start.
                        Dim dtAdditionalReportRecord As DataTable = dbcmd.SqlCommand("SELECT TOP 1 tblMachineReport.*, tblMachineReport.ResourceID FROM tblMachineReport WHERE (((tblMachineReport.TimeStamp)<#" & startTimeformatted & "#) AND ((tblMachineReport.ResourceID)=" & ResourceID & ")) ORDER BY tblMachineReport.TimeStamp DESC;")
                        'for each column of the datatable a column will be added to ae()
                        For column = 2 To dtMachineReport.Columns.Count - 1
                            'if true, the current active property will be added to ae() with the calculated timespan
                            If dtAdditionalReportRecord(0) IsNot Nothing AndAlso dtAdditionalReportRecord(0)(column) Then
                                ae(column - 2) += result.TotalSeconds
                            End If
                        Next
                    End If
                    timecnt += 1
                    ' Advance prevtime so the next, older entry is measured against this one.
                    prevtime = CDate(dr("TimeStamp"))
                Next
            End If

            Dim OEE_Yield As Integer

            ' The Integer seconds go into the seconds argument of the days/hours/minutes/seconds
            ' constructor; the Double TotalSeconds values were already rounded when added to ae.
            Dim CalculatedAutomatic As New TimeSpan(0, 0, 0, ae(0))
            Dim CalculatedLoad As New TimeSpan(0, 0, 0, ae(1))
            Dim CalculatedWorktime As New TimeSpan(0, 0, 0, ae(2))
            Dim CalculatedReset As New TimeSpan(0, 0, 0, ae(3))
            Dim CalculatedError_L0 As New TimeSpan(0, 0, 0, ae(4))
            Dim CalculatedError_L1 As New TimeSpan(0, 0, 0, ae(5))
            Dim CalculatedError_L2 As New TimeSpan(0, 0, 0, ae(6))

            'Total Time
            Dim totaltime As Date = dtStart.Text
            ' Total Time is the same for every resource: the picker end minus the picker start.
            Dim getTotal As TimeSpan = CDate(dtEnd.Text) - totaltime

            'Yieldcounter
            Dim Yield As Integer = 0
            Dim scrap As Integer = 0
            ' Parts are counted over the same inclusive window; a row with ErrorId 0 counts as
            ' yield, and any other value counts as scrap.
            Dim dtParts As DataTable = dbcmd.SqlCommand("SELECT tblPartsReport.* FROM tblPartsReport WHERE TimeStamp >= #" & startTimeformatted & "# AND TimeStamp <= #" & endTimeformatted & "# AND ResourceID = " & drResource("ResourceID"))
            For Each dr As DataRow In dtParts.Rows
                If dr("ErrorId") = 0 Then
                    Yield += 1
                Else
                    scrap += 1
                End If
            Next

            'Select Picture for Report
            Dim Pic1 As Image = System.Drawing.Image.FromFile(drResource("Picture"))
            Dim PicForResource As Image
            PicForResource = PicResizeByWidth(Pic1, 28)

            ' The argument order must match the column order set in createEffReportTable.
            dtEffReport.Rows.Add(PicForResource, drResource("ResourceID"), drResource("ResourceName"), Yield, scrap, CalculatedAutomatic, CalculatedLoad, CalculatedWorktime, CalculatedReset, CalculatedError_L0, CalculatedError_L1, CalculatedError_L2, getTotal)
        Next
        dbcmd.Close()
    End Sub

    Function PicResizeByWidth(ByVal SourceImage As Image, ByVal NewWidth As Integer) As Image

        ' Height scales by the same factor as width, so the aspect ratio is kept; for example,
        ' 200×100 to width 28 gives 0.14 × 100 = 14.
        Dim NewHeight As Integer = Convert.ToInt32(CDec(NewWidth / SourceImage.Width) * SourceImage.Height)
        Dim Result As System.Drawing.Bitmap = New System.Drawing.Bitmap(NewWidth, NewHeight)

        ' Draws the whole source image stretched into the new bitmap's bounds; the Graphics object
        ' is disposed when the block ends.
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Result)
            g.DrawImage(SourceImage, New Rectangle(0, 0, NewWidth, NewHeight))
        End Using
        Return Result
    End Function

    Private Sub bttLoad_Click(sender As System.Object, e As System.EventArgs) Handles bttLoad.Click

        'Reference the Selected Rows
        Dim selectedrows(dgvMachineReport.Rows.Count - 1) As Integer
        Dim cnt As Integer = 0

        For Each rw As DataGridViewRow In dgvMachineReport.Rows
            If rw.Selected Then
                selectedrows(cnt) = 1
            Else
                selectedrows(cnt) = 0
            End If
            cnt += 1
        Next
        'Load the new values
        FillData()

        'Select the reference  
        cnt = 0
        For Each rw As DataGridViewRow In dgvMachineReport.Rows
            If selectedrows(cnt) = 1 Then
                rw.Selected = True
            Else
                rw.Selected = False
            End If
            cnt += 1
        Next

    End Sub

    Private Sub dgvMachineReport_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvMachineReport.SelectionChanged
        'Diagram Duration
        CreateDurationDiagram()
        'Diagram Quantity
        Try
            createQuantityDiagram()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub createQuantityDiagram()
        ' Clearing the series first keeps repeated selection changes from stacking duplicate
        ' series.
        chQunatity.Series.Clear()

        'Create a new DataTable with differt columns
        Dim dtChartSource As New DataTable
        dtChartSource.Columns.Add("Resource")
        dtChartSource.Columns.Add("Yield")
        dtChartSource.Columns.Add("Scrap")

        Dim drSelectedReportData() As DataRow

        'Diagram for Quantity Control
        For Each dgvr As DataGridViewRow In dgvMachineReport.SelectedRows
            Dim ResourceID As Integer = dgvr.Cells("ID").Value
            ' The grid's ID cell is used to find the matching dtEffReport row; the first match
            ' supplies the name and counts.
            drSelectedReportData = dtEffReport.Select("ID = " & ResourceID)
            'Fill the datatable
            dtChartSource.Rows.Add(ResourceID & " | " & drSelectedReportData(0)("Name"), drSelectedReportData(0)("Yield"), drSelectedReportData(0)("Scrap"))

        Next

        chQunatity.DataSource = dtChartSource

        ' Two series share the Resource X values, so each resource shows a Yield and a Scrap value
        ' side by side.
        chQunatity.Series.Add("Yield")
        chQunatity.Series("Yield").XValueMember = "Resource"
        chQunatity.Series("Yield").YValueMembers = "Yield"

        chQunatity.Series.Add("Scrap")
        chQunatity.Series("Scrap").XValueMember = "Resource"
        chQunatity.Series("Scrap").YValueMembers = "Scrap"

    End Sub

    Private Sub CreateDurationDiagram()
        chEfficiency.Series.Clear()

        'Create a new DataTable with differt columns
        Dim dtChartSource As New DataTable
        dtChartSource.Columns.Add("Type")
        dtChartSource.Columns.Add("Time")

        Dim drSelectedReportData() As DataRow

        Try
            ' The sums add up across all selected resources, so the pie shows their combined time
            ' split.
            Dim _SumWorking As New TimeSpan
            Dim _SumIdle As New TimeSpan
            Dim _SumError As New TimeSpan
            Dim _SumStartup As New TimeSpan

            'Duration Control
            For Each dgvr As DataGridViewRow In dgvMachineReport.SelectedRows
                Dim ResourceID As Integer = dgvr.Cells("ID").Value
                drSelectedReportData = dtEffReport.Select("ID = " & ResourceID)
                'Calculate Total Times
                _SumWorking = _SumWorking + CType(drSelectedReportData(0)("Busy"), TimeSpan)
                ' Idle is whatever is not Busy: for example, Total 3600 s with Busy 2400 s gives
                ' Idle 1200 s.
                _SumIdle = _SumIdle + CType(drSelectedReportData(0)("Total Time"), TimeSpan) - CType(drSelectedReportData(0)("Busy"), TimeSpan)
                ' Only ErrorL0 and ErrorL1 go into the Error slice; ErrorL2 and Automatic Mode are
                ' not charted.
                _SumError = _SumError + CType(drSelectedReportData(0)("ErrorL0"), TimeSpan) + CType(drSelectedReportData(0)("ErrorL1"), TimeSpan)
                ' Startup combines Manual Mode and Reset time.
                _SumStartup = _SumStartup + CType(drSelectedReportData(0)("Manual Mode"), TimeSpan) + CType(drSelectedReportData(0)("Reset"), TimeSpan)
            Next

            ' Times are charted as total seconds so the pie slices are sized in proportion to
            ' duration.
            dtChartSource.Rows.Add("Work", _SumWorking.TotalSeconds)
            dtChartSource.Rows.Add("Idle", _SumIdle.TotalSeconds)
            dtChartSource.Rows.Add("Error", _SumError.TotalSeconds)
            dtChartSource.Rows.Add("Startup", _SumStartup.TotalSeconds)

            chEfficiency.DataSource = dtChartSource

            chEfficiency.Series.Add("Serie1")
            chEfficiency.Series("Serie1").ChartType = DataVisualization.Charting.SeriesChartType.Pie
            chEfficiency.Series("Serie1").XValueMember = "Type"
            chEfficiency.Series("Serie1").YValueMembers = "Time"
            chEfficiency.Series("Serie1")("PieLabelStyle") = "Outside"

            chEfficiency.ChartAreas("ChartArea1").Area3DStyle.Enable3D = True

            chEfficiency.ChartAreas("ChartArea1").BackColor = Color.Transparent

            chEfficiency.Legends(0).BackColor = Color.Transparent

        Catch ex As Exception

        End Try
    End Sub

    Private Sub bttExport_Click(sender As Object, e As EventArgs) Handles bttExport.Click
        ExportOrders()
    End Sub

    Private Sub ExportOrders()
        Dim dirmydocs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        sfdExport.InitialDirectory = dirmydocs
        sfdExport.Filter = " (*.csv)|*.csv"
        sfdExport.FileName = "EfficencyReport"

        'scan or exit sub
        Dim SelectedPath As String
        ' Cancelling the dialog leaves without querying the database or writing a file.
        If sfdExport.ShowDialog() <> Windows.Forms.DialogResult.OK Then : Exit Sub
        Else : SelectedPath = sfdExport.FileName
        End If


        'fullfile name
        Dim fullfile As String = SelectedPath

        'Create DataTable and Columns
        Dim dtReportData As New DataTable
        Dim dcID As New DataColumn("ID")
        dcID.DataType = GetType(Integer)
        Dim dcTimeStamp As New DataColumn("TimeStamp")
        dcTimeStamp.DataType = GetType(DateTime)
        dcTimeStamp.ColumnName = "TimeStamp"
        ' These nine columns receive the first nine columns of each machine report row by
        ' position; the names here only label the CSV output.
        Dim dcAutomaicMode As New DataColumn("AutomaicMode")
        dcAutomaicMode.DataType = GetType(Integer)
        Dim dcManualMode As New DataColumn("ManualMode")
        dcManualMode.DataType = GetType(Integer)
        Dim dcBusy As New DataColumn("Busy")
        dcBusy.DataType = GetType(Integer)
        Dim dcReset As New DataColumn("Reset")
        dcReset.DataType = GetType(Integer)
        Dim dcErrorL0 As New DataColumn("ErrorL0")
        dcErrorL0.DataType = GetType(Integer)
        Dim dcErrorL1 As New DataColumn("ErrorL1")
        dcErrorL1.DataType = GetType(Integer)
        Dim dcErrorL2 As New DataColumn("ErrorL2")
        dcErrorL2.DataType = GetType(Integer)

        dtReportData.TableName = "MachineReport"

        dtReportData.Columns.Add(dcID)
        dtReportData.Columns.Add(dcTimeStamp)
        dtReportData.Columns.Add(dcAutomaicMode)
        dtReportData.Columns.Add(dcManualMode)
        dtReportData.Columns.Add(dcBusy)
        dtReportData.Columns.Add(dcReset)
        dtReportData.Columns.Add(dcErrorL0)
        dtReportData.Columns.Add(dcErrorL1)
        dtReportData.Columns.Add(dcErrorL2)


        Dim dbcmd As New DbCommand

        Dim StartTime As Date = dtStart.Text
        Dim EndTime As Date = dtEnd.Text
        Dim startTimeformatted As String = StartTime.ToString("yyyy-MM-dd HH:mm:ss")
        Dim endTimeformatted As String = EndTime.ToString("yyyy-MM-dd HH:mm:ss")

        dbcmd.Open()

        'Loads list of parts for time calculation
        Dim dtMachineReport As DataTable = dbcmd.SqlCommand("SELECT tblMachineReport.* FROM tblMachineReport WHERE (((tblMachineReport.[TimeStamp])<=#" & endTimeformatted & "#) AND ((tblMachineReport.[TimeStamp])>=#" & startTimeformatted & "#))")

        For Each dr As DataRow In dtMachineReport.Rows
            ' Values are copied by index 0–8, so the export depends on the column order of
            ' tblMachineReport.
            dtReportData.Rows.Add(dr(0), dr(1), dr(2), dr(3), dr(4), dr(5), dr(6), dr(7), dr(8))
        Next

        dbcmd.Close()

        'fill CSV-String with datatable
        Dim t As New Tools
        Dim csvString As String
        ' Tools.table_to_csv turns the filled table into one string, which is then written out in
        ' a single call.
        csvString = t.table_to_csv(dtReportData)

        ' The append argument is False, so an existing file at the chosen path is overwritten.
        My.Computer.FileSystem.WriteAllText(fullfile, csvString, False)

    End Sub

    Private Sub bttRefresh_Click(sender As Object, e As EventArgs) Handles bttRefresh.Click

        'Reference the Selected Rows
        Dim selectedrows(dgvMachineReport.Rows.Count - 1) As Integer
        Dim cnt As Integer = 0

        For Each rw As DataGridViewRow In dgvMachineReport.Rows
            If rw.Selected Then
                selectedrows(cnt) = 1
            Else
                selectedrows(cnt) = 0
            End If
            cnt += 1
        Next
        'Load the new values

        'Update FormView
        'Datecheck
        If Main.startTime > Now.AddHours(-1) Then
            dtStart.Text = Main.startTime
        Else
            dtStart.Text = Now.AddHours(-1)
        End If

        dtEnd.Text = Now

        FillData()

        'Select the reference  
        cnt = 0
        For Each rw As DataGridViewRow In dgvMachineReport.Rows
            If selectedrows(cnt) = 1 Then
                rw.Selected = True
            Else
                rw.Selected = False
            End If
            cnt += 1
        Next

    End Sub

    Private Sub EfficiencyReport_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim rFormPos As DataRow()

        ' Saves the current geometry so the next load can restore it from this row.
        rFormPos = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")

        If rFormPos.Count = 0 Then
            ' A new row's values go in positionally as Name, Height, Width, X, Y, matching the
            ' field names read back on load.
            Main.dtWindowsPos.Rows.Add(Me.Name, Size.Height, Size.Width, Location.X, Location.Y)
        Else
            rFormPos(0).Item("Height") = Size.Height
            rFormPos(0).Item("Width") = Size.Width
            rFormPos(0).Item("X") = Location.X
            rFormPos(0).Item("Y") = Location.Y
        End If
    End Sub
End Class
