''' <summary>
''' Builds a new order in three in-memory tables keyed by OPos (positions, their steps, step
''' parameters) and inserts them into tblOrder, tblOrderPos, tblStep and tblStepparameter. Loading
''' runs setDatatables, BindForms and setStartData, leaving empty tables, bindings, busy intervals
''' and an empty position 1. Choosing a part, quantity or parameter value copies step definitions
''' in, lets CreateSubOrder add sub positions numbered OPos * 100 + n for steps with OpNo 1010, and
''' lets CalcultatTimes recompute planned times. getPossibleStarttime then moves the start past busy
''' intervals using PosOffsetTime from CalcultatTimes. CreateOrder writes everything under a fresh
''' ONo and reloads the form.
''' </summary>
Public Class SetNewOrder
    ''' <summary>
    ''' Zero until CreateOrder sets it from dtConfigONo; CreateOrder's inserts use this field rather
    ''' than the ONo column of the in-memory rows.
    ''' </summary>
    Dim ONo As UInteger
    ''' <summary>
    ''' WPNo of the part last chosen in cbPart; it decides which tblStepDef and tblStepParameterDef
    ''' rows are copied into the position.
    ''' </summary>
    Dim WPNo As Integer = 0
    ''' <summary>
    ''' Position rows with the 13 columns of the tblOrderPos query in setDatatables; every Rows.Add
    ''' on it passes values in that column order, and MainOPos is 0 for main positions and the
    ''' owning OPos for sub positions.
    ''' </summary>
    Dim dtSetOrderPos As DataTable
    ''' <summary>
    ''' Step rows with the 16 columns of the tblStep query; the steps of one position form a chain
    ''' through NextStepNo, starting at the row with FirstStep set.
    ''' </summary>
    Dim dtSetSteps As DataTable
    ''' <summary>
    ''' Parameter rows with the 14 columns of the parameter query; the grid column indexes in
    ''' BindForms and the positional lookups in CreateSubOrder and CalcultatTimes depend on this
    ''' layout.
    ''' </summary>
    Dim dtSetStepsParameters As DataTable
    Dim dtWorkPlans As DataTable
    Dim dtCustomer As DataTable
    Dim bsCustomer As New BindingSource
    Dim dtParts As DataTable
    ''' <summary>
    ''' tblResourceOperation rows, looked up by ResourceID and OpNo for WorkingTime and OffsetTime,
    ''' both added to dates as seconds.
    ''' </summary>
    Dim dtResWT As DataTable
    Dim dtResources As DataTable
    Dim dtAllParts As DataTable
    Dim bsSetOrderPos As New BindingSource
    Dim bsSetSteps As New BindingSource
    Dim bsSetStepsParameters As New BindingSource
    Dim dtOperationParameters As DataTable
    ''' <summary>
    ''' Used only by CreateOrder for its inserts.
    ''' </summary>
    Dim dbNew As New DbCommand
    ''' <summary>
    ''' dtSubParts, dtSubSteps and dtSubStepsParameter hold all of tblParts, tblStepDef and
    ''' tblStepParameterDef, so CreateSubOrder fills sub positions without further queries.
    ''' </summary>
    Dim dtSubParts As DataTable
    Dim dtSubSteps As DataTable
    Dim dtSubStepsParameter As DataTable
    ''' <summary>
    ''' Set by CalcultatTimes for each position to the time its first step frees the next position;
    ''' after the loop it holds the last position's value, which getPossibleStarttime treats as the
    ''' end of the span the order holds.
    ''' </summary>
    Dim PosOffsetTime As Date
    ''' <summary>
    ''' Merged busy intervals of running orders, rebuilt by calcStartTimes in rising start order.
    ''' </summary>
    Dim dtWorkingTimes As DataTable
    ''' <summary>
    ''' True while cbPart_SelectedIndexChanged runs, so cbValue_SelectedIndexChanged skips its own
    ''' CreateSubOrder and CalcultatTimes when the combo changes during that work.
    ''' </summary>
    Dim bWorking As Boolean = False

    Private Sub SetNewOrder_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        'adapt to screen
        Dim myFormDimension = Main.dtWindowsPos.Select("Name='" + Me.Name + "'")
        ' A size and location saved under this form name by SetNewOrder_FormClosed is restored;
        ' without one the designer size stays.
        If myFormDimension.Count > 0 Then
            Me.Height = myFormDimension(0).Item("Height")
            Me.Width = myFormDimension(0).Item("Width")
            Me.Location = New Point(myFormDimension(0).Item("X"), myFormDimension(0).Item("Y"))
        End If

        'Adjust DateTime Format
        dtPlanedStart.CustomFormat = Main.DateTimeFormat
        dtPlanedStartPos.CustomFormat = Main.DateTimeFormat
        dtDelivery.CustomFormat = Main.DateTimeFormat

        pbPart.ImageLocation = "Pictures/Default/empty.png"

        'Set Config ONo
        txtONo.DataBindings.Clear()
        ' The ONo box is bound to NextONo of Main.bsConfigONo, and the nextONo value of
        ' Main.dtConfigONo is written back into Configuration\Config.xml so the file matches the
        ' number shown.
        txtONo.DataBindings.Add("Text", Main.bsConfigONo, "NextONo")
        Dim nOrder As Integer = Main.dtConfigONo.Rows(0)("nextONo")
        Dim dsConfigONo As New dsConfig
        dsConfigONo.ReadXml("Configuration\Config.xml")
        dsConfigONo.Tables("ConfigONo").Rows(0)("nextONo") = nOrder
        dsConfigONo.WriteXml("Configuration\Config.xml")

        ' Order matters: BindForms binds to the tables and binding sources setDatatables creates,
        ' and setStartData needs dtResWT for calcStartTimes and the empty dtSetOrderPos for
        ' position 1. CreateOrder reruns this whole handler to reset the form.
        setDatatables()
        BindForms()
        setStartData()
        ' The quantity button stays off until a part is chosen for the selected position.
        bttQuantity.Enabled = False

    End Sub

    Private Sub setStartData()

        Cursor.Current = Cursors.WaitCursor

        ' Busy intervals are built before any part choice can call getPossibleStarttime.
        calcStartTimes()

        dtPlanedStart.Text = Now()
        ' Delivery can be set no earlier than two minutes before now; CalcultatTimes later raises
        ' this minimum to the latest planned end.
        dtDelivery.MinDate = Now.AddSeconds(-120)
        dtDelivery.Text = dtPlanedStart.Text

        ' Position 1: ONo, OPos 1, the start time, no end, "0" for WPNo through PNo and
        ' subOrderBlocked False, in dtSetOrderPos column order.
        dtSetOrderPos.Rows.Add(ONo, 1, dtPlanedStart.Text, Nothing, "0", "0", "0", "0", "0", "0", "0", "0", False)

        tvOrder.Nodes.Clear()
        ' The node key "1" equals the OPos; tvOrder_AfterSelect uses the node Name as the OPos in
        ' its filters.
        tvOrder.Nodes.Add(1, "1 | nothing")
        ' Selecting the node raises AfterSelect, which filters the binding sources to position 1.
        tvOrder.SelectedNode = tvOrder.Nodes(0)
        tvOrder.Select()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rebuilds dtWorkingTimes as busy intervals of orders still running: first steps of positions
    ''' whose PlanedEnd is after now, in PlanedStart order, each end extended by the OffsetTime of
    ''' its resource and operation, with overlapping intervals merged.
    ''' </summary>
    Private Sub calcStartTimes()
        Try
            Dim WorkingResource As New DataColumn("ResourceID")
            Dim OPos As New DataColumn("OpNo")
            Dim StartOfWork As New DataColumn("StartWorkingTime")
            Dim EndOfWork As New DataColumn("EndWorkingTime")

            WorkingResource.DataType = GetType(System.Int32)
            OPos.DataType = GetType(System.Int32)
            StartOfWork.DataType = GetType(System.DateTime)
            StartOfWork.ColumnName = "StartWorkingTime"
            EndOfWork.DataType = GetType(System.DateTime)
            EndOfWork.ColumnName = "EndWorkingTime"
            ' A new table on each call, so intervals from an earlier load never carry over.
            dtWorkingTimes = New DataTable
            dtWorkingTimes.TableName = ("PartsReport")
            dtWorkingTimes.Columns.Add(WorkingResource)
            dtWorkingTimes.Columns.Add(OPos)
            dtWorkingTimes.Columns.Add(StartOfWork)
            dtWorkingTimes.Columns.Add(EndOfWork)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            Dim db As New DbCommand()
            db.Open()
            ' Only tests that some order ends after now; the step query below selects the
            ' intervals.
            Dim dt As DataTable = db.SqlCommand("SELECT * FROM tblOrder WHERE PlanedEnd > NOW()")
            If dt.Rows.Count > 0 Then
                Dim dt1 As DataTable = db.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) WHERE (((tblOrderPos.PlanedEnd)>Now()) AND ((tblStep.[FirstStep])=True)) ORDER BY tblStep.PlanedStart;")
                If dt1.Rows.Count > 0 Then
                    ' A Date set to Nothing is Date.MinValue, used here to mean no open interval
                    ' yet.
                    Dim dat1Prev As DateTime = Nothing
                    Dim dat2Prev As DateTime = Nothing
                    Dim ResourceIDPrev As Integer = 0
                    Dim OpPosPrev As Integer = 0
                    For Each row As DataRow In dt1.Rows
                        Dim Dat1 As DateTime = row.Item("PlanedStart")
                        Dim Dat2 As DateTime = row.Item("PlanedEnd")
                        ResourceIDPrev = CInt(row.Item("ResourceID"))
                        OpPosPrev = CInt(row.Item("OpNo"))

                        ' Needs a tblResourceOperation row for each ResourceID and OpNo pair; with
                        ' none, rows(0) throws, the catch below shows the message, and the
                        ' intervals written so far stay.
                        Dim rows() As DataRow = dtResWT.Select("ResourceID = " & ResourceIDPrev &
                                                            " AND OpNo = " & OpPosPrev)

                        Dim OffsetTime2 = 0
                        If rows(0).Item("OffsetTime") > 0 Then
                            OffsetTime2 = rows(0).Item("OffsetTime")
                            Dat2 = Dat2.AddSeconds(OffsetTime2)
                        End If


                        ' Example with offsets 60 and 0: 10:00–10:04 becomes 10:00–10:05;
                        ' 10:03–10:08 starts inside it, so the open interval grows to 10:00–10:08;
                        ' 10:10–10:12 starts after that, so 10:00–10:08 is written and 10:10–10:12
                        ' becomes the open interval, written after the loop.
                        If dat1Prev = Nothing And dat2Prev = Nothing Then
                            dat1Prev = Dat1
                            dat2Prev = Dat2
                        Else
                            If Dat1 >= dat1Prev And Dat1 <= dat2Prev Then
                                If Dat2 >= dat2Prev Then
                                    dat2Prev = Dat2
                                End If
                            Else
                                If Dat1 >= dat2Prev Then
                                    dtWorkingTimes.Rows.Add(ResourceIDPrev, OpPosPrev, dat1Prev, dat2Prev)
                                    dat1Prev = Dat1
                                    dat2Prev = Dat2
                                End If
                            End If
                        End If
                    Next

                    ' Writes the last open interval; this runs only when at least one step row
                    ' came back.
                    dtWorkingTimes.Rows.Add(ResourceIDPrev, OpPosPrev, dat1Prev, dat2Prev)
                End If


            End If
            db.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Binds the controls to the binding sources; it runs after setDatatables, and the cbPart
    ''' handler repeats its grid part after rebinding the grid.
    ''' </summary>
    Private Sub BindForms()
        txtPos.DataBindings.Clear()
        ' txtPos shows the OPos of the current position; the cbPart, quantity and delete handlers
        ' read it as the OPos for their filters.
        txtPos.DataBindings.Add("Text", bsSetOrderPos, "OPos")

        bsCustomer.DataSource = dtCustomer
        cbCNo.DataSource = bsCustomer
        cbCNo.ValueMember = "CNo"
        cbCNo.DisplayMember = "DisplayedName"
        txtCustomerName.DataBindings.Clear()
        txtCustomerName.DataBindings.Add("Text", bsCustomer, "Name")

        cbPart.DataSource = dtParts
        cbPart.ValueMember = "PNo"
        cbPart.DisplayMember = "Description"

        cbPart.DataBindings.Clear()
        ' The part combo's value is bound to the position's PNo; the cbPart handler compares the
        ' two to tell a new part from a repeated pick.
        cbPart.DataBindings.Add("SelectedValue", bsSetOrderPos, "PNo")

        dtPlanedStartPos.DataBindings.Clear()
        dtPlanedStartPos.DataBindings.Add("Text", bsSetOrderPos, "PlanedStart")
        Try
            ' Removed before binding so the rebound grid holds at most one image column; on first
            ' load the column does not exist and the error is ignored.
            dgvParameter.Columns.Remove("MyImageColumn")
        Catch ex As Exception
        End Try

        dgvParameter.DataSource = bsSetStepsParameters


        ' Indexes follow the parameter query's column order: 4 is StepDesc, 6 Description and 7
        ' Parameter; keys, limits, choice query and types are hidden.
        dgvParameter.Columns(0).Visible = False
        dgvParameter.Columns(1).Visible = False
        dgvParameter.Columns(2).Visible = False
        dgvParameter.Columns(3).Visible = False
        dgvParameter.Columns(4).HeaderText = "Step"
        dgvParameter.Columns(5).Visible = False
        dgvParameter.Columns(6).HeaderText = "Description"
        dgvParameter.Columns(7).HeaderText = "Value"
        dgvParameter.Columns(8).Visible = False
        dgvParameter.Columns(9).Visible = False
        dgvParameter.Columns(10).Visible = False
        dgvParameter.Columns(11).Visible = False
        dgvParameter.Columns(12).Visible = False
        dgvParameter.Columns(13).Visible = False
        ' With only the 14 data columns present an image column is appended; dgvFillPicture writes
        ' part pictures into it by its name.
        If dgvParameter.Columns.Count <= 14 Then
            Dim MyColumnimg As New DataGridViewImageColumn                                                                    'Erstelle Bildspalte
            MyColumnimg.ImageLayout = DataGridViewImageCellLayout.Zoom                                                        'Einstellungen der bildSpalte
            MyColumnimg.DefaultCellStyle.NullValue = Nothing
            MyColumnimg.HeaderText = "Image"
            MyColumnimg.Name = "MyImageColumn"
            dgvParameter.Columns.Add(MyColumnimg)                                                                                               'Imagecolumn wird zugewiesen
        End If

        txtParameterDesc.DataBindings.Clear()
        txtParameterDesc.DataBindings.Add("Text", bsSetStepsParameters, "Description")
        txtValue.DataBindings.Clear()
        ' The text box and the combo both write Parameter; dgvParameter_SelectionChanged shows
        ' only one of them, depending on whether the row has a choice query.
        txtValue.DataBindings.Add("Text", bsSetStepsParameters, "Parameter")
        cbValue.DataBindings.Clear()
        cbValue.DataBindings.Add("SelectedValue", bsSetStepsParameters, "Parameter")


        dgvFillPicture()
    End Sub


    ''' <summary>
    ''' Loads the three order tables with key 0 only for their column layout, and the lookup tables
    ''' in full, over one connection.
    ''' </summary>
    Private Sub setDatatables()

        Dim dbCom As New DbCommand
        dbCom.Open()
        dtSetOrderPos = dbCom.SqlCommand("SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.PlanedStart, tblOrderPos.PlanedEnd, tblOrderPos.WPNo, tblOrderPos.StepNo, tblOrderPos.MainOPos, tblOrderPos.State, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.WONo, tblOrderPos.PNo, tblOrderPos.subOrderBlocked FROM tblOrderPos WHERE (((tblOrderPos.ONo)=0));")
        dtSetSteps = dbCom.SqlCommand("SELECT tblStep.WPNo, tblStep.StepNo, tblStep.ONo, tblStep.OPos, tblStep.Description, tblStep.OpNo, tblStep.NextStepNo, tblStep.FirstStep, tblStep.ErrorStepNo, tblStep.NewPNo, tblStep.PlanedStart, tblStep.PlanedEnd, tblStep.OpNoType, tblStep.ResourceID, TransportTime, tblStep.ErrorStep FROM tblStep WHERE (((tblStep.WPNo)=0));")
        dtSetStepsParameters = dbCom.SqlCommand("SELECT tblStepParameter.WPNo, tblStepParameter.StepNo, tblStepParameter.ONo, tblStepParameter.OPos, tblStep.Description AS StepDesc, tblStepParameter.ParameterNo, tblOperationParameter.Description, tblStepParameter.Parameter, tblOperationParameter.LowLimit, tblOperationParameter.HighLimit, tblOperationParameter.QuerryChooseParameter, tblStepParameterDef.ParameterType, tblStep.OpNo, tblOperationParameter.ValueType " _
                                                & "FROM tblStepParameterDef INNER JOIN ((tblStepParameter INNER JOIN tblStep ON (tblStepParameter.WPNo = tblStep.WPNo) " _
                                                & "AND (tblStepParameter.StepNo = tblStep.StepNo)) " _
                                                & "INNER JOIN tblOperationParameter ON (tblStep.OpNo = tblOperationParameter.OpNo) " _
                                                & "AND (tblStepParameter.ParameterNo = tblOperationParameter.ParameterNo)) " _
                                                & "ON (tblStepParameterDef.StepNo = tblStepParameter.StepNo) AND (tblStepParameterDef.WPNo = tblStepParameter.WPNo) " _
                                                & "WHERE (((tblStepParameter.WPNo)=0));")


        ' cbPart lists only parts of Type 3 or 0 whose tblWorkPlanDef row has Type 1.
        dtParts = dbCom.SqlCommand("SELECT tblParts.* FROM tblParts INNER JOIN tblWorkPlanDef ON tblParts.WPNo = tblWorkPlanDef.WPNo WHERE (((tblParts.Type)=3 Or (tblParts.Type)=0) AND ((tblWorkPlanDef.Type)=1)) ORDER BY tblParts.PNo;")
        dtWorkPlans = dbCom.SqlCommand("SELECT tblWorkPlanDef.WPNo, tblWorkPlanDef.Description, tblWorkPlanDef.Type, tblWorkPlanDef.Short, tblWorkPlanDef.PictureNo FROM tblWorkPlanDef WHERE Type <> 10;")
        ' DisplayedName ("CNo | Company") and Name ("FirstName LastName") are built in the query;
        ' bttNewCustomer_Click builds the same two values for rows it adds.
        dtCustomer = dbCom.SqlCommand("SELECT tblCustomer.CNo, tblCustomer.FirstName, tblCustomer.LastName, tblCustomer.Address, tblCustomer.Phone, tblCustomer.[E-Mail], tblCustomer.Company, [CNo] & ' | ' & [Company] AS DisplayedName, [FirstName] & ' ' & [LastName] AS Name FROM tblCustomer;")
        dtAllParts = dbCom.SqlCommand("SELECT tblParts.* FROM tblParts")
        ' These lookup tables are read once per load, so later database changes are seen only
        ' after the form reloads.
        dtResWT = dbCom.SqlCommand("SELECT * FROM tblResourceOperation")
        dtResources = dbCom.SqlCommand("SELECT * FROM tblResource")
        dtSubParts = dbCom.SqlCommand("SELECT * FROM tblParts")
        dtSubSteps = dbCom.SqlCommand("SELECT * FROM tblStepDef")
        dtSubStepsParameter = dbCom.SqlCommand("SELECT * FROM tblStepParameterDef")
        dtOperationParameters = dbCom.SqlCommand("SELECT * FROM tblOperationParameter")

        dbCom.Close()

        ' Any rows matched by the 0 keys are dropped, so the tables start empty with the database
        ' column layout.
        dtSetOrderPos.Rows.Clear()
        dtSetSteps.Rows.Clear()
        dtSetStepsParameters.Rows.Clear()

        bsSetOrderPos.DataSource = dtSetOrderPos
        bsSetSteps.DataSource = dtSetSteps
        bsSetStepsParameters.DataSource = dtSetStepsParameters
        ' Grid rows appear in step order, and by parameter number within a step.
        bsSetStepsParameters.Sort = "StepNo ASC, ParameterNo ASC"

    End Sub

    ''' <summary>
    ''' On a new part for the selected position, replaces that position's steps, parameters and sub
    ''' positions with copies of the tblStepDef and tblStepParameterDef rows of the part's WPNo,
    ''' then rebuilds sub positions, times, pictures and the start time. Picking the same part again
    ''' only reloads the picture.
    ''' </summary>
    Private Sub cbPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPart.SelectedIndexChanged

        bttQuantity.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        bWorking = True
        ' txtPos is empty when no position row is current; then only the button states below
        ' change.
        If Not txtPos.Text = "" Then
            Cursor.Current = Cursors.WaitCursor
            Dim dbCom As New DbCommand

            ' Load WorkPlan if changes
            If bsSetOrderPos.Item(bsSetOrderPos.Position)("PNo") <> cbPart.SelectedValue Then
                Try
                    ' Tree text becomes "OPos | part description".
                    tvOrder.SelectedNode.Text = txtPos.Text & " | " & cbPart.Text
                    Dim dr() As DataRow = dtParts.Select("PNo = " & cbPart.SelectedValue)
                    ' The part's row gives WPNo, kept in the field and in the position row.
                    WPNo = dr(0)("WPNo")
                    bsSetOrderPos.Item(bsSetOrderPos.Position)("WPNo") = WPNo
                    ' LoadPicture
                    If dr(0)("Picture").ToString = "" Then
                        Dim img = Image.FromFile("Pictures/Default/empty.png")
                        pbPart.Image = img
                    Else
                        Dim img = Image.FromFile(dr(0)("Picture"))
                        pbPart.Image = img
                    End If
                    ' Steps added at runtime are removed from the table by Delete at once rather
                    ' than marked as deleted.
                    Dim dr1() As DataRow = dtSetSteps.Select("OPos=" & txtPos.Text)
                    For Each row In dr1
                        row.Delete()
                        row.EndEdit()
                    Next
                    Dim dr2() As DataRow = dtSetStepsParameters.Select("OPos=" & txtPos.Text)
                    ' The grid is detached while parameters are deleted and bound again
                    ' afterwards; rebinding regenerates its columns, so hiding and the image
                    ' column are set up again below as in BindForms.
                    dgvParameter.DataSource = Nothing
                    For Each row In dr2
                        Try
                            row.Delete()
                            row.EndEdit()
                        Catch ex As Exception
                        End Try
                    Next

                    dgvParameter.DataSource = bsSetStepsParameters

                    Try
                        dgvParameter.Columns.Remove("MyImageColumn")
                    Catch ex As Exception
                    End Try
                    dgvParameter.DataSource = bsSetStepsParameters

                    dgvParameter.Columns(0).Visible = False
                    dgvParameter.Columns(1).Visible = False
                    dgvParameter.Columns(2).Visible = False
                    dgvParameter.Columns(3).Visible = False
                    dgvParameter.Columns(4).HeaderText = "Step"
                    dgvParameter.Columns(5).Visible = False
                    dgvParameter.Columns(6).HeaderText = "Description"
                    dgvParameter.Columns(7).HeaderText = "Value"
                    dgvParameter.Columns(8).Visible = False
                    dgvParameter.Columns(9).Visible = False
                    dgvParameter.Columns(10).Visible = False
                    dgvParameter.Columns(11).Visible = False
                    dgvParameter.Columns(12).Visible = False
                    dgvParameter.Columns(13).Visible = False
                    If dgvParameter.Columns.Count <= 14 Then
                        Dim MyColumnImg As New DataGridViewImageColumn                                                                'Erstelle Bildspalte
                        MyColumnImg.ImageLayout = DataGridViewImageCellLayout.Zoom                                                    'Einstellungen der bildSpalte
                        MyColumnImg.DefaultCellStyle.NullValue = Nothing
                        MyColumnImg.HeaderText = "Image"                                                                            'Headertext der bildSpalte
                        MyColumnImg.Name = "MyImageColumn"
                        dgvParameter.Columns.Add(MyColumnImg)                                                                         'Neue bildSpalte wird zugewiesen
                    End If

                    ' Sub positions owned by this position (MainOPos equal to it) are removed with
                    ' their steps and parameters; CreateSubOrder below adds back those the new
                    ' part's steps call for.
                    For Each k In dtSetOrderPos.Select("MainOPos = " & txtPos.Text)
                        Dim NextPos As Integer = k("OPos")
                        For Each row2 In dtSetSteps.Select("OPos=" & NextPos)
                            row2.Delete()
                            row2.EndEdit()
                        Next
                        Dim dr3() As DataRow = dtSetStepsParameters.Select("OPos=" & NextPos)
                        For Each row In dr3
                            row.Delete()
                            row.EndEdit()
                        Next
                        k.Delete()
                        k.EndEdit()
                    Next

                    dbCom.Open()
                    ' Steps and parameters of the part's WPNo are queried afresh; the parameter
                    ' query joins tblOperationParameter for descriptions, limits, choice queries
                    ' and ValueType.
                    Dim td As DataTable = dbCom.SqlCommand("SELECT tblStepDef.WPNo, tblStepDef.StepNo, tblStepDef.Description, tblStepDef.OpNo, tblStepDef.NextStepNo, tblStepDef.FirstStep, tblStepDef.ErrorStepNo, tblStepDef.NewPNo, tblStepDef.OpNoType, tblStepDef.ResourceID, tblStepDef.TransportTime, tblStepDef.ErrorStep FROM tblStepDef WHERE WPNo =" & WPNo)
                    Dim td2 As DataTable = dbCom.SqlCommand("SELECT tblStepParameterDef.WPNo, tblStepParameterDef.StepNo, tblStepParameterDef.ParameterNo, tblOperationParameter.Description, tblStepParameterDef.Parameter, tblStepParameterDef.ParameterType, tblStepParameterDef.QueryChooseParameter, tblOperationParameter.LowLimit, tblOperationParameter.HighLimit, tblOperationParameter.QuerryChooseParameter, tblStepDef.Description AS StepDesc, tblStepDef.OpNo, tblOperationParameter.ValueType " _
                                                             & " FROM tblOperationParameter INNER JOIN (tblStepParameterDef INNER JOIN tblStepDef ON (tblStepParameterDef.StepNo = tblStepDef.StepNo) " _
                                                             & "AND (tblStepParameterDef.WPNo = tblStepDef.WPNo)) ON (tblOperationParameter.ParameterNo = tblStepParameterDef.ParameterNo) AND (tblOperationParameter.OpNo = tblStepDef.OpNo) " _
                                                             & "WHERE tblStepParameterDef.WPNo =" & WPNo)

                    For Each row In td.Rows
                        ' ONo is the value shown in txtONo and OPos the selected position; both
                        ' planned times are Now() until CalcultatTimes replaces them.
                        dtSetSteps.Rows.Add(row.Item("WPNo"), row.Item("StepNo"), txtONo.Text, txtPos.Text, row.Item("Description"), row.Item("OpNo"), row.Item("NextStepNo"), row.Item("FirstStep"), row.Item("ErrorStepNo"), row.Item("NewPNo"), Now(), Now(), row.Item("OpNoType"), row.Item("ResourceID"), row.Item("TransportTime"), row.Item("ErrorStep"))
                    Next
                    For Each row In td2.Rows
                        dtSetStepsParameters.Rows.Add(row.Item("WPNo"), row.Item("StepNo"), txtONo.Text, txtPos.Text, row.Item("StepDesc"), row.Item("ParameterNo"), row.Item("Description"), row.Item("Parameter"), row.Item("LowLimit"), row.Item("HighLimit"), row.Item("QuerryChooseParameter"), row.Item("ParameterType"), row.Item("OpNo"), row.Item("ValueType"))
                    Next
                    ' The grid shows only ParameterType 2 parameters of the selected position.
                    bsSetStepsParameters.Filter = "ParameterType = 2 AND OPos =" & tvOrder.SelectedNode.Name
                    dbCom.Close()

                    ' Order matters: CalcultatTimes reads sub position steps through
                    ' SumWorkingTime, so CreateSubOrder runs first, and getPossibleStarttime needs
                    ' the PosOffsetTime that CalcultatTimes sets.
                    CreateSubOrder()

                    CalcultatTimes()


                    dgvFillPicture()
                    getPossibleStarttime()

                Catch ex As Exception
                End Try
            Else
                'PNo does not changed, it is only Click on the PNo again.
                Try
                    Dim dr() As DataRow = dtParts.Select("PNo = " & cbPart.SelectedValue)
                    If dr(0)("Picture").ToString = "" Then
                        Dim img = Image.FromFile("Pictures/Default/empty.png")
                        pbPart.Image = img
                    Else
                        Dim img = Image.FromFile(dr(0)("Picture"))
                        pbPart.Image = img
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        ' Both create buttons need a part name in the combo.
        If cbPart.Text = "" Then
            bttCreateOrder.Enabled = False
            bttCreateActiveOrder.Enabled = False
        Else
            bttCreateOrder.Enabled = True
            bttCreateActiveOrder.Enabled = True
        End If

        bWorking = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Moves dtPlanedStart past busy intervals in dtWorkingTimes so that the span from the start to
    ''' PosOffsetTime does not overlap them; with no intervals the start stays.
    ''' </summary>
    Private Sub getPossibleStarttime()

        Dim offsetTime As TimeSpan
        Dim DatRow1 As Date = CDate(dtPlanedStart.Text)
        ' offsetTime is how long the order holds the start: PosOffsetTime minus the start, e.g.
        ' 10:00 and 10:03 give 3 minutes.
        offsetTime = New TimeSpan(PosOffsetTime.Ticks - DatRow1.Ticks)

        Try
            If dtWorkingTimes.Rows.Count < 2 Then
                ' With one interval the start moves to its end when the start lies inside it, when
                ' it begins within the held span, or when it covers the whole span. Example:
                ' interval 10:00–10:10, start 09:58, PosOffsetTime 10:01: the interval begins
                ' inside the span, so the start becomes 10:10. The two last branches leave the
                ' start unchanged.
                If dtWorkingTimes.Rows.Count = 1 Then
                    If (dtWorkingTimes.Rows(0).Item("EndWorkingTime") > dtPlanedStart.Text And dtWorkingTimes.Rows(0).Item("StartWorkingTime") < dtPlanedStart.Text) Then
                        ' Setting Text raises dtPlanedStart_ValueChanged, which reruns
                        ' CalcultatTimes and this method against the new start.
                        dtPlanedStart.Text = dtWorkingTimes.Rows(0).Item("EndWorkingTime")
                    Else
                        If (dtWorkingTimes.Rows(0).Item("StartWorkingTime") > dtPlanedStart.Text And dtWorkingTimes.Rows(0).Item("StartWorkingTime") < PosOffsetTime) Then
                            dtPlanedStart.Text = dtWorkingTimes.Rows(0).Item("EndWorkingTime")
                        Else
                            If (dtWorkingTimes.Rows(0).Item("StartWorkingTime") < dtPlanedStart.Text And dtWorkingTimes.Rows(0).Item("EndWorkingTime") > PosOffsetTime) Then
                                dtPlanedStart.Text = dtWorkingTimes.Rows(0).Item("EndWorkingTime")
                            Else
                                If (dtWorkingTimes.Rows(0).Item("StartWorkingTime") > dtPlanedStart.Text And dtWorkingTimes.Rows(0).Item("EndWorkingTime") > PosOffsetTime) Then

                                Else
                                    If (dtWorkingTimes.Rows(0).Item("StartWorkingTime") < dtPlanedStart.Text And dtWorkingTimes.Rows(0).Item("StartWorkingTime") < PosOffsetTime) Then

                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            Else


                ' With several intervals, the start jumps to the end of the first interval that
                ' ends after it and is followed by a gap longer than the held span. For example,
                ' intervals 10:00–10:05 and 10:10–10:20 with start 09:58 and a span of 3 min: the
                ' 5 min gap fits, so the start becomes 10:05. If no gap fits, the start stays. A
                ' start whose held span meets no interval already fits and stays too.
                If Not dtWorkingTimes.Select.Any(Function(w) w("StartWorkingTime") < PosOffsetTime And w("EndWorkingTime") > DatRow1) Then Exit Sub
                ' Gaps are measured between consecutive rows, which relies on calcStartTimes
                ' writing intervals in rising start order.
                For i = 0 To dtWorkingTimes.Rows.Count - 2
                    Dim Seconds As DateTime = dtWorkingTimes(i).Item("EndWorkingTime")
                    Dim Seconds2 As DateTime = dtWorkingTimes(i + 1).Item("StartWorkingTime")
                    Dim offsetTime1 As TimeSpan = New TimeSpan(Seconds2.Ticks - Seconds.Ticks)
                    If offsetTime < offsetTime1 And Seconds > CDate(dtPlanedStart.Text) Then
                        dtPlanedStart.Text = Seconds
                        Exit Sub
                    End If
                Next

            End If



        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

    End Sub

    Private Sub tvOrder_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvOrder.AfterSelect
        ' All nodes are roots, so each selection filters positions, steps and grid parameters to
        ' the node Name, which is its OPos.
        If tvOrder.SelectedNode.Parent Is Nothing Then
            bsSetOrderPos.Filter = "OPos = " & tvOrder.SelectedNode.Name
            bsSetSteps.Filter = "OPos = " & tvOrder.SelectedNode.Name
            bsSetStepsParameters.Filter = "ParameterType = 2 AND OPos = " & tvOrder.SelectedNode.Name

            ' Quantity is offered only while the combo holds a part.
            If cbPart.SelectedValue <> Nothing And cbPart.SelectedValue > 0 Then
                bttQuantity.Enabled = True
            Else
                bttQuantity.Enabled = False
            End If
        End If
    End Sub

    Private Sub bttAddPosition_Click(sender As Object, e As EventArgs) Handles bttAddPosition.Click
        ' A position is added only when the last one (OPos equal to the node count) already has a
        ' first step, that is a part was chosen for it.
        Dim dr() As DataRow = dtSetSteps.Select("FirstStep = True and OPos = " & tvOrder.Nodes.Count)


        If dr.Length > 0 Then
            Dim db As New DbCommand
            db.Open()
            ' WorkingTime of that first step's resource and operation; with no such row the
            ' indexing below throws and the estimate stays 0.
            Dim dtPediction As DataTable = db.SqlCommand("SELECT WorkingTime FROM tblResourceOperation WHERE OpNo= " & dr.Clone(0).Item("OpNo") & " AND ResourceID=" & dr.Clone(0).Item("ResourceID"))
            db.Close()
            Dim Prediction As Integer = 0
            Try
                Prediction = dtPediction(0).Item("WorkingTime")
            Catch ex As Exception
                Prediction = 0
            End Try

            ' Provisional start: the last position's start plus that WorkingTime, e.g. 10:00 plus
            ' 90 seconds gives 10:01:30; CalcultatTimes overwrites it once a part is chosen.
            Dim dateRow1 As Date = dtSetOrderPos.Select("OPos = " & tvOrder.Nodes.Count)(0).Item("PlanedStart")
            Dim dateRow2 As Date = dateRow1.AddSeconds(Prediction)
            Dim NewNode As Integer = tvOrder.Nodes.Count + 1

            dtSetOrderPos.Rows.Add(ONo, NewNode, dateRow2, Nothing, "0", "0", "0", "0", "0", "0", "0", "0", False)
            pbPart.ImageLocation = "Pictures/Default/empty.png"
            tvOrder.Nodes.Add(NewNode, NewNode & " | nothing")

            ' Nodes are numbered from 1, so the new one has index NewNode - 1; selecting it raises
            ' AfterSelect and filters to the new position.
            tvOrder.SelectedNode = tvOrder.Nodes(NewNode - 1)
            tvOrder.Select()
        End If
        bttQuantity.Enabled = False
    End Sub

    ''' <summary>
    ''' Total seconds for one position: each step's TransportTime plus the WorkingTime of its
    ''' resource and operation, or of the first row for that operation when ResourceID is 0 or less,
    ''' or nothing when none exists. Example: transport 5 and 10 with working times 30 and 60 give
    ''' 105. A ResourceID above 0 without a matching row throws to the caller.
    ''' </summary>
    Private Function SumWorkingTime(OPos As Integer) As Integer
        Dim Prediction As Integer = 0

        For Each row In dtSetSteps.Select("OPos = " & OPos)
            Dim TransPortTime As Integer = row.Item("TransportTime")
            Prediction += row.Item("TransportTime")
            If row.Item("ResourceID") > 0 Then
                Dim DrArr() As DataRow = dtResWT.Select("ResourceID=" & row.Item("ResourceID") & " AND OpNo=" & row.Item("OpNo"))
                Prediction += DrArr(0).Item("WorkingTime")
            Else
                Dim DrArr() As DataRow = dtResWT.Select("OpNo=" & row.Item("OpNo"))
                If DrArr.Count > 0 Then
                    Prediction += DrArr(0).Item("WorkingTime")
                Else
                    Prediction += 0
                End If

            End If
        Next
        Return Prediction

    End Function

    Private Sub bttCreateOrder_Click(sender As Object, e As EventArgs) Handles bttCreateOrder.Click
        CreateOrder()
        ShowPlanedOrders.startLoadData()

    End Sub

    ''' <summary>
    ''' For each OpNo 1010 step, reads its parameters by rising ParameterNo: the first value as a
    ''' WPNo, the second as a PNo, the third as the sub position index. A WPNo alone is used
    ''' directly, a PNo alone gives that part's WPNo, and both or neither set adds nothing.
    ''' </summary>
    Private Sub CreateSubOrder()
        ' Select returns a snapshot, so OpNo 1010 steps copied into new sub positions are not
        ' visited in this pass.
        For Each row In dtSetSteps.Select("OpNo=1010")

            'Search for sub Steps
            Dim KeyPos As Integer = row.Item("OPos")
            ' Needs at least three parameter rows for the step; fewer throw to the caller.
            Dim dr2() As DataRow = dtSetStepsParameters.Select("OPos =" & KeyPos & " AND StepNo = " & row.Item("StepNo"), "ParameterNo ASC")
            Dim KeyType As Integer = dr2(0).Item("Parameter")
            Dim KeyPart As Integer = dr2(1).Item("Parameter")
            Dim KeyPosition As Integer = dr2(2).Item("Parameter")
            Dim SubWPNo As Integer = 0
            If KeyType > 0 And KeyPart = 0 Then
                SubWPNo = KeyType
            Else
                If KeyPart > 0 And KeyType = 0 Then
                    SubWPNo = dtSubParts.Select("PNo = " & KeyPart)(0).Item("WPNo")
                End If
            End If


            If SubWPNo > 0 Then
                ' Example: position 2 with index 1 gives sub position 201; bttDelPos_Click and
                ' CalcultatTimes rely on this numbering.
                Dim SubOPos As Integer = dr2(0).Item("OPos") * 100 + KeyPosition

                ' An existing sub position with this number is replaced with its steps and
                ' parameters, never duplicated.
                Dim dr3() As DataRow = dtSetOrderPos.Select("OPos =" & SubOPos)
                If dr3.Count > 0 Then
                    For Each dr In dr3
                        dr.Delete()
                        dr.EndEdit()
                    Next
                End If

                Dim dr4() As DataRow = dtSetSteps.Select("OPos =" & SubOPos)
                If dr4.Count > 0 Then
                    For Each dr In dr4
                        dr.Delete()
                        dr.EndEdit()
                    Next
                End If

                Dim dr5() As DataRow = dtSetStepsParameters.Select("OPos =" & SubOPos)
                If dr5.Count > 0 Then
                    For Each dr In dr5
                        dr.Delete()
                        dr.EndEdit()
                    Next
                End If

                Dim dr8() As DataRow = dtSubSteps.Select("WPNo = " & SubWPNo)
                Dim dr9() As DataRow = dtSubStepsParameter.Select("WPNo = " & SubWPNo)


                ' The sub position starts at the calling step's PlanedStart, with MainOPos set to
                ' the calling position, PNo to the second parameter and subOrderBlocked True.
                dtSetOrderPos.Rows.Add(ONo, SubOPos, row.Item("PlanedStart"), Nothing, SubWPNo, "0", KeyPos, "0", "0", "0", "0", KeyPart, True)

                For Each rowdr8 In dr8
                    ' Steps come from the cached tblStepDef rows with ErrorStep False and
                    ' placeholder times.
                    dtSetSteps.Rows.Add(rowdr8.Item("WPNo"), rowdr8.Item("StepNo"), txtONo.Text, SubOPos, rowdr8.Item("Description"), rowdr8.Item("OpNo"), rowdr8.Item("NextStepNo"), rowdr8.Item("FirstStep"), rowdr8.Item("ErrorStepNo"), rowdr8.Item("NewPNo"), Now(), Now(), rowdr8.Item("OpNoType"), rowdr8.Item("ResourceID"), rowdr8.Item("TransportTime"), False)
                Next

                For Each rowdr9 In dr9
                    ' Parameters get empty descriptions, zero limits and OpNo 0; only 13 values
                    ' are passed, so ValueType stays empty.
                    dtSetStepsParameters.Rows.Add(rowdr9.Item("WPNo"), rowdr9.Item("StepNo"), txtONo.Text, SubOPos, "", rowdr9.Item("ParameterNo"), "", rowdr9.Item("Parameter"), 0, 0, rowdr9.Item("QueryChooseParameter"), rowdr9.Item("ParameterType"), 0)
                Next

            End If

        Next
    End Sub

    ''' <summary>
    ''' A quantity of N adds N - 1 copies of the selected position, each numbered after the current
    ''' main positions; e.g. quantity 3 with main positions 1 and 2 adds 3 and 4. Steps and
    ''' parameters are copied; sub positions are rebuilt by CreateSubOrder and all times recomputed.
    ''' </summary>
    Private Sub bttQuantity_Click(sender As Object, e As EventArgs) Handles bttQuantity.Click
        If Not txtQuantity.Text <= 1 Then
            For i = 0 To txtQuantity.Text - 2

                'Create OrderPos
                Dim NextPos As Integer = dtSetOrderPos.Select("MainOPos = " & 0).Count + 1

                Dim dr() As DataRow = dtSetOrderPos.Select("OPos =" & txtPos.Text)
                Dim TimeStart As String = dr(0).Item("PlanedStart").ToString
                Dim TimeEnd As String = Nothing
                ' The copy keeps WPNo, PNo and MainOPos of the selected position and has no end
                ' time yet.
                dtSetOrderPos.Rows.Add(dr(0).Item("ONo"), NextPos, TimeStart, TimeEnd, dr(0).Item("WPNo"), dr(0).Item("StepNo"), dr(0).Item("MainOPos"), dr(0).Item("State"), dr(0).Item("ResourceID"), dr(0).Item("OpNo"), dr(0).Item("WONo"), dr(0).Item("PNo"), False)

                tvOrder.Nodes.Add(NextPos, NextPos & " | " & cbPart.Text)

                'Create Steps

                Dim dr2() As DataRow = dtSetSteps.Select("OPos =" & txtPos.Text)
                For Each rowdr2 In dr2
                    TimeStart = rowdr2.Item("PlanedStart").ToString
                    TimeEnd = rowdr2.Item("PlanedEnd").ToString
                    dtSetSteps.Rows.Add(rowdr2.Item("WPNo"), rowdr2.Item("StepNo"), rowdr2.Item("ONo"), NextPos, rowdr2.Item("Description"), rowdr2.Item("OpNo"), rowdr2.Item("NextStepNo"), rowdr2.Item("FirstStep"), rowdr2.Item("ErrorStepNo"), rowdr2.Item("NewPNo"), TimeStart, TimeEnd, rowdr2.Item("OpNoType"), rowdr2.Item("ResourceID"), rowdr2.Item("TransportTime"), rowdr2.Item("ErrorStep"))
                Next


                'Create Stepparameters
                Dim dr3() As DataRow = dtSetStepsParameters.Select("OPos =" & txtPos.Text)
                For Each rowdr3 In dr3
                    dtSetStepsParameters.Rows.Add(rowdr3.Item("WPNo"), rowdr3.Item("StepNo"), rowdr3.Item("ONo"), NextPos, rowdr3.Item("StepDesc"), rowdr3.Item("ParameterNo"), rowdr3.Item("Description"), rowdr3.Item("Parameter"), rowdr3.Item("LowLimit"), rowdr3.Item("HighLimit"), rowdr3.Item("QuerryChooseParameter"), rowdr3.Item("ParameterType"), rowdr3.Item("OpNo"), rowdr3.Item("ValueType"))
                Next
            Next
            CreateSubOrder()
            CalcultatTimes()


        End If
    End Sub

    ''' <summary>
    ''' A parameter with text in QuerryChooseParameter gets a combo filled by running that text as
    ''' SQL, which must return ValueMember and DisplayMember columns; other parameters get the
    ''' numeric text box.
    ''' </summary>
    Private Sub dgvParameter_SelectionChanged(sender As Object, e As EventArgs) Handles dgvParameter.SelectionChanged
        If bsSetStepsParameters.Count > 0 Then
            If bsSetStepsParameters.Item(bsSetStepsParameters.Position)("QuerryChooseParameter").ToString <> "" Then
                ' The stored value is read before the combo's source is replaced and set back
                ' afterwards, so the combo shows the row's value.
                Dim intVal As Integer = bsSetStepsParameters.Item(bsSetStepsParameters.Position)("Parameter").ToString
                Dim QueryChoose As String = bsSetStepsParameters.Item(bsSetStepsParameters.Position)("QuerryChooseParameter").ToString
                Dim db As New DbCommand
                db.Open()
                Dim dtCombo As DataTable = db.SqlCommand(QueryChoose)
                db.Close()
                cbValue.DataSource = dtCombo
                cbValue.ValueMember = "ValueMember"
                cbValue.DisplayMember = "DisplayMember"
                cbValue.DataBindings.Clear()
                cbValue.DataBindings.Add("SelectedValue", bsSetStepsParameters, "Parameter")
                cbValue.SelectedValue = intVal
                txtValue.Visible = False
                cbValue.Visible = True
                cbValue.Select()
                cbValue.Focus()
            Else
                cbValue.Visible = False
                txtValue.Visible = True
                txtValue.Select()
                txtValue.Focus()
                txtValue.SelectAll()
            End If
        End If
    End Sub


    Private Sub txtValue_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValue.KeyPress
        ' Only digits, Backspace and Enter are accepted, so values typed here are whole numbers of
        ' zero or more.
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If Not e.KeyChar = Chr(Keys.Back) AndAlso Not e.KeyChar = Chr(Keys.Enter) Then
                Beep()
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes planned start and end of every position and step from dtPlanedStart, in
    ''' dtSetOrderPos row order, and sets the delivery minimum to the latest end. datPlanedStart
    ''' carries the start of the next main position: the first step's start plus OffsetTime when its
    ''' resource has ParallelProcessing, otherwise plus its working time. A missing lookup row
    ''' throws into the empty catch, keeping the rows updated so far.
    ''' </summary>
    Private Sub CalcultatTimes()
        Dim Prediction As Integer = 0
        Dim datMaxEnd As DateTime = CDate(dtPlanedStart.Text)
        Try
            Dim datPlanedStart As DateTime = CDate(dtPlanedStart.Text)
            For Each row As DataRow In dtSetOrderPos.Rows
                Dim ExceptionParallel As Boolean = True
                row.Item("PlanedStart") = datPlanedStart

                Dim dr99() As DataRow = dtSetSteps.Select("OPos = " & row.Item("OPos") & " AND FirstStep = TRUE")
                Dim FirstStepNo As Integer = dr99(0).Item("StepNo")
                Dim FirstResourceID As Integer = dr99(0).Item("ResourceID")
                Dim firstOpNo As Integer = dr99(0).Item("OpNo")
                Dim CurrentPlanedStart As Date = row.Item("PlanedStart")
                Dim MainOpPos As Integer = row.Item("MainOPos")


                Dim dr22() As DataRow
                Dim OPos As Integer = row.Item("OPos")

                dr22 = dtSetSteps.Select("OPos=" & OPos & " AND FirstStep = True")
                Dim WorkingTime As Integer = 0
                Dim datStart As DateTime = CDate(row.Item("PlanedStart"))
                Dim datNext As DateTime
                Dim dr23() As DataRow
                Dim CheckFirstResourceId As Integer
                Dim CheckfirstOpNo As Integer
                Dim OffsetTime As DateTime


                ' A sub position starts with the main position's OpNo 1010 step whose third
                ' parameter is its index. Example: OPos 201 with MainOPos 2 gives index 1, so it
                ' starts at the PlanedStart of the step in position 2 whose ParameterNo 3 equals
                ' 1.
                If MainOpPos > 0 Then
                    Dim opPArt As Integer = OPos - MainOpPos * 100
                    Dim drk() As DataRow = dtSetStepsParameters.Select("OPos=" & MainOpPos & "AND ParameterNo=3 AND Parameter=" & opPArt)
                    Dim KeyStep As Integer = drk(0).Item("StepNo")
                    Dim drk2() As DataRow = dtSetSteps.Select("OPos=" & MainOpPos & "AND StepNo=" & KeyStep)
                    datStart = drk2(0).Item("PlanedStart")
                    row.Item("PlanedStart") = datStart
                Else
                    row.Item("PlanedStart") = datPlanedStart
                End If


                ' A first step that calls a sub position ends at its start plus SumWorkingTime of
                ' that sub position, and the release time comes from the sub position's first
                ' step.
                If dr22(0).Item("OpNo") = 1010 Then 'wenn subOrder
                    Dim KeyOPos As Integer

                    Dim KeyStep As Integer = dr22(0).Item("StepNo")
                    Dim drk() As DataRow = dtSetStepsParameters.Select("OPos=" & OPos & " AND StepNo = " & KeyStep)
                    ' The third parameter row of the step, in table order, holds the index; e.g.
                    ' position 1 with index 2 gives 102.
                    KeyOPos = OPos * 100 + drk(2).Item("Parameter")

                    Prediction = SumWorkingTime(KeyOPos)

                    datNext = datStart.AddSeconds(Prediction)

                    dr22(0).Item("PlanedEnd") = datNext
                    dr22(0).Item("PlanedStart") = datStart

                    Dim dr222() As DataRow = dtSetSteps.Select("FirstStep = TRUE AND OPos =" & KeyOPos)

                    Dim dr333() As DataRow = dtResources.Select("ResourceID =" & dr222(0).Item("ResourceID"))
                    CheckFirstResourceId = dr222(0).Item("ResourceID")
                    CheckfirstOpNo = dr222(0).Item("OpNo")

                    If dr333(0).Item("ParallelProcessing") Then
                        Dim Op() As DataRow = dtResWT.Select("ResourceID =" & dr222(0).Item("ResourceID") & " AND OpNo =" & dr222(0).Item("OpNo"))
                        Dim ParallelHelper As Integer = Op(0).Item("OffsetTime")
                        datPlanedStart = datStart.AddSeconds(ParallelHelper)
                        datNext = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                    Else
                        Dim Op() As DataRow = dtResWT.Select("ResourceID =" & dr222(0).Item("ResourceID") & " AND OpNo =" & dr222(0).Item("OpNo"))
                        datPlanedStart = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                        datNext = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                    End If

                Else


                    ' An ordinary first step ends at its start plus the WorkingTime of its
                    ' resource and operation.
                    dr23 = dtResWT.Select("ResourceID=" & dr22(0).Item("ResourceID") & " AND OpNo=" & dr22(0).Item("OpNo"))
                    WorkingTime = dr23(0).Item("WorkingTime")

                    datNext = datStart.AddSeconds(WorkingTime)

                    dr22(0).Item("PlanedEnd") = datNext
                    dr22(0).Item("PlanedStart") = datStart

                    CheckFirstResourceId = dr22(0).Item("ResourceID")
                    CheckfirstOpNo = dr22(0).Item("OpNo")


                    If dtResources.Select("ResourceID =" & dr22(0).Item("ResourceID"))(0).Item("ParallelProcessing") Then
                        Dim Op() As DataRow = dtResWT.Select("ResourceID =" & dr22(0).Item("ResourceID") & " AND OpNo =" & dr22(0).Item("OpNo"))
                        datPlanedStart = datStart.AddSeconds(Op(0).Item("OffsetTime"))
                        datNext = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                    Else
                        Dim Op() As DataRow = dtResWT.Select("ResourceID =" & dr22(0).Item("ResourceID") & " AND OpNo =" & dr22(0).Item("OpNo"))
                        ' Parameters with ValueType 2 add their values as extra seconds. Example:
                        ' WorkingTime 60 and such a parameter of 30 from 10:00 release the next
                        ' main position at 10:01:30.
                        Dim OpPara() As DataRow = dtOperationParameters.Select("OpNo =" & dr22(0).Item("OpNo") & " AND ValueType = 2")
                        Dim param As Integer = 0
                        For Each k In OpPara
                            Dim drtemp() As DataRow = dtSetStepsParameters.Select("OPos=" & OPos & " AND StepNo = " & dr22(0).Item("StepNo") & " AND OpNo =" & dr22(0).Item("OpNo") & " AND ParameterNo = " & k.Item("ParameterNo"))
                            param += drtemp(0).Item("Parameter")
                        Next
                        datPlanedStart = datStart.AddSeconds(Op(0).Item("WorkingTime") + param)

                        datNext = datStart.AddSeconds(Op(0).Item("WorkingTime") + param)
                    End If

                End If

                ' OffsetTime tracks when the first step's resource is free again; later steps on
                ' that resource start from it, others from datNext, the previous end.
                OffsetTime = datPlanedStart

                PosOffsetTime = datPlanedStart

                Do While dr22(0).Item("NextStepNo") > 0
                    Dim NextStep As Integer = dr22(0).Item("NextStepNo")
                    Dim OpNo As Integer = dr22(0).Item("OpNo")

                    dr22 = dtSetSteps.Select("OPos=" & row.Item("OPos") & " AND StepNo = " & NextStep)
                    If dr22.Count > 0 Then


                        WorkingTime = 0

                        Select Case dr22(0).Item("OpNo")


                            ' A step calling a sub position lasts SumWorkingTime of it after the
                            ' sub position's first-step TransportTime, and that sub position's
                            ' first resource becomes the one later steps are compared with.
                            Case 1010

                                Dim KeyOPos As Integer

                                Dim KeyStep As Integer = dr22(0).Item("StepNo")
                                Dim drk() As DataRow = dtSetStepsParameters.Select("OPos=" & OPos & " AND StepNo = " & KeyStep)
                                KeyOPos = OPos * 100 + drk(2).Item("Parameter")

                                Prediction = SumWorkingTime(KeyOPos)


                                Dim dr222() As DataRow = dtSetSteps.Select("FirstStep = TRUE AND OPos =" & KeyOPos)
                                Dim TransportTime As Integer = dr222(0).Item("TransportTime")

                                ' Example: OffsetTime 10:05, datNext 10:08, transport 20: on the
                                ' same resource the step starts 10:05:20, on another 10:08:20.
                                If dr222(0).Item("ResourceID") = CheckFirstResourceId Then
                                    datStart = OffsetTime.AddSeconds(TransportTime)
                                Else
                                    datStart = datNext.AddSeconds(TransportTime)
                                End If

                                dr22(0).Item("PlanedStart") = datStart
                                datNext = datStart.AddSeconds(Prediction)
                                dr22(0).Item("PlanedEnd") = datNext

                                Dim dr333() As DataRow = dtResources.Select("ResourceID =" & dr222(0).Item("ResourceID"))
                                CheckFirstResourceId = dr222(0).Item("ResourceID")
                                CheckfirstOpNo = dr222(0).Item("OpNo")

                                If dr333(0).Item("ParallelProcessing") Then
                                    Dim Op() As DataRow = dtResWT.Select("ResourceID =" & dr222(0).Item("ResourceID") & " AND OpNo =" & dr222(0).Item("OpNo"))
                                    Dim ParallelHelper As Integer = Op(0).Item("OffsetTime")
                                    OffsetTime = datStart.AddSeconds(ParallelHelper)
                                    datNext = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                                Else
                                    Dim Op() As DataRow = dtResWT.Select("ResourceID =" & dr222(0).Item("ResourceID") & " AND OpNo =" & dr222(0).Item("OpNo"))
                                    OffsetTime = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                                    datNext = datStart.AddSeconds(Op(0).Item("WorkingTime"))
                                End If


                                ' In both branches datPlanedStart takes OffsetTime, so the next
                                ' main position is released relative to this sub position's first
                                ' step; ExceptionParallel only turns False once a 1010 step
                                ' follows a step with another OpNo.
                                If (OpNo = 1010 And ExceptionParallel = True) Then
                                    datPlanedStart = OffsetTime
                                Else
                                    ExceptionParallel = False
                                    datPlanedStart = OffsetTime
                                End If

                            ' A step waiting for a sub position: its first parameter is a sub
                            ' position index, the step of this position whose ParameterNo 3 holds
                            ' that index is found, and this step starts and ends at that step's
                            ' PlanedEnd. Example: index 1 matching a step ending 10:20 gives
                            ' 10:20–10:20, and later steps continue from 10:20.
                            Case 1020

                                Dim KeyOPosSubMainStep As Integer


                                Dim KeyStep As Integer = dr22(0).Item("StepNo")
                                KeyOPosSubMainStep = dtSetStepsParameters.Select("OPos=" & OPos & " AND StepNo = " & KeyStep)(0).Item("Parameter")

                                Dim KeyOPosSubMain As Integer
                                KeyOPosSubMain = dtSetStepsParameters.Select("OPos=" & OPos & " AND ParameterNo=3 AND Parameter=" & KeyOPosSubMainStep)(0).Item("StepNo")

                                Dim dr333() As DataRow = dtSetSteps.Select("OPos=" & OPos & " AND StepNo = " & KeyOPosSubMain)
                                Dim DatTMP = dr333(0).Item("PlanedEnd")

                                dr22(0).Item("PlanedEnd") = dr333(0).Item("PlanedEnd")
                                dr22(0).Item("PlanedStart") = dr333(0).Item("PlanedEnd")
                                OffsetTime = DatTMP
                                datNext = DatTMP
                                datStart = DatTMP


                            ' Other steps last WorkingTime plus their ValueType 2 parameters,
                            ' after TransportTime from OffsetTime or datNext as above. Example:
                            ' datNext 10:02, transport 10, WorkingTime 60 and a parameter of 30
                            ' give 10:02:10–10:03:40.
                            Case Else
                                dr23 = dtResWT.Select("ResourceID=" & dr22(0).Item("ResourceID") & " AND OpNo=" & dr22(0).Item("OpNo"))
                                Dim OpPara() As DataRow = dtOperationParameters.Select("OpNo =" & dr22(0).Item("OpNo") & " AND ValueType = 2")


                                Dim param As Integer = 0

                                For Each k In OpPara
                                    Dim parameterno As Integer = k.Item("ParameterNo")
                                    Dim StepNoTemp As Integer = dr22(0).Item("StepNo")
                                    Dim ParaTMP As Integer = k.Item("ParameterNo")
                                    Dim drtemp() As DataRow = dtSetStepsParameters.Select("OPos=" & OPos & " AND StepNo = " & StepNoTemp & " AND OpNo =" & dr22(0).Item("OpNo") & " AND ParameterNo = " & k.Item("ParameterNo"))
                                    param += drtemp(0).Item("Parameter")


                                Next
                                WorkingTime = dr23(0).Item("WorkingTime") + param

                                Dim TransportTime As Integer = dr22(0).Item("TransportTime")

                                If dr22(0).Item("ResourceID") = CheckFirstResourceId Then
                                    datStart = OffsetTime.AddSeconds(TransportTime)
                                Else
                                    datStart = datNext.AddSeconds(TransportTime)
                                End If

                                dr22(0).Item("PlanedStart") = datStart

                                datNext = datStart.AddSeconds(WorkingTime)
                                dr22(0).Item("PlanedEnd") = datNext

                                ' Later steps on the same resource continue from this step's end.
                                OffsetTime = datNext


                        End Select

                    End If
                Loop

                ' A position ends where the last step of its chain ends.
                row.Item("PlanedEnd") = datNext

                If datNext > datMaxEnd Then datMaxEnd = datNext
            Next
            Dim datDelivery As Date = CDate(dtPlanedStart.Text)
            Dim EndStart As Date = datMaxEnd
            ' Delivery cannot precede the latest position end and is moved up to it when earlier
            ' or equal.
            dtDelivery.MinDate = EndStart
            If CDate(dtDelivery.Text) <= EndStart Then dtDelivery.Text = EndStart
        Catch ex As Exception

        End Try

    End Sub

    Private Sub dtPlanedStart_ValueChanged(sender As Object, e As EventArgs) Handles dtPlanedStart.ValueChanged
        ' Reruns only once a part is chosen; each start change that getPossibleStarttime makes
        ' raises this handler again.
        If cbPart.SelectedValue > 0 Then
            CalcultatTimes()
            getPossibleStarttime()
        End If
    End Sub

    Private Sub bttDelPos_Click(sender As Object, e As EventArgs) Handles bttDelPos.Click
        ' txtPos gives the selected main position.
        Dim selectedOPos As Integer = txtPos.Text
        ' Sub positions are numbered position * 100 + n: those of the deleted position go with it, and those of
        ' the higher positions move down by 100 with their position (201 of position 2 becomes 101 of 1).
        Dim SubPositions As String = " OR (OPos>=" & selectedOPos * 100 & " AND OPos<" & selectedOPos * 100 + 100 & ")"
        ' Example for position 2: SubPositions adds 200 to 299 to the deletion, and Higher picks
        ' main positions above 2 and sub positions from 300 up, leaving 101 and the like
        ' untouched.
        Dim Higher As String = "OPos>" & selectedOPos & " AND (OPos<100 OR OPos>=" & selectedOPos * 100 + 100 & ")"

        ' The last remaining position cannot be deleted.
        If tvOrder.Nodes.Count > 1 Then
            ' Rows.Remove, and Delete on rows added at runtime, take rows out of the table at
            ' once, so the renumbering below sees only remaining rows.
            For Each row In dtSetStepsParameters.Select("OPos=" & selectedOPos & SubPositions)
                dtSetStepsParameters.Rows.Remove(row)
            Next
            For Each row In dtSetSteps.Select("OPos=" & selectedOPos & SubPositions)
                dtSetSteps.Rows.Remove(row)
            Next

            For Each dr1 In dtSetOrderPos.Select("OPos=" & selectedOPos & SubPositions)
                dr1.Delete()
            Next

            Dim dr2() As DataRow = dtSetOrderPos.Select(Higher)
            For Each rowT In dr2
                rowT.BeginEdit()
                ' Main positions move down by 1 and sub positions by 100, and a sub position's
                ' MainOPos follows its main position, e.g. 301 under 3 becomes 201 under 2.
                Dim tmpInt As Integer = rowT.Item("OPos") - If(rowT.Item("OPos") < 100, 1, 100)
                rowT.Item("OPos") = tmpInt
                If rowT.Item("MainOPos") > 0 Then rowT.Item("MainOPos") -= 1
                rowT.EndEdit()
            Next
            Dim dr3() As DataRow = dtSetSteps.Select(Higher)
            For Each rowT In dr3
                rowT.BeginEdit()
                Dim tmpInt As Integer = rowT.Item("OPos") - If(rowT.Item("OPos") < 100, 1, 100)
                rowT.Item("OPos") = tmpInt
                rowT.EndEdit()
            Next
            Dim dr4() As DataRow = dtSetStepsParameters.Select(Higher)
            For Each rowT In dr4
                rowT.BeginEdit()
                Dim tmpInt As Integer = rowT.Item("OPos") - If(rowT.Item("OPos") < 100, 1, 100)
                rowT.Item("OPos") = tmpInt
                rowT.EndEdit()
            Next

            tvOrder.Nodes.Clear()

            ' The tree shows the main positions, a position without a part as "nothing".
            For Each row In dtSetOrderPos.Select("MainOPos = 0")
                Dim dr5() As DataRow = dtParts.Select("PNo = " & row.Item("PNo"))
                tvOrder.Nodes.Add(row.Item("OPos"), row.Item("OPos") & " | " & If(dr5.Length > 0, dr5(0).Item("Description"), "nothing"))
            Next
        End If


    End Sub

    ''' <summary>
    ''' Clamps the typed value to LowLimit and HighLimit of the current parameter; an empty box
    ''' becomes 0. HighLimit 0 exits before the low check, so no limit applies. Example: limits
    ''' 10–100 turn 150 into 100 and 5 into 10.
    ''' </summary>
    Private Sub txtValue_Leave(sender As Object, e As EventArgs) Handles txtValue.Leave
        Try
            Dim minValue As Integer = bsSetStepsParameters.Item(bsSetStepsParameters.Position)("LowLimit")
            Dim maxValue As Integer = bsSetStepsParameters.Item(bsSetStepsParameters.Position)("HighLimit")
            If txtValue.Text = "" Then
                txtValue.Text = 0
                txtValue.Select()
                txtValue.Focus()
                txtValue.SelectAll()
            End If
            If txtValue.Text >= maxValue Then
                If maxValue = 0 Then Exit Sub
                txtValue.Text = maxValue
                txtValue.Select(txtValue.Text.Length, 0)
            Else
                If txtValue.Text < minValue Then
                    txtValue.Text = minValue
                    txtValue.Select(txtValue.Text.Length, 0)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CreateOrder()
        ' ONo takes the current NextONo; the counter then advances by Step, or wraps to minONo
        ' when the next value would reach maxONo or the current one is below minONo. Example:
        ' minONo 1000, maxONo 2000, Step 1, NextONo 1999: this order gets 1999 and the counter
        ' becomes 1000.
        ONo = dtConfigONo.Rows(0).Item("NextONo")
        If dtConfigONo.Rows(0).Item("NextONo") + dtConfigONo.Rows(0).Item("Step") < dtConfigONo.Rows(0).Item("maxONo") And dtConfigONo.Rows(0).Item("NextONo") >= dtConfigONo.Rows(0).Item("minONo") Then
            dtConfigONo.Rows(0).Item("NextONo") += dtConfigONo.Rows(0).Item("Step")
        Else
            dtConfigONo.Rows(0).Item("NextONo") = dtConfigONo.Rows(0).Item("minONo")
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Waits, polling each millisecond, until bBusyCycle is False and then holds it during the
        ' inserts; it is cleared after the try block, also after a failure.
        While bBusyCycle = True
            Threading.Thread.Sleep(1)
        End While
        bBusyCycle = True

        Try
            dbNew.Open()

            ' Release is set 20 seconds per position row, sub positions included, before delivery;
            ' e.g. three rows give 60 seconds.
            Dim OffsetTime As Integer = dtSetOrderPos.Rows.Count * 20


            ' The order header has State 0 and Enabled False; bttCreateActiveOrder_Click sets
            ' Enabled afterwards.
            dbNew.SqlCommand("INSERT INTO tblOrder(ONo, PlanedStart, PlanedEnd, CNo, State, Enabled, Release) VALUES(" & ONo & ", '" & dtPlanedStart.Text & "', '" & dtDelivery.Text & "', " & cbCNo.SelectedValue & ", " & 0 & ", " & False & ",  DateAdd('s'," & -OffsetTime & " , '" & dtDelivery.Text & "' ) )")


            For Each row In dtSetOrderPos.Rows
                ' Each position row stores StepNo, ResourceID and OpNo of its first step; a
                ' position without a first step throws here, after the header and earlier rows
                ' were inserted, and the message box shows.
                Dim dr() As DataRow = dtSetSteps.Select("OPos = " & row.Item("OPos") & " AND FirstStep = TRUE")
                Dim FirstStepNo As Integer = dr(0).Item("StepNo")
                Dim FirstResourceID As Integer = dr(0).Item("ResourceID")
                Dim firstOpNo As Integer = dr(0).Item("OpNo")
                Dim CurrentPlanedStart As Date = row.Item("PlanedStart")


                dbNew.SqlCommand("INSERT INTO tblOrderPos(ONo, OPos, PlanedStart, PlanedEnd, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo, subOrderBlocked) VALUES(" & ONo & ", " & row.Item("OPos") & ", '" & row.Item("PlanedStart") & "', '" & row.Item("PlanedEnd") & "', " & row.Item("WPNo") & ", " & FirstStepNo & ", " & row.Item("MainOPos") & ", 0, " & FirstResourceID & ", " & firstOpNo & ", 0, " & row.Item("PNo") & ", " & row.Item("subOrderBlocked") & ")")

            Next

            For Each row In dtSetSteps.Rows
                ' Quotes in the description are doubled for the SQL text.
                dbNew.SqlCommand("INSERT INTO tblStep(WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES(" & row.Item("WPNo") & ", " & row.Item("StepNo") & ", " & ONo & ", " & row.Item("OPos") & ", '" & Replace(row.Item("Description").ToString, "'", "''") & "', " & row.Item("OpNo") & ", " & row.Item("NextStepNo") & ", " & row.Item("FirstStep") & ", " & row.Item("ErrorStepNo") & ", " & row.Item("NewPNo") & ", '" & row.Item("PlanedStart") & "', '" & row.Item("PlanedEnd") & "' , " & row.Item("OpNoType") & ", " & row.Item("ResourceID") & ", " & row.Item("TransportTime") & ", " & row.Item("ErrorStep") & ")")
            Next

            For Each row In dtSetStepsParameters.Rows
                ' Only keys and the value are stored; the other columns of dtSetStepsParameters
                ' are not written.
                dbNew.SqlCommand("INSERT INTO tblStepparameter(WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES(" & row.Item("WPNo") & ", " & row.Item("StepNo") & ", " & ONo & ", " & row.Item("OPos") & ", " & row.Item("ParameterNo") & ", " & row.Item("Parameter") & ")")
            Next

            dbNew.Close()

            ' Rerunning the load handler reloads empty tables, bindings and start data for the
            ' next order; the wait cursor is reset only on success.
            SetNewOrder_Load(Me, New System.EventArgs())
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        bBusyCycle = False

    End Sub

    Private Sub bttCreateActiveOrder_Click(sender As Object, e As EventArgs) Handles bttCreateActiveOrder.Click

        'Start Production Order

        CreateOrder()

        ' Relies on CreateOrder having set the ONo field to the order just inserted.
        Dim db As New DbCommand
        db.Open()
        db.SqlCommand("UPDATE tblOrder SET Enabled = TRUE WHERE ONo=" & ONo)
        db.Close()

        bDBChanges = True


    End Sub

    Private Sub cbValue_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbValue.SelectedIndexChanged
        If Not cbValue.Text = "" Then
            Try

                ' Moving focus to the grid validates the combo, which writes its bound value into
                ' Parameter before pictures and times are recomputed.
                dgvParameter.Select()
                dgvParameter.Refresh()
                cbValue.Select()

                dgvFillPicture()

                ' While the cbPart handler is loading a part, recomputation is left to it.
                If Not bWorking Then
                    Dim waitCursorKept As Boolean = False

                    ' A wait cursor already set by a caller is kept; only one set here is reset.
                    If Cursor.Current = Cursors.WaitCursor Then
                        waitCursorKept = True
                    Else
                        Cursor.Current = Cursors.WaitCursor
                    End If

                    CreateSubOrder()
                    CalcultatTimes()

                    If waitCursorKept = False Then Cursor.Current = Cursors.Default

                End If

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub dgvFillPicture()
        ' For each grid row whose ValueType is 3, the Parameter value is a PNo, and that part's
        ' picture, or the default image when Picture is empty, goes into the image column. A
        ' missing part or file skips the row; the outer catch skips rows lacking those cells.
        For Each row As DataGridViewRow In dgvParameter.Rows
            Try
                Dim amount = row.Cells.Count()
                If row.Cells("ValueType").Value = 3 Then        'JeRow wird geschaut ob Value Type 3(Parts) Sind.
                    Try
                        'Code is executed if ValueType is 3
                        Dim KeyPNo As Integer = row.Cells("Parameter").Value

                        'show picture from BoM
                        Dim dr() As DataRow = dtAllParts.Select("PNo = " & KeyPNo)

                        Dim Filename As String
                        If dr(0).Item("Picture") = "" Then
                            Filename = "Pictures/Default/empty.png"
                        Else
                            Filename = dr(0).Item("Picture")
                        End If

                        Dim img = Image.FromFile(Filename)
                        row.Cells("MyImageColumn").Value = img
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
        Next

    End Sub

    Private Sub txtQuantity_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtQuantity.KeyDown

        ' Allows digit keys on both rows, Backspace, the keypad decimal key and NumLock; every
        ' other key is suppressed.
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9,
                 Keys.Back,
                 Keys.Decimal,
                 Keys.NumPad0 To Keys.NumPad9,
                 Keys.NumLock

            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub bttNewCustomer_Click(sender As Object, e As EventArgs) Handles bttNewCustomer.Click

        Dim ac As New AddCustomer


        ac.ShowDialog()
        ' Only a confirmed dialog is stored; quotes in the text values are doubled for the SQL
        ' text.
        If ac.Ok Then
            Dim db As New DbCommand
            db.Open()
            db.SqlCommand("INSERT INTO tblCustomer ( CNo, FirstName, LastName, Address, Phone, [E-Mail], Company ) VALUES (" & ac.CNo & ", '" & Replace(ac.FirstName, "'", "''") & "', '" & Replace(ac.LastName, "'", "''") & "', '" & Replace(ac.Address, "'", "''") & "', '" & Replace(ac.Phone, "'", "''") & "', '" & Replace(ac.E_Mail, "'", "''") & "', '" & Replace(ac.Company, "'", "''") & "' )")
            db.Close()
            ' Adds the same 9 columns the customer query returns, with DisplayedName and Name
            ' built the same way, so the combo lists the customer without a reload and can select
            ' it.
            dtCustomer.Rows.Add(ac.CNo, ac.FirstName, ac.LastName, ac.Address, ac.Phone, ac.E_Mail, ac.Company, ac.CNo & " | " & ac.Company, ac.FirstName & " " & ac.LastName)
            cbCNo.SelectedValue = ac.CNo
        End If


    End Sub

    Private Sub SetNewOrder_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        'save form size & position
        Dim myFormDimension = Main.dtWindowsPos.Select("Name='" + Me.Name + "'")
        ' Saves size and location under the form name for the load handler; a new row takes Name,
        ' Height, Width, X and Y in that order.
        If myFormDimension.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            myFormDimension(0).Item("Height") = Me.Size.Height
            myFormDimension(0).Item("Width") = Me.Size.Width
            myFormDimension(0).Item("X") = Me.Location.X
            myFormDimension(0).Item("Y") = Me.Location.Y
        End If
    End Sub

End Class
