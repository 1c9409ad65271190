''' <summary>
''' Shows one production order as a tree of its positions, together with the details, steps and step
''' parameters of the selected position, all read from the database by order number. The form's load
''' and each auto-refresh tick call loadData, which fills the order, position, step, parameter, box,
''' carrier and pallet tables and rebuilds the tree. They then walk the tree to reselect the
''' position held in getOPos. Selecting a node fills the text boxes and the step grid from the
''' cached tables, and moving the step grid's selection filters the parameter grid. The box text
''' written on selection later enables and feeds the Details menu, which opens the box's own detail
''' form.
''' </summary>
Public Class ShowOrderDetails

    ''' <summary>
    ''' Order number, fixed for the form's lifetime; every query and the key of the tree's root node
    ''' use it.
    ''' </summary>
    Private getONo As Integer
    ''' <summary>
    ''' Position to preselect. It starts as the constructor's value and is replaced by the selected
    ''' node's key before each auto-refresh reload.
    ''' </summary>
    Private getOPos As Integer

    ''' <summary>
    ''' Filled by loadData from either the active order tables or the finished ones. The selection
    ''' handlers read only from these cached tables and never query again.
    ''' </summary>
    Private dtOrder As DataTable
    Private dtPosition As DataTable
    Private dtStep As DataTable
    Private dtParameter As DataTable
    Private dtBoxPos As DataTable
    Private dtPalletPos As DataTable
    Private dtCarrierPos As DataTable
    ''' <summary>
    ''' Kept across selections so the step grid stays bound to the same source; only its filter
    ''' changes with the selected position.
    ''' </summary>
    Private bsStep As New BindingSource
    Private bsParameter As New BindingSource

    ''' <summary>
    ''' Only stores the two keys; nothing is read until Load, so the table fields stay empty until
    ''' the form is shown.
    ''' </summary>
    Sub New(ByVal ONo As Integer, ByVal OPos As Integer)

        ' Dieser Aufruf ist für den designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        getONo = ONo
        getOPos = OPos
        ' Mono's TextBox shows its own menu on a right click whatever ContextMenuStrip it has; only the
        ' classic ContextMenu takes its place, so there it offers the box's Details.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            txtPallet.ContextMenu = New ContextMenu({New MenuItem(DetailsToolStripMenuItem.Text, AddressOf DetailsToolStripMenuItem_Click)})
        End If
    End Sub

    Private Sub ShowOrderDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window title shows the order number only; the position is shown through the tree's
        ' selection.
        Me.Text = "Order: " & getONo

        ' loadData has to run before the search below, because it rebuilds the tree that the
        ' search walks.
        loadData()

        ' Node keys are strings, so comparing them with the integer fields relies on implicit
        ' conversion. Within the matching order root, the direct positions are checked first and
        ' then their children, expanding the ancestors so the selected node is visible.
        For Each a As TreeNode In tvPos.Nodes
            If a.Name = getONo Then
                For Each w As TreeNode In a.Nodes
                    If w.Name = getOPos Then
                        a.Expand()
                        tvPos.SelectedNode = w
                        Exit For
                    Else
                        For Each b As TreeNode In w.Nodes
                            If b.Name = getOPos Then
                                a.Expand()
                                w.Expand()
                                tvPos.SelectedNode = b
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Turned on only after the first load and selection, so the first tick refreshes an
        ' already filled form. If the box was unchecked, this fires CheckedChanged, which starts
        ' the timer.
        chkAutoRefresh.Checked = True
    End Sub

    Private Sub loadData()

        ' One connection serves every query below. It is closed before any control is filled, so
        ' the tree building works only on the in-memory tables.
        Dim dbCmd As New DbCommand

        dbCmd.Open()

        ' The customer's first and last name are joined into one Name column, which the order text
        ' boxes show directly.
        dtOrder = dbCmd.SqlCommand("SELECT tblOrder.ONo, tblOrder.PlanedStart, tblOrder.PlanedEnd, tblOrder.Start, tblOrder.End, tblOrder.CNo, tblOrder.State, tblOrder.Enabled, tblOrder.Release, tblCustomer.[FirstName] + ' ' +  tblCustomer.[LastName] AS Name, tblCustomer.Company" & _
               " FROM tblOrder INNER JOIN tblCustomer ON tblOrder.CNo = tblCustomer.CNo" & _
               " WHERE tblOrder.ONo =" & getONo)
        ' An order number not found among active orders is treated as finished. The order,
        ' position, step and parameter tables are then read again from their tblFin counterparts,
        ' while box, carrier and pallet rows come from the same tables in both cases.
        If dtOrder.Rows.Count > 0 Then
            'Order -> In Work
            dtPosition = dbCmd.SqlCommand("SELECT tblStates.Short AS StateShort, tblOperation.Description AS OpNoDesc, tblResource.ResourceName, tblParts.Description AS PNoDesc, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.PlanedStart, tblOrderPos.PlanedEnd, tblOrderPos.Start, tblOrderPos.End, tblOrderPos.WPNo, tblOrderPos.StepNo, tblOrderPos.MainOPos, tblOrderPos.State, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.WONo, tblOrderPos.PNo, tblOrderPos.subOrderBlocked, tblParts.Picture" & _
                                " FROM (tblResource INNER JOIN (tblOperation INNER JOIN (tblOrderPos INNER JOIN tblStates ON tblOrderPos.State = tblStates.State) ON tblOperation.OpNo = tblOrderPos.OpNo) ON tblResource.ResourceID = tblOrderPos.ResourceID) INNER JOIN tblParts ON tblOrderPos.PNo = tblParts.PNo" & _
                                " WHERE (((tblOrderPos.ONo)=" & getONo & "));")
            ' Steps come sorted by StepNo, which gives the row order of the step grid once it is
            ' filtered by position.
            dtStep = dbCmd.SqlCommand("SELECT tblStep.WPNo, tblStep.StepNo, tblStep.ONo, tblStep.OPos, tblStep.Description, tblStep.OpNo, tblOperation.Short AS Operation, tblStep.ResourceID, tblStep.NextStepNo, tblStep.FirstStep, tblStep.ErrorStepNo, tblStep.PlanedStart, tblStep.PlanedEnd, tblStep.Start, tblStep.End, tblStep.TransportTime" & _
                                " FROM tblStep INNER JOIN tblOperation ON tblStep.OpNo = tblOperation.OpNo" & _
                                " WHERE (((tblStep.ONo)=" & getONo & "))" & _
                                " ORDER BY tblStep.StepNo;")
            ' Parameters join back to their step on order, position and step number. They join to
            ' the operation's parameter list through the step's OpNo, which supplies the
            ' description shown in the parameter grid.
            dtParameter = dbCmd.SqlCommand("SELECT tblStepParameter.WPNo, tblStepParameter.StepNo, tblStepParameter.ONo, tblStepParameter.OPos, tblStepParameter.ParameterNo, tblOperationParameter.Description, tblStepParameter.Parameter" & _
                                           " FROM (tblStepParameter INNER JOIN tblStep ON (tblStepParameter.StepNo = tblStep.StepNo) AND (tblStepParameter.OPos = tblStep.OPos) AND (tblStepParameter.ONo = tblStep.ONo)) INNER JOIN tblOperationParameter ON (tblStepParameter.ParameterNo = tblOperationParameter.ParameterNo) AND (tblStep.OpNo = tblOperationParameter.OpNo)" & _
                                           " WHERE (((tblStepParameter.ONo)=" & getONo & "))" & _
                                           " ORDER BY tblStepParameter.ParameterNo;")
        Else
            'Order -> finished
            dtOrder = dbCmd.SqlCommand("SELECT tblFinOrder.ONo, tblFinOrder.PlanedStart, tblFinOrder.PlanedEnd, tblFinOrder.Start, tblFinOrder.End, tblFinOrder.CNo, tblFinOrder.State, tblFinOrder.Enabled, tblFinOrder.Release, tblCustomer.[FirstName] + ' ' +  tblCustomer.[LastName] AS Name, tblCustomer.Company" & _
                                       " FROM tblFinOrder INNER JOIN tblCustomer ON tblFinOrder.CNo = tblCustomer.CNo" & _
                                       " WHERE tblFinOrder.ONo =" & getONo)
            dtPosition = dbCmd.SqlCommand("SELECT tblStates.Short AS StateShort, tblOperation.Description AS OpNoDesc, tblResource.ResourceName, tblParts.Description AS PNoDesc, tblFinOrderPos.ONo, tblFinOrderPos.OPos, tblFinOrderPos.PlanedStart, tblFinOrderPos.PlanedEnd, tblFinOrderPos.Start, tblFinOrderPos.End, tblFinOrderPos.WPNo, tblFinOrderPos.StepNo, tblFinOrderPos.MainOPos, tblFinOrderPos.State, tblFinOrderPos.ResourceID, tblFinOrderPos.OpNo, tblFinOrderPos.WONo, tblFinOrderPos.PNo, tblFinOrderPos.subOrderBlocked, tblParts.Picture" & _
                                          " FROM (tblResource INNER JOIN (tblOperation INNER JOIN (tblFinOrderPos INNER JOIN tblStates ON tblFinOrderPos.State = tblStates.State) ON tblOperation.OpNo = tblFinOrderPos.OpNo) ON tblResource.ResourceID = tblFinOrderPos.ResourceID) INNER JOIN tblParts ON tblFinOrderPos.PNo = tblParts.PNo" & _
                                          " WHERE (((tblFinOrderPos.ONo)=" & getONo & "));")
            dtStep = dbCmd.SqlCommand("SELECT tblFinStep.WPNo, tblFinStep.StepNo, tblFinStep.ONo, tblFinStep.OPos, tblFinStep.Description, tblFinStep.OpNo, tblOperation.Short AS Operation, tblFinStep.ResourceID, tblFinStep.NextStepNo, tblFinStep.FirstStep, tblFinStep.ErrorStepNo, tblFinStep.PlanedStart, tblFinStep.PlanedEnd, tblFinStep.Start, tblFinStep.End, tblFinStep.TransportTime" & _
                                      " FROM tblFinStep INNER JOIN tblOperation ON tblFinStep.OpNo = tblOperation.OpNo" & _
                                      " WHERE (((tblFinStep.ONo)=" & getONo & "))" & _
                                      " ORDER BY tblFinStep.StepNo;")
            dtParameter = dbCmd.SqlCommand("SELECT tblFinStepParameter.WPNo, tblFinStepParameter.StepNo, tblFinStepParameter.ONo, tblFinStepParameter.OPos, tblFinStepParameter.ParameterNo, tblOperationParameter.Description, tblFinStepParameter.Parameter" & _
                                           " FROM (tblFinStepParameter INNER JOIN tblFinStep ON (tblFinStepParameter.StepNo = tblFinStep.StepNo) AND (tblFinStepParameter.OPos = tblFinStep.OPos) AND (tblFinStepParameter.ONo = tblFinStep.ONo)) INNER JOIN tblOperationParameter ON (tblFinStepParameter.ParameterNo = tblOperationParameter.ParameterNo) AND (tblFinStep.OpNo = tblOperationParameter.OpNo)" & _
                                           " WHERE (((tblFinStepParameter.ONo)=" & getONo & "))" & _
                                           " ORDER BY tblFinStepParameter.ParameterNo;")
        End If

        ' These three lists are read for the whole order and filtered per position in
        ' tvPos_AfterSelect.
        dtBoxPos = dbCmd.SqlCommand("SELECT tblBoxPos.* FROM tblBoxPos WHERE (((tblBoxPos.ONo)=" & getONo & "));")
        dtCarrierPos = dbCmd.SqlCommand("SELECT tblCarrier.* FROM tblCarrier WHERE (((tblCarrier.ONo)=" & getONo & "));")
        dtPalletPos = dbCmd.SqlCommand("SELECT tblPallet.* FROM tblPallet WHERE (((tblPallet.ONo)=" & getONo & "));")

        dbCmd.Close()

        Try
            ' Throws when neither query found the order; the final Catch then skips the whole
            ' rebuild and leaves the tree as it was.
            txtCNo.Text = dtOrder(0)("CNo").ToString
            txtONo.Text = dtOrder(0)("ONo").ToString
            txtCompany.Text = dtOrder(0)("Company").ToString
            TxtCustomerName.Text = dtOrder(0)("Name").ToString

            txtPlanedStart.Text = dtOrder(0)("PlanedStart").ToString
            txtPlanedEnd.Text = dtOrder(0)("PlanedEnd").ToString
            txtStart.Text = dtOrder(0)("Start").ToString
            txtEnd.Text = dtOrder(0)("End").ToString

            Dim col As Collection = New Collection()
            Dim i As Integer = 0

            Dim stringTrans As String

            Dim arrayTviewCheckonodes As ArrayList = New ArrayList()

            ' Holds ONo and OPos pairs of expanded position nodes, so each one can be found again
            ' under its order after the rebuild.
            Dim dtTrans As DataTable = New DataTable()
            dtTrans.Columns.Add("ONo")
            dtTrans.Columns.Add("OPos")

            arrayTviewCheckonodes.Clear()

            'tree collapsen check wich one is expandet
            If tvPos.Nodes.Count > 0 Then
                ' Before the tree is cleared, the keys of expanded order nodes and of expanded
                ' positions under them are saved, so the refresh can reopen them afterwards.
                ' Positions are only checked under orders that are themselves expanded.
                For Each nodeTrans As TreeNode In tvPos.Nodes
                    If nodeTrans.IsExpanded = True Then
                        arrayTviewCheckonodes.Add(nodeTrans.Name.ToString)
                        For Each childTrans As TreeNode In nodeTrans.Nodes
                            If childTrans.IsExpanded = True Then
                                dtTrans.Rows.Add(nodeTrans.Name.ToString, childTrans.Name.ToString)
                            End If
                        Next
                    End If
                Next
            End If
            'tree collapsen end



            'die treeviews werden disabled (da nach löschen eins hoch gerutscht wurden und neu ausgewählt wurden, aber nicht neu geladen)
            LockWindowUpdate(tvPos.Handle.ToInt32)

            ' Clearing also drops the selection; the callers reselect afterwards by walking the
            ' tree with getOPos.
            tvPos.Nodes.Clear()

            'Order -> In Work/finished
            Dim ParentNode As TreeNode
            ' dtOrder is filtered by one order number, so this normally adds a single root. It is
            ' keyed by ONo so that Nodes.Item and the position queries below can find it.
            For iOrder = 0 To dtOrder.Rows.Count - 1
                'Insert Parent Nodes
                Dim stringOrder As String = "ONo: " & dtOrder.Rows(iOrder)("ONo") & " | Customer: " & dtOrder.Rows(iOrder)("Company")
                Dim stringOrderNumber As String = dtOrder.Rows(iOrder)("ONo").ToString
                ParentNode = tvPos.Nodes.Add(stringOrderNumber, stringOrder, 5, 5)

                'SwitchState instead of ifelse
                Select Case dtOrder.Rows(iOrder)("State")
                    Case Is = 0
                        ParentNode.BackColor = New Color
                    Case Is = 1 'IDLE
                        ParentNode.BackColor = Color.Yellow   'Gelb
                    Case Is = 10  'Busy
                        ParentNode.BackColor = Color.YellowGreen   'Gruen
                    Case Is = 99   'Error
                        ParentNode.BackColor = Color.Red  'Rot
                    Case Is = 100   'Finished
                        ParentNode.BackColor = Color.FromArgb(0, 145, 220) 'Blau
                    Case Else
                        'nothing here
                End Select

                'Color Font of Order
                If dtOrder.Rows(iOrder)("Enabled") Then
                    ParentNode.ForeColor = Color.Black
                Else
                    ParentNode.ForeColor = Color.FromArgb(0, 145, 220)
                End If
            Next

            'check, if no Operation is like the pos
            Dim ChildNode As TreeNode
            'Insert first level Pallete Positions
            For Each OrderNode As TreeNode In tvPos.Nodes
                Dim drTrans() As DataRow

                ' Top-level positions are those with MainOPos 0. They are added in ascending OPos
                ' order and keyed by OPos, so the selection handler can use the key directly as a
                ' filter value.
                drTrans = dtPosition.Select("MainOPos = 0" & " AND ONo =" & OrderNode.Name.ToString, "OPos ASC")

                For iPos = 0 To drTrans.Length - 1
                    i = 0
                    Dim iOPos As Integer = drTrans(iPos)("OPos")

                    Try
                        dtPosition.Select("OPos =" & iOPos.ToString)
                        Dim stringOperation As String = "ONo: " & OrderNode.Name.ToString & " | OPos: " & drTrans(iPos)("OPos") & " | Order: " & drTrans(iPos)("PNoDesc")
                        Dim stringOPos As String = drTrans(iPos)("OPos")
                        ' i is 0 here, so every position node uses the first image of the tree's
                        ' image list.
                        ChildNode = OrderNode.Nodes.Add(stringOPos, stringOperation, i, i)

                        'SwitchState instead of ifelse
                        Select Case drTrans(iPos)("State")
                            Case Is = 0
                                ChildNode.BackColor = New Color
                            Case Is = 1 'IDLE
                                ChildNode.BackColor = Color.Yellow   'Gelb
                            Case Is = 10  'Busy
                                ChildNode.BackColor = Color.YellowGreen   'Gruen
                            Case Is = 99   'Error
                                ChildNode.BackColor = Color.Red  'Rot
                            Case Is = 100   'Finished
                                ChildNode.BackColor = Color.FromArgb(0, 145, 220)
                            Case Else
                                'nothing here
                        End Select
                        ' Copies the order's text color, so the positions of a disabled order show
                        ' in the same blue text.
                        ChildNode.ForeColor = ChildNode.Parent.ForeColor

                    Catch ex As Exception

                    End Try

                Next
            Next

            'Insert second level Transporter Positions
            For Each OrderNode As TreeNode In tvPos.Nodes
                For Each PalleteNode As TreeNode In OrderNode.Nodes
                    Dim drTrans() As DataRow

                    ' Second-level positions name their first-level parent in MainOPos. Only these
                    ' two levels are built, so a position whose MainOPos points at a second-level
                    ' node gets no node.
                    drTrans = dtPosition.Select("MainOPos = " & PalleteNode.Name.ToString & " AND ONo =" & OrderNode.Name.ToString, "OPos ASC")

                    If drTrans.Length > 0 Then
                        For iPos = 0 To drTrans.Length - 1
                            Dim iOPos As Integer = drTrans(iPos)("OPos")
                            dtPosition.Select("MainOPos =" & iOPos.ToString)
                            ' The label shows the position relative to its parent: with MainOPos 3
                            ' and OPos 305, palleteMain is 300 and the label reads 5. The node key
                            ' stays the full OPos.
                            Dim palleteMain = drTrans(iPos)("MainOPos") * 100
                            Dim stringOperation As String = "ONo: " & OrderNode.Name.ToString & " | Pallette OPos.: " & drTrans(iPos)("OPos") - palleteMain & " | Order: " & drTrans(iPos)("PNoDesc")
                            Dim stringOPos As String = drTrans(iPos)("OPos")
                            ' i still holds 0, so these nodes share the first image as well.
                            ChildNode = PalleteNode.Nodes.Add(stringOPos, stringOperation, i, i)

                            'SwitchState
                            Select Case drTrans(iPos)("State")
                                Case Is = 0
                                    ChildNode.BackColor = New Color
                                Case Is = 1 'IDLE
                                    ChildNode.BackColor = Color.Yellow   'Gelb
                                Case Is = 10  'Busy
                                    ChildNode.BackColor = Color.YellowGreen   'Gruen
                                Case Is = 99   'Error
                                    ChildNode.BackColor = Color.Red  'Rot
                                Case Is = 100   'Finished
                                    ChildNode.BackColor = Color.FromArgb(0, 145, 220) 'Blau
                                Case Else
                                    'nothing here
                            End Select
                            ChildNode.ForeColor = ChildNode.Parent.ForeColor
                        Next
                    End If
                Next
            Next

            'Expand old expandet Nodes
            For i = 0 To arrayTviewCheckonodes.Count - 1
                Try
                    ' Nodes.Item returns nothing for a saved order key that is no longer in the
                    ' tree; the empty Catch skips that entry.
                    tvPos.Nodes.Item(arrayTviewCheckonodes(i)).expand()
                Catch ex As System.Exception
                End Try
            Next


            'Expand old expandet Child Nodes
            For i = 0 To dtTrans.Rows.Count - 1
                Try
                    ' A saved position is looked up by its OPos key under its saved order key.
                    ' Positions that left the order are skipped the same way.
                    tvPos.Nodes.Item(dtTrans.Rows(i)("ONo")).Nodes(dtTrans.Rows(i)("OPos")).expand()
                Catch ex As System.Exception
                End Try
            Next

            'die treeviews werden enabled
            LockWindowUpdate(0)

        Catch ex As System.Exception
            ' Releases the window-update lock even when building failed, so the tree keeps
            ' repainting.
            LockWindowUpdate(0)
        End Try

    End Sub

    ''' <summary>
    ''' The selected node's key is used as an OPos in every lookup. When no position row matches, as
    ''' when an order root is selected, dRow(0) throws and the empty Catch leaves the fields as they
    ''' were.
    ''' </summary>
    Private Sub tvPos_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPos.AfterSelect
        'Load Data in txtBoxes and the grid
        Try
            If Not tvPos.Parent Is Nothing Then
                Dim dRow = dtPosition.Select("OPos = " & tvPos.SelectedNode.Name)

                txtPosDescription.Text = dRow(0)("PNoDesc")
                txtPosPNo.Text = dRow(0)("PNo")
                txtPosPlanedStart.Text = dRow(0)("PlanedStart").ToString
                txtPosPlanedEnd.Text = dRow(0)("PlanedEnd").ToString
                txtPosStart.Text = dRow(0)("Start").ToString
                txtPosEnd.Text = dRow(0)("End").ToString

                txtStep.Text = dRow(0)("StepNo")
                txtState.Text = dRow(0)("StateShort")

                txtWPNo.Text = dRow(0)("WPNo")

                ' Box, pallet and carrier show 0 when the position has no entry.
                ' txtPallet_MouseDown checks the exact text "0 / 0", and
                ' DetailsToolStripMenuItem_Click splits on " / ".
                Dim dRowBox = dtBoxPos.Select("OPos = " & tvPos.SelectedNode.Name)
                If dRowBox.Count > 0 Then
                    txtBoxTypeNo.Text = dRowBox(0)("BoxPNo") & " / " & dRowBox(0)("BoxId")
                Else
                    txtBoxTypeNo.Text = "0" & " / " & "0"
                End If
                Dim dRowPallet = dtPalletPos.Select("OPos = " & tvPos.SelectedNode.Name)
                If dRowPallet.Count > 0 Then
                    txtPallet.Text = dRowPallet(0)("PalletID")
                Else
                    txtPallet.Text = "0"
                End If
                Dim dRowCarrier = dtCarrierPos.Select("OPos = " & tvPos.SelectedNode.Name)
                If dRowCarrier.Count > 0 Then
                    txtCarrierId.Text = dRowCarrier(0)("CarrierID")
                Else
                    txtCarrierId.Text = "0"
                End If

                ' An empty Picture field falls back to the default image, loaded by a path
                ' relative to the working directory. The picture shown before is released with its file.
                Dim picBefore As Image = pbPart.Image
                ' The new image is assigned before the old one is disposed, so the picture box
                ' never holds a disposed image. If loading throws, the old image stays and the
                ' step grid below is not refreshed.
                If dRow(0)("Picture").ToString = "" Then
                    Dim picdefault As Image = Image.FromFile("Pictures/Default/empty.png")
                    pbPart.Image = picdefault

                Else
                    Dim picdefault As Image = Image.FromFile(dRow(0)("Picture"))
                    pbPart.Image = picdefault
                End If
                If picBefore IsNot Nothing Then picBefore.Dispose()

                ' Filtering the cached step table by OPos shows only this position's steps. The
                ' hidden key columns stay in the view because dgvSteps_SelectionChanged reads OPos
                ' and StepNo from it.
                bsStep.DataSource = dtStep
                bsStep.Filter = "OPos = " & tvPos.SelectedNode.Name
                dgvSteps.DataSource = bsStep
                dgvSteps.Columns("ONo").Visible = False
                dgvSteps.Columns("WPNo").Visible = False
                dgvSteps.Columns("OPos").Visible = False
                dgvSteps.Columns("TransportTime").Visible = False
                dgvSteps.Columns("StepNo").HeaderText = "Step"
                dgvSteps.Columns("NextStepNo").HeaderText = "Next Step"
                dgvSteps.Columns("ErrorStepNo").HeaderText = "Error Step"

                ' Cells(1) is the StepNo column, the second in the step query. Moving bsStep to
                ' the row of the position's current step makes the grid open on that step.
                For i = 0 To dgvSteps.Rows.Count - 1
                    If dgvSteps.Rows(i).Cells(1).Value.ToString() = dRow(0)("StepNo") Then
                        bsStep.Position = i
                        Exit For 'Terminate the searching after first row was found
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvSteps_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSteps.SelectionChanged
        ' Guards the moments when the grid is rebound or filtered to nothing and there is no
        ' current row to read.
        If dgvSteps.SelectedRows.Count = 0 Then
            Return
        End If

        ' The current item of bsStep is a row of dtStep, so its OPos and StepNo name the step
        ' whose parameters are shown. No order filter is needed, because dtParameter only holds
        ' this order.
        Dim iOPos As Integer = bsStep.Item(bsStep.Position)("OPos")
        Dim iStepNo As Integer = bsStep.Item(bsStep.Position)("StepNo")

        ' Rebinding the same cached table and only swapping the filter keeps the parameter grid in
        ' step with every change of step selection.
        bsParameter.DataSource = dtParameter
        bsParameter.Filter = "OPos =" & iOPos & " AND StepNo = " & iStepNo
        dgvParameter.DataSource = bsParameter
        dgvParameter.Columns("ONo").Visible = False
        dgvParameter.Columns("WPNo").Visible = False
        dgvParameter.Columns("OPos").Visible = False
        dgvParameter.Columns("StepNo").Visible = False
    End Sub

    Private Sub chkAutoRefresh_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoRefresh.CheckedChanged
        ' The timer only runs while the box is checked; unchecking it stops refreshes until it is
        ' checked again.
        If chkAutoRefresh.Checked Then
            tAutoRefresh.Enabled = True
        Else
            tAutoRefresh.Enabled = False
        End If
    End Sub

    Private Sub tAutoRefresh_Tick(sender As Object, e As EventArgs) Handles tAutoRefresh.Tick
        ' The timer is stopped during the reload and restarted at the end, so each interval counts
        ' from the end of the previous refresh.
        tAutoRefresh.Enabled = False

        ' The flag on Main can suspend refreshing while the timer keeps ticking.
        If Main.bAutoResfreshDetailes = True Then
            If Not tvPos.SelectedNode Is Nothing Then
                ' Remembers the current selection's key so the search below restores it on the
                ' rebuilt tree. If an order root was selected, this holds its ONo.
                getOPos = tvPos.SelectedNode.Name
            End If

            loadData()

            ' Same search as in Load, reselecting getOPos on the rebuilt tree and expanding its
            ' ancestors.
            For Each a As TreeNode In tvPos.Nodes
                If a.Name = getONo Then
                    For Each w As TreeNode In a.Nodes
                        If w.Name = getOPos Then
                            a.Expand()
                            tvPos.SelectedNode = w
                            Exit For
                        Else
                            For Each b As TreeNode In w.Nodes
                                If b.Name = getOPos Then
                                    a.Expand()
                                    w.Expand()
                                    tvPos.SelectedNode = b
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
        tAutoRefresh.Enabled = True
    End Sub

    Private Sub txtState_TextChanged(sender As Object, e As EventArgs) Handles txtState.TextChanged
        ' Colors the box by the short state code that tvPos_AfterSelect writes from tblStates.
        ' Codes not listed keep the previous color.
        Select Case txtState.Text
            Case Is = "RDY"
                txtState.BackColor = Color.FromArgb(0, 145, 220)
            Case Is = "ERR"
                txtState.BackColor = Color.Red
            Case Is = "IDLE"
                txtState.BackColor = SystemColors.Control
            Case Is = "PEND"
                txtState.BackColor = Color.Yellow
            Case Is = "BUSY"
                txtState.BackColor = Color.YellowGreen
            Case Is = "MOV"
                txtState.BackColor = Color.Yellow
            Case Else
                'no funktions necessary
        End Select
    End Sub

    Private Sub DetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetailsToolStripMenuItem.Click
        ' Splits the "BoxPNo / BoxId" text written on selection into its two parts. The menu is
        ' disabled for "0 / 0", so both parts exist whenever this runs from the menu.
        Dim actualUBox = Split(txtBoxTypeNo.Text, " / ")
        Dim snew As New ShowUtilitiDetails(actualUBox(0), actualUBox(1))
        ' The form is opened as a child inside Main's MDI area, not as a separate window.
        snew.TopLevel = False
        snew.MdiParent = Main
        snew.BringToFront()
        snew.Show()
    End Sub

    Private Sub txtPallet_MouseDown(sender As Object, e As MouseEventArgs) Handles txtPallet.MouseDown
        ' The enabled state is set on the press, before the menu opens, so it matches the box of
        ' the currently selected position.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If txtBoxTypeNo.Text = "0 / 0" Then
                DetailsToolStripMenuItem.Enabled = False
            Else
                DetailsToolStripMenuItem.Enabled = True
            End If
            ' Under Mono the classic menu's Details (see New) follows the strip's.
            If txtPallet.ContextMenu IsNot Nothing Then txtPallet.ContextMenu.MenuItems(0).Enabled = DetailsToolStripMenuItem.Enabled
        End If
    End Sub

End Class
