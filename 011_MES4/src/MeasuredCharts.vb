' Shows measured process values for a chosen part and chart over a time window: as a time plot of
' each finished step with its limits, and as a histogram of the values. On load the form restores
' its saved size and position, reads the parts that have chart definitions along with their
' charts, and fills the part box; picking a part filters the chart box to that part. The load
' button runs LoadSelectedData, which refills dtChartData and dtChartData2, and only then
' GenChart1 and GenChart2, which draw from those tables. Size and position are written back to
' dtWindowsPos when the form closes.
Imports System.Windows.Forms.DataVisualization.Charting

Public Class MeasuredCharts
    ''' <summary>
    ''' dtPNoSPC and dtCharts are filled once at load; dtChartData, dtChartData2, dtChartDef and
    ''' dtChartValues are rebuilt on each load click and read afterwards by GenChart1 and GenChart2.
    ''' </summary>
    Dim dtPNoSPC, dtCharts, dtChartData, dtChartData2, dtChartDef, dtChartValues As DataTable
    ''' <summary>
    ''' Part pictures keyed by part number as text, so cbPart.SelectedValue.ToString finds the
    ''' picture of the selected part.
    ''' </summary>
    Private newilmagelist As ImageList

    Private Sub MeasuredCharts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The row is the one FormClosed stores under this form's Name; on a first open there is
        ' none and the designer size and position stay.
        Dim rows As DataRow() = dtWindowsPos.Select("Name='" & Name & "'")
        If rows.Count > 0 Then
            Height = rows(0)("Height")
            Width = rows(0)("Width")
            Location = New Point(rows(0)("X"), rows(0)("Y"))
        End If
        LoadDefaultData()
    End Sub

    Private Sub LoadDefaultData()
        Dim sql As New DbCommand
        'load parts
        sql.Open()
        ' A part is listed only if its work plan has a step whose operation has a chart
        ' definition; DISTINCT folds the duplicate rows the joins give when several steps or
        ' charts match.
        dtPNoSPC = sql.SqlCommand("SELECT DISTINCT tblParts.PNo, tblParts.Description, (tblParts.PNo & ' | ' & tblParts.Description) AS DisplayMember, tblParts.Picture FROM ((tblParts INNER JOIN tblWorkPlanDef ON tblParts.WPNo = tblWorkPlanDef.WPNo) INNER JOIN tblStepDef ON tblWorkPlanDef.WPNo = tblStepDef.WPNo) INNER JOIN tblChartDef ON tblStepDef.OpNo = tblChartDef.OpNo;")

        ' Every chart of every part, with its PNo, so cbPart_SelectedIndexChanged can narrow the
        ' list by filtering instead of querying again.
        dtCharts = sql.SqlCommand("SELECT tblChartDef.ChartNo, tblChartDef.Description, tblParts.PNo FROM (tblParts INNER JOIN tblStepDef ON tblParts.WPNo = tblStepDef.WPNo) INNER JOIN tblChartDef ON tblStepDef.OpNo = tblChartDef.OpNo;")

        sql.Close()


        Try

            Dim images As New ImageList
            images.ImageSize = New Size(159, 114)
            Dim PartTools As New Tools
            For Each row As DataRow In dtPNoSPC.Rows
                Dim PNo As Integer = row("PNo")
                Dim imgListImage As Image
                Try
                    ' A missing or unreadable picture path falls back to the default image, so
                    ' every listed part gets an image under its key.
                    imgListImage = Image.FromFile(row("Picture"))
                Catch ex As Exception
                    imgListImage = Image.FromFile("Pictures/Default/empty.png")
                End Try
                ' The integer part number becomes the image key as text, e.g. part 12 is stored
                ' under "12".
                images.Images.Add(PNo, imgListImage)
            Next
            newilmagelist = images
            ' The members come before the data source: the selection change that binding raises then already
            ' has the part number as SelectedValue (Mono raises no second change when the members are set).
            cbPart.ValueMember = "PNo"
            cbPart.DisplayMember = "DisplayMember"
            cbPart.DataSource = dtPNoSPC
            ' Selecting the first part raises cbPart_SelectedIndexChanged, which shows its picture
            ' and fills the chart box.
            cbPart.SelectedIndex = 0
            ' The default window is the last two hours up to now.
            Me.dtEnd.Text = Now
            Me.dtStart.Text = Now.AddHours(-2)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub cbPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPart.SelectedIndexChanged
        Try
            ' The key is the selected part number as text, matching how the images were added in
            ' LoadDefaultData.
            pbPNo.Image = newilmagelist.Images(cbPart.SelectedValue.ToString)
            ' A fresh BindingSource per change leaves dtCharts itself unfiltered; the filter
            ' compares numerically, e.g. part 12 gives "PNo = 12".
            Dim bsCharts As New BindingSource
            bsCharts.DataSource = dtCharts
            bsCharts.Filter = "PNo = " & cbPart.SelectedValue.ToString
            cbChart.DataSource = bsCharts
            cbChart.ValueMember = "ChartNo"
            cbChart.DisplayMember = "Description"

        Catch ex As Exception

        End Try
    End Sub

    Private Sub bttLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttLoad.Click
        Cursor.Current = Cursors.WaitCursor

        ' Both charts are emptied first; GenChart1 and GenChart2 clear their series again before
        ' adding new ones.
        chTime.Series.Clear()
        chGauss.Series.Clear()
        ' The data must be loaded first, since both chart methods read only the tables this call
        ' fills.
        Me.LoadSelectedData()
        Call GenChart1()
        Call GenChart2()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub LoadSelectedData()
        ' Both selections are read as integers and go straight into the SQL text below.
        Dim SelectedPNo As Integer = Me.cbPart.SelectedValue
        Dim SelectedChartNo As Integer = Me.cbChart.SelectedValue

        ' Month, day, year, then time of day: the order the # date literals in the queries below
        ' are read in.
        Dim startdate As String = dtStart.Value.Month.ToString & "/" & dtStart.Value.Day.ToString & "/" & dtStart.Value.Year.ToString & " " & dtStart.Value.TimeOfDay.ToString
        Dim enddate As String = dtEnd.Value.Month.ToString & "/" & dtEnd.Value.Day.ToString & "/" & dtEnd.Value.Year.ToString & " " & dtEnd.Value.TimeOfDay.ToString

        Dim sql As New DbCommand
        'findet parameter und upper limit lower limit heraus davon
        'die Speicherzeit und den wert

        sql.Open()
        ' One row per parameter of each finished step for this chart and part, kept only if the
        ' parameter number is the chart's value, upper limit, lower limit or default; the time
        ' window excludes both ends.
        Dim dtChartParams As DataTable = sql.SqlCommand("SELECT tblFinStepParameter.ONo, tblFinStepParameter.OPos, tblFinStepParameter.StepNo, tblFinStepParameter.ParameterNo, tblFinStepParameter.Parameter, tblFinStep.End, tblOperationParameter.Description FROM tblOperationParameter INNER JOIN ((tblParts INNER JOIN (tblFinStep INNER JOIN tblFinStepParameter ON (tblFinStep.OPos = tblFinStepParameter.OPos) AND (tblFinStep.ONo = tblFinStepParameter.ONo) AND (tblFinStep.StepNo = tblFinStepParameter.StepNo)) ON tblParts.WPNo = tblFinStep.WPNo) INNER JOIN tblChartDef ON tblFinStep.OpNo = tblChartDef.OpNo) ON (tblOperationParameter.ParameterNo = tblFinStepParameter.ParameterNo) AND (tblOperationParameter.OpNo = tblChartDef.OpNo)WHERE (((tblFinStepParameter.ParameterNo)=[tblChartDef].[Parameter]) AND ((tblChartDef.ChartNo)=" & SelectedChartNo & ") AND ((tblParts.PNo)=" & SelectedPNo & ") AND ((tblFinStep.End)>#" & startdate & "# And (tblFinStep.End)<#" & enddate & "#)) OR (((tblFinStepParameter.ParameterNo)=[tblChartDef].[UpperLimit]) AND ((tblChartDef.ChartNo)=" & SelectedChartNo & ") AND ((tblParts.PNo)=" & SelectedPNo & ") AND ((tblFinStep.End)>#" & startdate & "# And (tblFinStep.End)<#" & enddate & "#)) OR (((tblFinStepParameter.ParameterNo)=[tblChartDef].[LowerLimit]) AND ((tblChartDef.ChartNo)=" & SelectedChartNo & ") AND ((tblParts.PNo)= " & SelectedPNo & ") AND ((tblFinStep.End)>#" & startdate & "# And (tblFinStep.End)<#" & enddate & "#)) OR (((tblFinStepParameter.ParameterNo)=[tblChartDef].[Default]) AND ((tblChartDef.ChartNo)=" & SelectedChartNo & ") AND ((tblParts.PNo)=" & SelectedPNo & ") AND ((tblFinStep.End)>#" & startdate & "# And (tblFinStep.End)<#" & enddate & "#)) ORDER BY tblFinStepParameter.OPos, tblFinStepParameter.ParameterNo;")
        ' This counts parameter rows, up to four per step, not steps.
        Dim intNumChartParts As Integer = dtChartParams.Rows.Count
        'findet parameter und upper limit lower limit heraus
        dtChartDef = sql.SqlCommand("SELECT tblChartDef.Description, tblChartDef.Parameter, tblChartDef.UpperLimit, tblChartDef.LowerLimit, tblChartDef.Default FROM tblChartDef WHERE (((tblChartDef.ChartNo)= " & SelectedChartNo & "));")
        'werte für gausskurve
        dtChartValues = sql.SqlCommand("SELECT tblFinStepParameter.Parameter FROM tblFinOrderPos INNER JOIN ((tblFinStep INNER JOIN tblFinStepParameter ON (tblFinStep.StepNo = tblFinStepParameter.StepNo) AND (tblFinStep.ONo = tblFinStepParameter.ONo) AND (tblFinStep.OPos = tblFinStepParameter.OPos)) INNER JOIN tblChartDef ON (tblFinStep.OpNo = tblChartDef.OpNo) AND (tblFinStepParameter.ParameterNo = tblChartDef.Parameter)) ON (tblFinOrderPos.OPos = tblFinStep.OPos) AND (tblFinOrderPos.ONo = tblFinStep.ONo) WHERE (((tblChartDef.ChartNo)= " & SelectedChartNo & ") AND ((tblFinOrderPos.PNo)= " & SelectedPNo & ") AND ((tblFinStep.End)>=#" & startdate & "# And (tblFinStep.End)<=#" & enddate & "#));")
        'neuer start
        Dim dtChartData3 As DataTable = sql.SqlCommand("SELECT DISTINCT tblFinStepParameter.ONo, tblFinStepParameter.OPos, tblFinStepParameter.StepNo, tblFinStep.End, tblChartDef.ChartNo, tblParts.PNo FROM (tblParts INNER JOIN (tblFinStep INNER JOIN tblFinStepParameter ON (tblFinStep.StepNo = tblFinStepParameter.StepNo) AND (tblFinStep.ONo = tblFinStepParameter.ONo) AND (tblFinStep.OPos = tblFinStepParameter.OPos)) ON tblParts.WPNo = tblFinStep.WPNo) INNER JOIN tblChartDef ON tblFinStep.OpNo = tblChartDef.OpNo WHERE (((tblChartDef.ChartNo)= " & SelectedChartNo & " ) AND ((tblParts.PNo)=" & SelectedPNo & ") AND ((tblFinStep.End)>#" & startdate & "# And (tblFinStep.End)<#" & enddate & "#)) ORDER BY tblFinStepParameter.OPos;")
        sql.Close()
        'neuer end

        'select im dt
        Dim col7 As New DataColumn("ONo")
        col7.DataType = GetType(Integer)
        Dim col8 As New DataColumn("OPos")
        col8.DataType = GetType(Integer)
        Dim col9 As New DataColumn("StepNo")
        col9.DataType = GetType(Integer)
        Dim col1 As New DataColumn("TimeStamp")
        col1.DataType = GetType(DateTime)
        col1.ColumnName = "TimeStamp"
        Dim col2 As New DataColumn("Default")
        col2.DataType = GetType(Integer)
        Dim col3 As New DataColumn("UpperLimit")
        col3.DataType = GetType(Integer)
        Dim col4 As New DataColumn("LowerLimit")
        col4.DataType = GetType(Integer)
        Dim col5 As New DataColumn("Value")
        col5.DataType = GetType(Integer)
        Dim col6 As New DataColumn("Tooltip")
        col6.DataType = GetType(String)


        ' Rebuilt on every load; the column order here must match the value order of Rows.Add
        ' further down.
        dtChartData = New DataTable
        dtChartData.TableName = "PartsReport"
        dtChartData.Columns.Add(col7)
        dtChartData.Columns.Add(col8)
        dtChartData.Columns.Add(col9)

        dtChartData.Columns.Add(col1)
        dtChartData.Columns.Add(col2)
        dtChartData.Columns.Add(col3)
        dtChartData.Columns.Add(col4)
        dtChartData.Columns.Add(col5)
        dtChartData.Columns.Add(col6)

        Dim intDefault, intUpperLimit, intLowerLimit, intValue As Integer

        'cj row updaten
        intDefault = dtChartDef.Rows(0)("Default")
        intUpperLimit = dtChartDef.Rows(0)("UpperLimit")
        intLowerLimit = dtChartDef.Rows(0)("LowerLimit")
        intValue = dtChartDef.Rows(0)("Parameter")
        Dim ParamDesc As String
        For Each row As DataRow In dtChartData3.Rows
            'table select auf ONo und OPos und
            Dim ONo As Integer = row("ONo")
            Dim OPos As Integer = row("OPos")
            Dim StepNo As Integer = row("StepNo")
            Dim dt As DateTime = row("End")
            ' All parameter rows of the current step, found by order, position and step number
            ' together.
            Dim drSelect As DataRow() = dtChartParams.Select("ONo = " & ONo & " and OPos = " & OPos & " and StepNo = " & StepNo)
            ' A parameter missing for a step stays 0 in the plotted row.
            Dim DefaultReadOutTMP As Integer = 0
            Dim UpperLimitReadOutTMP As Integer = 0
            Dim LowerLimitReadOutTMP As Integer = 0
            Dim ValueReadOutTMP As Integer = 0
            ParamDesc = ""

            For Each RowSelect As DataRow In drSelect
                Dim CheckParams As Object = RowSelect("ParameterNo")
                'Übergebe Parameter an übeflüssige Datei
                If CheckParams = intDefault Then
                    DefaultReadOutTMP = RowSelect("Parameter")
                ElseIf CheckParams = intUpperLimit Then
                    UpperLimitReadOutTMP = RowSelect("Parameter")
                ElseIf CheckParams = intLowerLimit Then
                    LowerLimitReadOutTMP = RowSelect("Parameter")
                ElseIf CheckParams = intValue Then
                    ValueReadOutTMP = RowSelect("Parameter")
                    ParamDesc = RowSelect("Description")
                End If
            Next
            Dim tooltip As String = "ONo: " & ONo & vbNewLine & _
                                        "OPos: " & OPos & vbNewLine & _
                                        ParamDesc & ": " & ValueReadOutTMP & vbNewLine & _
                                        "Time Stamp: " & dt
            ' One row per step, in the column order built above.
            dtChartData.Rows.Add(ONo, OPos, StepNo, dt, DefaultReadOutTMP, UpperLimitReadOutTMP, LowerLimitReadOutTMP, ValueReadOutTMP, tooltip)
        Next

        'Zweites hier
        If intNumChartParts <= 0 Then
            ' No histogram either, so GenChart2 shows an empty one, not the last load's.
            dtChartData2 = Nothing
            Exit Sub
        End If

        'select im dt
        Dim col21 As New DataColumn("Count")
        col21.DataType = GetType(Integer)
        Dim col22 As New DataColumn("Value")
        col22.DataType = GetType(Integer)
        Dim col23 As New DataColumn("Raster")
        col23.DataType = GetType(Integer)
        Dim col24 As New DataColumn("Middle")
        col24.DataType = GetType(Integer)
        Dim col25 As New DataColumn("Low")
        col25.DataType = GetType(Integer)
        Dim col26 As New DataColumn("High")
        col26.DataType = GetType(Integer)

        ' One row per histogram bin: centre, count, width, and the default and limits repeated on
        ' every row.
        dtChartData2 = New DataTable
        dtChartData2.TableName = "PartsReport"

        dtChartData2.Columns.Add(col22)
        dtChartData2.Columns.Add(col21)
        dtChartData2.Columns.Add(col23)
        dtChartData2.Columns.Add(col24)
        dtChartData2.Columns.Add(col25)
        dtChartData2.Columns.Add(col26)

        Dim idf As Integer

        ' Each step gives up to four parameter rows, so idf estimates the step count; the division
        ' yields a Double and the Integer assignment rounds halves to even, e.g. 10 rows give 2.5
        ' and then 2.
        idf = intNumChartParts / 4 'Spritzelemente
        Dim iHigh, iLow, iDefault As Integer
        iHigh = 0
        iLow = 0
        iDefault = 0
        'Table select auf StepNo
        For Each RowSelect As DataRow In dtChartParams.Select("StepNo = " & dtChartData3(0)("StepNo"))
            Dim CheckParams As Object = RowSelect("ParameterNo")
            'Übergebe Parameter an übeflüssige Datei
            If CheckParams = intDefault Then
                iDefault = RowSelect("Parameter")
            ElseIf CheckParams = intUpperLimit Then
                iHigh = RowSelect("Parameter")
            ElseIf CheckParams = intLowerLimit Then
                iLow = RowSelect("Parameter")
            End If
        Next
        Dim diffres As Integer = (iHigh - iLow)


        ' Range of all measured values; the bins built below span it.
        Dim allMax As Integer = Me.dtChartValues.Select.Max(Function(w) w("Parameter"))

        Dim allMin As Integer = Me.dtChartValues.Select.Min(Function(w) w("Parameter"))
        Dim valuediff As Integer = allMax - allMin 'ideal 150
        Dim iv As Integer = 2
        Dim ralfaktor As Integer = 1
        ' More steps give a larger divisor and so more, narrower bins; e.g. idf 50 falls in the
        ' second band and gives 25.
        If idf <= 10 Then
            ralfaktor = 5
        ElseIf idf <= 100 And idf > 10 Then
            ralfaktor = 25
        ElseIf idf <= 500 And idf > 100 Then
            ralfaktor = 75
        ElseIf idf > 500 Then
            ralfaktor = 150
        End If

        ' iv is the bin width; e.g. values from 30 to 180 give valuediff 150, and with ralfaktor
        ' 25 the width is 6; after the check below iv is never less than 2, so iv / 2 is never 0.
        If valuediff >= ralfaktor Then
            iv = valuediff / ralfaktor
        ElseIf valuediff > 1 Then
            iv = 1 '1=2 ansonsten kommt 0 raus und das gibt fehler beim draus teilen
        Else
            iv = 2 'auf alle fälle 2 weil hoher churn zu range =2 nicht genug, unmöglich das valuepunkte auf einen punkt fallen
        End If

        If iv = 1 Then
            iv = 2 'bei spritzteilen erspart man so arbeit v=1 durch 2
        End If
        'idf anpassung an v's z.e. V=5, IDF=2 d.H. 30 +-10 +-20 also 20 vor und 20 nach
        Dim rangedata1 As Integer = iDefault - iv / 2 'ist dann z.e. 27.5--> 25 0-2.5-7.5-12.5 skipings 10--20--30
        Dim rangedata2 As Integer = iDefault + iv / 2 'ist dann z.e. 32.5--> 35
        Dim i As Integer = 0
        ' Steps the lower edge down one width at a time until it is no more than half a width
        ' above allMin; from 97 with allMin 30 that takes 12 steps, ending at 25.
        While rangedata1 > allMin - iv / 2 'untergeneztes teil
            rangedata1 = rangedata1 - iv
            i = i + 1
        End While
        'den readjusten einander an um abstände zu sparen
        Dim rangedata1pos As Integer = rangedata1 'Marke 1
        Dim rangedata2pos As Integer = rangedata2
        ' Counts on in the same i, so i ends as the total number of widths between the two outer
        ' edges; from 103 with allMax 180 it takes 14 steps to 187, so i becomes 26.
        While rangedata2 < allMax + iv / 2
            rangedata2 = rangedata2 + iv
            i = i + 1
        End While
        ' The first bin is centred half a width above the lower edge, so the bins reach allMax.
        Dim xpos As Integer = rangedata1pos + iv / 2 'non reversed (Ideal 7500)

        ' Adds i + 1 bins, e.g. 27 bins centred at 28, 34 up to 184, one of them centred exactly
        ' on iDefault (28 + 12·6 = 100).
        For j = 0 To i
            ' Count starts at 0; Raster keeps the width so GenChart2 can draw each bin from edge
            ' to edge.
            dtChartData2.Rows.Add(xpos, 0, iv, iDefault, iLow, iHigh)
            xpos = xpos + iv
        Next

        Dim iAllting As Integer = dtChartValues.Rows.Count
        Dim dr As DataRow()
        dr = Nothing
        For Each drow As DataRow In dtChartValues.Rows
            Dim value = drow("Parameter")

            ' c is half the width, e.g. 3 for width 6; neighbouring bins share an edge, so 31
            ' matches both the bins centred at 28 and 34, and dr(0) takes the first, the lower
            ' one, as the rows were added in ascending order. A value outside every bin is not
            ' counted.
            Dim c As Integer = iv / 2 'reversed da ca=-iv/2
            Dim myquerstring As String = "Value - " & c & " <= " & value & " and Value + " & c & " >= " & value

            dr = dtChartData2.Select(myquerstring)
            If dr.Count > 0 Then
                dr(0)("Count") += 1
            End If
        Next
    End Sub

    Private Sub GenChart1()

        Me.chTime.Series.Clear()
        ' All four series read the same view of dtChartData, one point per step, placed by its
        ' TimeStamp.
        chTime.DataSource = dtChartData
        chTime.Series.Add("Upper Limit")
        chTime.Series("Upper Limit").ChartType = DataVisualization.Charting.SeriesChartType.Line
        chTime.Series("Upper Limit").XValueType = DataVisualization.Charting.ChartValueType.Time
        chTime.Series("Upper Limit").YValueType = DataVisualization.Charting.ChartValueType.Int32
        ' DataBind takes the view, the X column, the Y column and extra point properties; the
        ' limit lines need none.
        chTime.Series("Upper Limit").Points.DataBind(dtChartData.DefaultView, "TimeStamp", "UpperLimit", Nothing)
        chTime.Series("Upper Limit").ToolTip = "upper limit"

        chTime.Series.Add("Lower Limit")
        chTime.Series("Lower Limit").ChartType = DataVisualization.Charting.SeriesChartType.Line
        chTime.Series("Lower Limit").XValueType = DataVisualization.Charting.ChartValueType.Time
        chTime.Series("Lower Limit").YValueType = DataVisualization.Charting.ChartValueType.Int32
        chTime.Series("Lower Limit").Points.DataBind(dtChartData.DefaultView, "TimeStamp", "LowerLimit", Nothing)
        chTime.Series("Lower Limit").ToolTip = "lower limit"

        chTime.Series.Add("Default Value")
        chTime.Series("Default Value").ChartType = DataVisualization.Charting.SeriesChartType.Line
        chTime.Series("Default Value").XValueType = DataVisualization.Charting.ChartValueType.Time
        chTime.Series("Default Value").YValueType = DataVisualization.Charting.ChartValueType.Int32
        chTime.Series("Default Value").Points.DataBind(dtChartData.DefaultView, "TimeStamp", "Default", Nothing)
        chTime.Series("Default Value").ToolTip = "Default Value"

        chTime.Series.Add("Values")
        chTime.Series("Values").ChartType = DataVisualization.Charting.SeriesChartType.Point
        chTime.Series("Values").XValueType = DataVisualization.Charting.ChartValueType.Time
        chTime.Series("Values").YValueType = DataVisualization.Charting.ChartValueType.Int32
        ' "Tooltip=Tooltip" copies the Tooltip column into each point's ToolTip, so hovering a
        ' value shows the order, position, value and time built in LoadSelectedData.
        chTime.Series("Values").Points.DataBind(dtChartData.DefaultView, "TimeStamp", "Value", "Tooltip=Tooltip")

        ' "hh" is the 12-hour clock, so the labels show no AM or PM.
        chTime.ChartAreas(0).AxisX.LabelStyle.Format = "hh:mm:ss"
        chTime.ChartAreas(0).CursorX.IntervalType = DataVisualization.Charting.DateTimeIntervalType.Seconds
        chTime.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        chTime.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray
    End Sub

    Private Sub GenChart2()
        Me.chGauss.Series.Clear()
        Try
            ' If dtChartData2 is Nothing, the loop below throws, the catch ends the method, and
            ' only this empty series remains.
            chGauss.Series.Add("Parts")
            chGauss.Series("Parts").ChartType = DataVisualization.Charting.SeriesChartType.Area
            ' Each bin adds two points at its edges with the same height, so the area has flat
            ' tops; e.g. centre 28, width 6 and count 4 give (25, 4) and (31, 4).
            For Each row As DataRow In dtChartData2.Rows
                Dim hiv As Integer = row("Raster") / 2
                Dim valueTMP As Integer = row("Value")

                chGauss.Series("Parts").Points.AddXY(row("Value") - hiv, row("Count"))
                chGauss.Series("Parts").Points.AddXY(row("Value") + hiv, row("Count"))
            Next

            Dim iHigh, iLow, iMiddle As Integer

            iHigh = dtChartData2.Select.Max(Function(w) w("Count"))
            ' Column names are matched without regard to case, so "middle" finds Middle; the
            ' default and limits are the same on every row, so row 0 is enough.
            iMiddle = dtChartData2(0)("middle")
            ' The markers sit a tenth above the tallest bar, e.g. a highest count of 20 puts them
            ' at 22.
            Dim nextypos As Double = iHigh + (iHigh / 10)

            chGauss.Series.Add("Default")
            chGauss.Series("Default").ChartType = DataVisualization.Charting.SeriesChartType.Candlestick
            ' Each marker is a single-point series placed at its value on the X axis.
            chGauss.Series("Default").Points.AddXY(iMiddle, nextypos)

            iHigh = dtChartData2.Select.Max(Function(w) w("Count"))
            iLow = dtChartData2(0)("Low")

            chGauss.Series.Add("Low Limit")
            chGauss.Series("Low Limit").ChartType = DataVisualization.Charting.SeriesChartType.Candlestick
            chGauss.Series("Low Limit").Points.AddXY(iLow, nextypos)

            Dim iHigh2 As Integer = dtChartData2(0)("High")

            chGauss.Series.Add("Upper Limit")
            chGauss.Series("Upper Limit").ChartType = DataVisualization.Charting.SeriesChartType.Candlestick
            chGauss.Series("Upper Limit").Points.AddXY(iHigh2, nextypos)

            chGauss.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
            chGauss.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MeasuredCharts_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves size and position for MeasuredCharts_Load to restore next time; Rows.Add relies on
        ' dtWindowsPos having its columns in the order Name, Height, Width, X, Y.
        Dim rows As DataRow() = dtWindowsPos.Select("Name='" & Name & "'")
        If rows.Count = 0 Then
            dtWindowsPos.Rows.Add(Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            rows(0)("Height") = Me.Size.Height
            rows(0)("Width") = Me.Size.Width
            rows(0)("X") = Me.Location.X
            rows(0)("Y") = Me.Location.Y
        End If
    End Sub
End Class
