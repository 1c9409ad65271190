' Computes, for each machine resource, availability, efficiency, quality and their product (OEE)
' over a chosen time range, and shows them in a grid and a bar chart. On load the form restores
' saved window geometry, sets the default range, builds the result table and fills it. FillData
' reads resources, steps, machine-state records and part records, derives the ratios, clamps each
' to 0..1 and adds one row per resource with a resized picture. Selecting grid rows redraws the
' chart from that table. The load button refills the table while keeping the row selection by
' position, and closing the form writes its geometry back to the shared Main.dtWindowsPos table.
Imports System
Imports System.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.XML.XPath
Imports System.ComponentModel
Public Class OEE_Report

    ''' <summary>
    ''' Result table with one row per resource. It is created once by createEffReportTable and then
    ''' emptied and refilled by FillData; the grid is bound to it and the chart reads from it.
    ''' </summary>
    Dim dtOeeReport As DataTable

    Private Sub OEE_Report_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Saved geometry is looked up by form name in the table that FormClosed writes to, so on
        ' the first open nothing is found and the designer size and position stay.
        Dim foundRows As DataRow() = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")

        If foundRows.Count > 0 Then
            Me.Height = foundRows(0)("Height")
            Me.Width = foundRows(0)("Width")

            Me.Location = New Point(CInt(foundRows(0)("X")), CInt(foundRows(0)("Y")))
        End If

        dtStart.CustomFormat = Main.DateTimeFormat
        dtEnd.CustomFormat = Main.DateTimeFormat

        ' The start defaults to one hour ago, unless Main.startTime is later. For example, if it
        ' was 20 minutes ago, the range starts there.
        If Main.startTime > Now.AddHours(-1) Then
            dtStart.Text = Main.startTime
        Else
            dtStart.Text = Now.AddHours(-1)
        End If

        dtEnd.Text = Now

        ' The table has to exist before FillData, which clears its rows, and the grid is bound
        ' only after it is filled.
        createEffReportTable()
        FillData()

        dgvOeeReport.DataSource = dtOeeReport

    End Sub

    ''' <summary>
    ''' FillData adds rows by position, so the column order here (Picture, ID, Name, OEE,
    ''' Availability, Efficiency, Quality) must match its Rows.Add arguments.
    ''' </summary>
    Private Sub createEffReportTable()

        ' --- Create the Picture column.
        Dim Picture As New DataColumn("Picture")
        Picture.DataType = GetType(System.Drawing.Bitmap)

        ' Define ID column.
        Dim ID As New DataColumn("ID")
        ID.DataType = GetType(Integer)

        ' Define Resource column.
        Dim Name As New DataColumn("Name")
        Name.DataType = GetType(String)

        Dim OEE As New DataColumn("OEE")
        OEE.DataType = GetType(Decimal)

        Dim Availability As New DataColumn("Availability")
        Availability.DataType = GetType(Decimal)

        Dim Efficiency As New DataColumn("Efficiency")
        Efficiency.DataType = GetType(Decimal)

        Dim Quality As New DataColumn("Quality")
        Quality.DataType = GetType(Decimal)

        ' --- Create the table.
        dtOeeReport = New DataTable

        ' --- Add columns into the table.
        dtOeeReport.Columns.Add(Picture)
        dtOeeReport.Columns.Add(ID)
        dtOeeReport.Columns.Add(Name)
        dtOeeReport.Columns.Add(OEE)
        dtOeeReport.Columns.Add(Availability)
        dtOeeReport.Columns.Add(Efficiency)
        dtOeeReport.Columns.Add(Quality)
    End Sub

    Public Sub FillData()
        Cursor.Current = Cursors.WaitCursor


        ' --- Vyprázdníme tabulku.
        dtOeeReport.Rows.Clear()

        ' --- Načteme si radky tabulky tblResource.
        Dim SqlCommand As New DbCommand
        ' One connection serves every query in the loop below and is closed only after the last
        ' resource.
        SqlCommand.Open()
        Dim dtResource As DataTable = SqlCommand.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.IP, tblResource.Picture FROM tblResource WHERE (((tblResource.ResourceID)>0));")

        ' Finished and current steps are loaded once into one table and filtered in memory for
        ' each resource. UNION drops rows that are identical in both tables.
        Dim dtStep As DataTable = SqlCommand.SqlCommand("SELECT tblFinStep.ResourceID, tblFinStep.PlanedEnd, tblFinStep.End FROM tblFinStep UNION SELECT tblStep.ResourceID, tblStep.PlanedEnd, tblStep.End FROM tblStep;")


        Dim StartDTime As Date = CDate(dtStart.Text)
        Dim EndDTime As Date = CDate(dtEnd.Text)
        ' This is the availability denominator. If the end is before the start it is negative.
        Dim timeSpanAll As TimeSpan = EndDTime - StartDTime

        ' 'yyyy-MM-dd HH:mm:ss'
        Dim StartDTSql As String = StartDTime.ToString("yyyy-MM-dd HH:mm:ss")
        Dim EndDTSql As String = EndDTime.ToString("yyyy-MM-dd HH:mm:ss")

        ' --- Create MachineReport table for selected time
        Dim dtMachineReport As DataTable = SqlCommand.SqlCommand("SELECT tblMachineReport.* " &
                                   "FROM tblMachineReport " &
                                   "WHERE (((tblMachineReport.[TimeStamp])<=#" & EndDTSql & "#) AND ((tblMachineReport.[TimeStamp])>=#" & StartDTSql & "#))")

        ' --- Pro kazdy stroj z tblResource.
        For Each rowResource As DataRow In dtResource.Rows

            Dim ResourceID As Integer = CInt(rowResource("ResourceID"))
            Dim AutomaticSeconds As Integer = 0 ' --- Pro uložení součtu jednotlivých intervalů, kdy je stroj v sobě režimu.

            ' Records are sorted newest first, so each record's automatic interval runs from its
            ' own timestamp up to the next newer one, held in lastTimeStamp.
            Dim drMachines As DataRow() = dtMachineReport.Select("ResourceID=" & rowResource("ResourceID"), "TimeStamp DESC")


            ' A machine with no state change in the range keeps AutomaticSeconds at 0, so its
            ' availability is 0.
            If drMachines.Count > 0 Then ' --- pokud nyní existuje v tabulce tblMachineReport pro daný stroj stav

                Dim counter As Integer = 0
                Dim lastTimeStamp As Date = EndDTime ' --- nejnovější záznam v časovém období platí až do jeho konce

                ' Worked example for a range of 10:00–11:00 with records at 10:40 (auto) and 10:10
                ' (manual), and 09:50 (auto) before the range. 10:40 adds 11:00−10:40 = 1200 s;
                ' 10:10 adds nothing for 10:10–10:40; the 09:50 state covers 10:00–10:10 and adds
                ' 600 s. That gives 1800 s, so availability is 0.5.
                For Each rowReport As DataRow In drMachines
                    ' With a single record this branch is skipped and the last branch handles it,
                    ' using lastTimeStamp = EndDTime, so the end-to-record span is still counted.
                    If counter = 0 And drMachines.Count > 1 Then
                        Dim forTimeStamp As Date = CDate(rowReport("TimeStamp"))
                        Dim timeDifference As TimeSpan = CDate(dtEnd.Text) - forTimeStamp

                        If CBool(rowReport("AutomaticMode")) Then
                            AutomaticSeconds += timeDifference.TotalSeconds
                        End If
                    ElseIf 0 < counter And counter < drMachines.Count - 1 Then
                        Dim beforeTimeStamp As Date = CDate(rowReport("TimeStamp"))
                        Dim timeDifference As TimeSpan = lastTimeStamp - beforeTimeStamp
                        If CBool(rowReport("AutomaticMode")) Then
                            AutomaticSeconds += timeDifference.TotalSeconds
                        End If

                    ElseIf counter = drMachines.Count - 1 Then

                        Dim beforeTimeStamp As Date = CDate(rowReport("TimeStamp"))
                        Dim timeDifference As TimeSpan = lastTimeStamp - beforeTimeStamp

                        If CBool(rowReport("AutomaticMode")) Then
                            AutomaticSeconds += timeDifference.TotalSeconds
                        End If
                        lastTimeStamp = CDate(rowReport("TimeStamp"))

                        Dim forTimeStamp As Date = CDate(dtStart.Text)
                        timeDifference = lastTimeStamp - forTimeStamp

                        Dim dtBefore As DataTable = SqlCommand.SqlCommand("SELECT TOP 1 tblMachineReport.*, tblMachineReport.ResourceID " &
                              "FROM tblMachineReport " &
                              "WHERE (((tblMachineReport.TimeStamp)<#" & StartDTSql & "#) AND ((tblMachineReport.ResourceID)=" & ResourceID & ")) " &
                              "ORDER BY tblMachineReport.TimeStamp DESC;")

                        If dtBefore(0) IsNot Nothing AndAlso CBool(dtBefore(0)("AutomaticMode")) Then
                            AutomaticSeconds += timeDifference.TotalSeconds
                        End If
                    End If
                    counter += 1
                    lastTimeStamp = CDate(rowReport("TimeStamp"))
                Next
            End If


            Dim timeSpanAuto As TimeSpan = New System.TimeSpan(0, 0, 0, AutomaticSeconds)
            Dim availability As Decimal = Nothing
            ' Availability is the share of the whole range spent in automatic mode. Example: 3000
            ' s of a 3600 s range gives 0.833. A range of zero seconds gives 0.
            If timeSpanAll.TotalSeconds <> 0 Then availability = timeSpanAuto.TotalSeconds / timeSpanAll.TotalSeconds

            ' A part with ErrorId 0 counts as good and any other value counts as faulty.
            Dim goodParts As Integer = 0 ' --- pocet povych clanku z dane doby
            Dim faultyParts As Integer = 0 ' --- pocet uplne spatnych clanku z dane doby

            Dim dtPartsReport As DataTable = SqlCommand.SqlCommand("SELECT tblPartsReport.* " &
                                   "FROM tblPartsReport " &
                                   "WHERE TimeStamp >= #" & StartDTSql & "# AND TimeStamp <= #" & EndDTSql & "# AND ResourceID = " & rowResource("ResourceID"))

            For Each rowParts As DataRow In dtPartsReport.Rows

                If rowParts.Item("ErrorId") = 0 Then
                    goodParts += 1
                Else
                    faultyParts += 1
                End If
            Next

            Dim quality As Decimal = Nothing

            ' quality = (good − faulty) / good. For example, 10 good and 2 faulty give 0.8. More
            ' faulty than good gives a negative value, which is clamped to 0 below. No good parts
            ' gives 0.
            If goodParts = 0 Then
                quality = 0
            Else
                quality = (goodParts - faultyParts) / goodParts
            End If

            ' Steps whose planned end, or actual end, lies strictly inside the range are counted.
            ' The bounds are the picker texts, compared as quoted literals.
            Dim planingSteps As Integer = dtStep.Select("ResourceID = " & rowResource("ResourceID") & " and PlanedEnd < " & "'" & dtEnd.Text & "'" & " and PlanedEnd > " & "'" & dtStart.Text & "'").Count
            Dim realFinishedSteps As Integer = dtStep.Select("ResourceID = " & rowResource("ResourceID") & " and End < " & "'" & dtEnd.Text & "'" & " and End > " & "'" & dtStart.Text & "'").Count
            Dim efficiency As Decimal = Nothing
            ' efficiency = finished / planned. For example, 6 finished of 8 planned gives 0.75.
            ' More finished than planned is clamped to 1 below.
            If realFinishedSteps = 0 Or planingSteps = 0 Then
                efficiency = 0
            Else
                efficiency = realFinishedSteps / planingSteps
            End If

            ' OEE is the product of the unclamped components and is then clamped itself. For
            ' example, 0.5 × 0.8 × 0.75 = 0.3.
            Dim OEE As Decimal = efficiency * quality * availability

            Dim myTools As New Tools
            ' The Picture column holds a file path. The image is loaded and scaled to a width of
            ' 28 for the grid's picture column.
            Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(rowResource("Picture"))
            Dim newPic As System.Drawing.Image = myTools.PicResizeByWidth(img, 28)
            If OEE > 1 Then
                OEE = 1
            ElseIf OEE < 0 Then
                OEE = 0
            End If

            If availability > 1 Then
                availability = 1
            ElseIf availability < 0 Then
                availability = 0
            End If

            If efficiency > 1 Then
                efficiency = 1
            ElseIf efficiency < 0 Then
                efficiency = 0
            End If

            If quality > 1 Then
                quality = 1
            ElseIf quality < 0 Then
                quality = 0
            End If
            dtOeeReport.Rows.Add(newPic, rowResource("ResourceID"), rowResource("ResourceName"), OEE, availability, efficiency, quality)


        Next
        SqlCommand.Close()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub dgvOeeReport_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOeeReport.SelectionChanged

        Try

            ' Any exception while building the chart is shown as a message box instead of leaving
            ' the selection handler.
            OeeDiagram()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The chart is rebuilt from scratch on each selection. Series are cleared, a fresh table is
    ''' filled with only the selected rows, and four bar series are bound to it on one 0–1 axis.
    ''' </summary>
    Private Sub OeeDiagram()
        chOEE.Series.Clear()

        Dim dt As New DataTable
        Dim OEE As DataColumn = New DataColumn("OEE")
        OEE.DataType = GetType(Decimal)

        Dim Availability As DataColumn = New DataColumn("Availability")
        Availability.DataType = GetType(Decimal)

        Dim Efficiency As DataColumn = New DataColumn("Efficiency")
        Efficiency.DataType = GetType(Decimal)

        Dim Quality As DataColumn = New DataColumn("Quality")
        Quality.DataType = GetType(Decimal)

        dt.Columns.Add("Resource")
        dt.Columns.Add(OEE)
        dt.Columns.Add(Availability)
        dt.Columns.Add(Efficiency)
        dt.Columns.Add(Quality)

        For Each DatagridviewRowSelected As DataGridViewRow In dgvOeeReport.SelectedRows

            ' The grid row index is used to index dtOeeReport directly, which relies on the grid
            ' keeping the table's row order. The values are then read through a Select by ID.
            Dim selectedresourceRowId As Integer = dtOeeReport.Rows(DatagridviewRowSelected.Index).Item("ID")
            Dim drRow As DataRow() = dtOeeReport.[Select]("ID = " & selectedresourceRowId)

            ' The category label reads "ID | Name", for example "3 | Press".
            dt.Rows.Add(selectedresourceRowId & " | " & dtOeeReport.Rows(DatagridviewRowSelected.Index).Item("Name"), drRow(0)("OEE"), drRow(0)("Availability"), drRow(0)("Efficiency"), drRow(0)("Quality"))
        Next
        chOEE.DataSource = dt
        chOEE.Series.Add("OEE")
        chOEE.Series("OEE").ChartType = DataVisualization.Charting.SeriesChartType.Bar
        chOEE.Series("OEE").XValueMember = "Resource"
        chOEE.Series("OEE").YValueMembers = "OEE"

        chOEE.Series.Add("Availability")
        chOEE.Series("Availability").ChartType = DataVisualization.Charting.SeriesChartType.Bar
        chOEE.Series("Availability").XValueMember = "Resource"
        chOEE.Series("Availability").YValueMembers = "Availability"

        chOEE.Series.Add("Efficiency")
        chOEE.Series("Efficiency").ChartType = DataVisualization.Charting.SeriesChartType.Bar
        chOEE.Series("Efficiency").XValueMember = "Resource"
        chOEE.Series("Efficiency").YValueMembers = "Efficiency"

        chOEE.Series.Add("Quality")
        chOEE.Series("Quality").ChartType = DataVisualization.Charting.SeriesChartType.Bar
        chOEE.Series("Quality").XValueMember = "Resource"
        chOEE.Series("Quality").YValueMembers = "Quality"

        chOEE.ChartAreas.Item(0).AxisY.Maximum = 1
        chOEE.ChartAreas.Item(0).AxisY.Minimum = 0
        chOEE.ChartAreas.Item(0).AxisY.Interval = 0.1

        chOEE.Legends.Item(0).Docking = DataVisualization.Charting.Docking.Bottom

    End Sub

    Private Sub bttLoad_Click(sender As Object, e As EventArgs) Handles bttLoad.Click

        ' Selection is remembered as a 1/0 flag per row position, because FillData replaces every
        ' row object.
        Dim selectedRowsbfLoad() As Integer
        ReDim selectedRowsbfLoad(dgvOeeReport.Rows.Count - 1)

        Dim index As Integer = 0

        For Each selectedrow As DataGridViewRow In dgvOeeReport.Rows
            If selectedrow.Selected Then
                selectedRowsbfLoad(index) = 1
            Else
                selectedRowsbfLoad(index) = 0
            End If
            index += 1
        Next

        FillData()

        dgvOeeReport.DataSource = dtOeeReport

        index = 0

        ' The flags are reapplied by position. Positions refer to the same machines as long as the
        ' resource query returns the same machines in the same order.
        For Each selectedRefreshedRow As DataGridViewRow In dgvOeeReport.Rows
            If selectedRowsbfLoad(index) = 1 Then
                selectedRefreshedRow.Selected = True
            Else
                selectedRefreshedRow.Selected = False
            End If
            index += 1
        Next

    End Sub

    Private Sub OEE_Report_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The geometry is stored in the shared table. A new row is added in Name, Height, Width,
        ' X, Y order, or the existing row for this form name is updated.
        Dim dr As DataRow() = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")

        If dr.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name,
                         Me.Size.Height,
                         Me.Size.Width,
                         Me.Location.X,
                         Me.Location.Y)
        Else
            dr(0)("Height") = Me.Size.Height
            dr(0)("Width") = Me.Size.Width
            dr(0)("X") = Me.Location.X
            dr(0)("Y") = Me.Location.Y
        End If
    End Sub

End Class
