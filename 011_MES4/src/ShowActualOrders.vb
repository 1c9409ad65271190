''' <summary>
''' Shows the enabled orders as a three-level tree (orders, their main positions, and the pallet
''' children of those positions), built from in-memory query results, with background colours that
''' encode each row's State. A right-click records the order number and position in TreeViewONo and
''' TreeViewPos and sets xOrderSelected, and the menu handlers read those fields together with the
''' selected node's colour to decide what to do. The start, finish and reset handlers update
''' tblOrderPos, tblStep and tblOrder, then set Main.bDBChanges instead of redrawing. startLoadData
''' rebuilds the tree only when Main.bDbChangeActualOrder is set. The yellow and yellow-green
''' colours set in genTreeView are what the menu logic compares later, so the colour mapping and the
''' handler checks must change together.
''' </summary>
Public Class ShowActualOrders
    ''' <summary>
    ''' Order number and position of the node last right-clicked. TreeViewPos is 0 when an order
    ''' node itself was clicked. Both are filled from node names, which are strings converted
    ''' implicitly, so node keys must stay numeric.
    ''' </summary>
    Dim TreeViewONo, TreeViewPos As Integer
    ''' <summary>
    ''' True only when the right-clicked node is a top-level order. The details and work-plan views
    ''' then receive 1 as the position instead of TreeViewPos.
    ''' </summary>
    Dim xOrderSelected As Boolean = False
    ''' <summary>
    ''' Supplies the tree's image list in the Load handler after InitOrderManagement has been called
    ''' on it.
    ''' </summary>
    Private myOrderManagement As New OrderManagement

    ''' <summary>
    ''' Refresh entry point used from outside the form. The flag is cleared only after genTreeView
    ''' returns, so if the rebuild throws, the flag stays set and the next call tries again.
    ''' </summary>
    Public Sub startLoadData()
        If Main.bDbChangeActualOrder Then
            genTreeView()
            Main.bDbChangeActualOrder = False
        End If
        ' Passing 0 releases the window-update lock, including the one genTreeView takes on
        ' tvOrder, so painting resumes even when no rebuild happened.
        LockWindowUpdate(0)
    End Sub

    ''' <summary>
    ''' Colours rows of the given grid yellow when their sixth cell (index 5) reads PEND or BUSY.
    ''' Empty and other values keep the default colour. Cells(5).Value is converted with ToString
    ''' directly, so it must not be Nothing.
    ''' </summary>
    Public Sub Grid_color(ByVal sGrid As DataGridView)
        Dim i As Integer
        For i = 0 To sGrid.RowCount - 1
            Select Case sGrid.Rows(i).Cells(5).Value.ToString()
                Case ""
                Case "PEND"
                    sGrid.Rows(i).DefaultCellStyle.BackColor = Color.Yellow
                Case "BUSY"
                    sGrid.Rows(i).DefaultCellStyle.BackColor = Color.Yellow
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from three tables read in one go, and keeps the user's expansion
    ''' state across the rebuild. Order nodes are keyed by ONo, position nodes by OPos, and pallet
    ''' children by their own OPos. Right-click, delete and re-expansion all look nodes up by these
    ''' keys.
    ''' </summary>
    Sub genTreeView()
        Dim Node As TreeNode
        Dim col As New Collection
        Dim dbCmd As New DbCommand

        ' All three tables are fetched on one open connection and the connection is closed at
        ' once. Everything below works only on these in-memory DataTables.
        dbCmd.Open()
        ' Only enabled orders are loaded, sorted by planned start, and that sorting fixes the
        ' order of the top-level nodes. Positions and work-plan definitions are loaded for all
        ' orders and filtered per node later with DataTable.Select.
        Dim dtOrder As DataTable = dbCmd.SqlCommand("SELECT * FROM qrOrder  WHERE Enabled = True ORDER BY PlanedStart")
        Dim dtOrderPos As DataTable = dbCmd.SqlCommand("SELECT * FROM qrOrderPos")
        Dim dtWorkPlannDef As DataTable = dbCmd.SqlCommand("SELECT * FROM tblWorkPlanDef")
        dbCmd.Close()

        Dim drWorkPlannDef() As DataRow
        Dim drOrderPos() As DataRow

        'Save expanding status
        Dim ExpandedOrders As ArrayList = New ArrayList
        ' Expanded positions are stored as ONo/OPos pairs because OPos values repeat across orders
        ' and can only be found again under their parent order.
        Dim ExpandeddtOrderPos As DataTable = New DataTable
        ExpandeddtOrderPos.Columns.Add("ONo")
        ExpandeddtOrderPos.Columns.Add("OPos")
        ExpandedOrders.Clear()
        ' Expansion is captured before the nodes are cleared. Positions are recorded only under
        ' orders that are expanded, so a position left expanded inside a collapsed order comes
        ' back collapsed.
        If tvOrder.Nodes.Count > 0 Then
            For Each TreeNodeONo As TreeNode In tvOrder.Nodes
                If TreeNodeONo.IsExpanded Then
                    ExpandedOrders.Add(TreeNodeONo.Name.ToString())
                    For Each TreeNodeOPos As TreeNode In TreeNodeONo.Nodes
                        If TreeNodeOPos.IsExpanded() Then
                            ExpandeddtOrderPos.Rows.Add(TreeNodeONo.Name.ToString(), TreeNodeOPos.Name.ToString())
                        End If
                    Next
                End If
            Next
        End If

        ' Painting of the tree is suspended while nodes are removed and re-added. The lock is
        ' released at the end of this method.
        LockWindowUpdate(tvOrder.Handle.ToInt32)
        tvOrder.Nodes.Clear()

        Dim iPos As Integer
        For iPos = 0 To dtOrder.Rows.Count - 1 Step 1
            Dim sTextONo, sKey As String
            sTextONo = "ONo: " & dtOrder.Rows(iPos).Item("ONo") & " | Customer: " & dtOrder.Rows(iPos).Item("Company") & " | Planned Start: " & dtOrder.Rows(iPos).Item("PlanedStart") & " | Start: " & dtOrder.Rows(iPos).Item("Start")
            ' The order number as text becomes the node key. Position filters, re-expansion,
            ' right-click and delete all depend on it.
            sKey = dtOrder.Rows(iPos).Item("ONo").ToString
            Node = tvOrder.Nodes.Add(sKey, sTextONo)

            'State decides the color
            Select Case dtOrder.Rows(iPos).Item("State")
                ' Mapping: 0 gives no colour, 1 yellow, 10 yellow-green, 99 red, 100 blue
                ' (0,145,220); any other value leaves the default. The right-click menu enables
                ' actions by comparing against yellow and yellow-green, so changing these colours
                ' changes which actions are offered.
                Case 0
                    Node.BackColor = Nothing
                Case 1
                    Node.BackColor = Color.Yellow
                Case 10
                    Node.BackColor = Color.YellowGreen
                Case 99
                    Node.BackColor = Color.Red
                Case 100
                    Node.BackColor = Color.FromArgb(0, 145, 220)
            End Select
            ' Enabled decides the text colour. Every position and pallet node copies this
            ' ForeColor from its parent.
            If dtOrder.Rows(iPos).Item("Enabled") Then
                Node.ForeColor = Color.Black
            Else
                Node.ForeColor = Color.FromArgb(0, 145, 220)
            End If
        Next

        'Select all Positions that are Mainposition = 0
        For Each nodeTvONo As TreeNode In tvOrder.Nodes
            ' Top-level positions are those with MainOPos = 0. The filter embeds the node key as a
            ' number; for order 42 it reads "MainOPos = 0 AND ONo =42", and the rows come back
            ' sorted by OPos ascending.
            drOrderPos = dtOrderPos.Select("MainOPos = 0 AND ONo =" & nodeTvONo.Name.ToString, "OPos ASC")
            For iPos = 0 To drOrderPos.Length - 1
                ' Each position needs at least one matching work-plan definition, because the
                ' first match is read below without a check.
                drWorkPlannDef = dtWorkPlannDef.Select("WPNo= " & drOrderPos(iPos).Item("WPNo")) 'Find Workplandefinition
                Dim iPictureNo As Integer = drWorkPlannDef(0).Item("PictureNo")
                Dim iTag As Integer = drOrderPos(iPos).Item("OPos")
                dtOrderPos.Select("OPos =" & iTag.ToString)
                Dim sTextPos As String
                Dim sKeyPos As String
                Dim nodePos As TreeNode
                Dim subNodeText As String
                Dim mainText As String = ""
                ' Pictures
                Select Case drWorkPlannDef(0).Item("Type")
                    ' Work-plan type 5 marks a service: the order node gets the Service icon and
                    ' the position shows the work-plan description. Types 3 and 4 show the
                    ' work-plan description with the product icon, and any other type shows the
                    ' product description. The order node's icon is overwritten for each position,
                    ' so the last position's type decides it.
                    Case 5
                        nodeTvONo.ImageKey = "Service"
                        nodeTvONo.SelectedImageKey = "Service"
                        mainText = "Service"
                        subNodeText = drOrderPos(iPos).Item("WPNoDesc")
                    Case 4
                        nodeTvONo.ImageKey = "ProdOrder"
                        nodeTvONo.SelectedImageKey = "ProdOrder"
                        mainText = drOrderPos(iPos).Item("PNo").ToString
                        subNodeText = drOrderPos(iPos).Item("WPNoDesc")
                    Case 3
                        nodeTvONo.ImageKey = "ProdOrder"
                        nodeTvONo.SelectedImageKey = "ProdOrder"
                        mainText = drOrderPos(iPos).Item("PNo").ToString
                        subNodeText = drOrderPos(iPos).Item("WPNoDesc")
                    Case Else
                        nodeTvONo.ImageKey = "ProdOrder"
                        nodeTvONo.SelectedImageKey = "ProdOrder"
                        mainText = drOrderPos(iPos).Item("PNo").ToString
                        subNodeText = drOrderPos(iPos).Item("PNoDesc")
                End Select

                ' mainText, either "Service" or the product number, becomes the position's image
                ' key below, so it has to match a key in the ImageList prepared in the Load
                ' handler.
                sTextPos = "OPos: " & drOrderPos(iPos).Item("OPos") & " | Order: " & subNodeText & " | Start: " & drOrderPos(iPos).Item("Start") & " | State: " & drOrderPos(iPos).Item("StateShort") & " |  Next Rsc.: " & drOrderPos(iPos).Item("ResourceName")
                ' OPos as text is the position key. The pallet loop and the right-click handler
                ' read it back as the position number.
                sKeyPos = drOrderPos(iPos).Item("OPos")
                nodePos = nodeTvONo.Nodes.Add(sKeyPos, sTextPos, mainText, mainText)
                'State decides the color
                Select Case drOrderPos(iPos).Item("State")
                    Case 0
                        nodePos.BackColor = Nothing
                    Case 1
                        nodePos.BackColor = Color.Yellow
                    Case 10
                        nodePos.BackColor = Color.YellowGreen
                    Case 99
                        nodePos.BackColor = Color.Red
                    Case 100
                        nodePos.BackColor = Color.FromArgb(0, 145, 220)
                End Select
                'Error
                If drOrderPos(iPos).Item("Error") Then
                    ' The Error flag overrides any state colour with red. The right-click menu
                    ' then treats the position under its rule for other colours.
                    nodePos.BackColor = Color.Red
                End If

                ' Positions inherit the order's text colour, so disabled orders show their whole
                ' subtree in the same colour.
                nodePos.ForeColor = nodePos.Parent.ForeColor
            Next
        Next

        'find Palette children
        For Each nodeTvONo As TreeNode In tvOrder.Nodes
            For Each subnodeTvOPos As TreeNode In nodeTvONo.Nodes 'go thru every position
                'select the Position (MainOPos = Palette)
                drOrderPos = dtOrderPos.Select("MainOPos = " & subnodeTvOPos.Name.ToString & " AND ONo =" & nodeTvONo.Name.ToString, "OPos ASC")
                If drOrderPos.Length > 0 Then
                    For iPos = 0 To drOrderPos.Length - 1
                        Dim iPictureNo As Integer = dtWorkPlannDef.Select("WPNo= " & drOrderPos(iPos).Item("WPNo"))(0).Item("PictureNo")
                        Dim iTag As Integer = drOrderPos(iPos).Item("OPos")
                        dtOrderPos.Select("MainOPos =" & iTag.ToString)
                        Dim sTextPos As String
                        Dim sKeyPos As String
                        Dim nodePos As TreeNode
                        ' The shown pallet number is OPos minus MainOPos × 100. For example, OPos
                        ' 305 under MainOPos 3 displays 5, which is the running index when child
                        ' numbers are built as main position × 100 plus an index.
                        sTextPos = "Pallette OPos.: " & (drOrderPos(iPos).Item("OPos") - (drOrderPos(iPos).Item("MainOPos") * 100)) & " | Order: " & drOrderPos(iPos).Item("PNoDesc") & " | Start: " & drOrderPos(iPos).Item("Start") & " | End: " & drOrderPos(iPos).Item("End") & " | State: " & drOrderPos(iPos).Item("StateShort") & " | Resource: " & drOrderPos(iPos).Item("ResourceName")
                        sKeyPos = drOrderPos(iPos).Item("OPos")
                        ' Pallet children always use the product number as their image key, with
                        ' no service case.
                        nodePos = subnodeTvOPos.Nodes.Add(sKeyPos, sTextPos, drOrderPos(iPos).Item("PNo").ToString, drOrderPos(iPos).Item("PNo").ToString)
                        'State decides the color
                        Select Case drOrderPos(iPos).Item("State")
                            Case 0
                                nodePos.BackColor = Nothing
                            Case 1
                                nodePos.BackColor = Color.Yellow
                            Case 10
                                nodePos.BackColor = Color.YellowGreen
                            Case 99
                                nodePos.BackColor = Color.Red
                            Case 100
                                nodePos.BackColor = Color.FromArgb(0, 145, 220)
                        End Select

                        nodePos.ForeColor = nodePos.Parent.ForeColor
                    Next
                End If

            Next
        Next

        'Re-expand Orders
        For iPos = 0 To ExpandedOrders.Count - 1 Step 1
            ' An order that no longer exists makes the key lookup return Nothing, so Expand
            ' throws. The exception is swallowed so the remaining orders still get expanded.
            Try
                tvOrder.Nodes.Item(ExpandedOrders(iPos)).expand()
            Catch ex As Exception
            End Try
        Next

        'Re-expand OrderPos
        For iPos = 0 To ExpandeddtOrderPos.Rows.Count - 1 Step 1
            Try
                ' Positions are found by first looking up the order key and then the position key
                ' inside it. A missing node at either level is skipped the same way.
                tvOrder.Nodes.Item(ExpandeddtOrderPos.Rows(iPos).Item("ONo")).Nodes.Item(ExpandeddtOrderPos.Rows(iPos).Item("OPos")).expand()
            Catch ex As Exception
            End Try
        Next

        ' Releases the painting lock taken before the rebuild, so the new tree is drawn once.
        LockWindowUpdate(0)
    End Sub

    ''' <summary>
    ''' Only right clicks act. The node under the cursor becomes the selection, its depth (order,
    ''' position or pallet child) decides which items are visible and which numbers are stored, and
    ''' its background colour combined with the user's rights decides which items are enabled.
    ''' </summary>
    Private Sub tvOrder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvOrder.MouseDown
        Dim DoubleClicked As TreeNode
        ' GetNodeAt returns Nothing over empty space. SelectedNode.Parent then throws and the
        ' catch below silently skips the menu, leaving the stored numbers unchanged.
        DoubleClicked = tvOrder.GetNodeAt(e.X, e.Y)
        If e.Button = MouseButtons.Right Then
            Try
                tvOrder.SelectedNode = DoubleClicked
                ' Order node: TreeViewPos becomes 0 and all step and reset items are hidden, since
                ' those actions work on a single position.
                If tvOrder.SelectedNode.Parent Is Nothing Then
                    xOrderSelected = True
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))
                    TreeViewONo = tvOrder.SelectedNode.Name.ToString
                    TreeViewPos = 0
                    Dim dbCmd As New DbCommand
                    dbCmd.Open()
                    Dim dtOrderPos As DataTable = dbCmd.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    dbCmd.Close()
                    StartStepToolStripMenuItem.Visible = False
                    ResetOrderToolStripMenuItem.Visible = False
                    FinishStepToolStripMenuItem.Visible = False
                    FinishStepWithErrorToolStripMenuItem.Visible = False
                    ToolStripSeparator1.Visible = False
                    ResetPositionToolStripMenuItem.Visible = False
                ElseIf tvOrder.SelectedNode.Parent.Parent Is Nothing Then
                    xOrderSelected = False
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))
                    TreeViewONo = tvOrder.SelectedNode.Parent.Name.ToString
                    TreeViewPos = tvOrder.SelectedNode.Name.ToString
                    Dim dbCmd As New DbCommand
                    dbCmd.Open()
                    Dim dtOrderPos As DataTable = dbCmd.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    dbCmd.Close()
                    StartStepToolStripMenuItem.Visible = True
                    ResetOrderToolStripMenuItem.Visible = True
                    ResetPositionToolStripMenuItem.Visible = True
                    FinishStepToolStripMenuItem.Visible = True
                    FinishStepWithErrorToolStripMenuItem.Visible = True
                    ToolStripSeparator1.Visible = True
                Else
                    xOrderSelected = False
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))
                    TreeViewONo = tvOrder.SelectedNode.Parent.Parent.Name.ToString
                    TreeViewPos = tvOrder.SelectedNode.Name.ToString
                    Dim dbCmd As New DbCommand
                    dbCmd.Open()
                    Dim dtOrderPos As DataTable = dbCmd.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    dbCmd.Close()
                    StartStepToolStripMenuItem.Visible = True
                    ResetOrderToolStripMenuItem.Visible = True
                    FinishStepToolStripMenuItem.Visible = True
                    FinishStepWithErrorToolStripMenuItem.Visible = True
                    ToolStripSeparator1.Visible = True
                    ResetPositionToolStripMenuItem.Visible = True
                End If
                ' With at least Schreiben rights, yellow-green (State 10) enables finish, finish
                ' with error and both resets, but not start. Yellow (State 1) enables start and
                ' position reset only.
                If tvOrder.SelectedNode.BackColor = Color.YellowGreen And Main.ActualUserRights >= UserRights.Schreiben Then
                    ResetOrderToolStripMenuItem.Enabled = True
                    FinishStepToolStripMenuItem.Enabled = True
                    FinishStepWithErrorToolStripMenuItem.Enabled = True
                    StartStepToolStripMenuItem.Enabled = False
                    ResetPositionToolStripMenuItem.Enabled = True
                ElseIf tvOrder.SelectedNode.BackColor = Color.Yellow And Main.ActualUserRights >= UserRights.Schreiben Then
                    ResetPositionToolStripMenuItem.Enabled = True
                    StartStepToolStripMenuItem.Enabled = True
                    ResetOrderToolStripMenuItem.Enabled = False
                    FinishStepToolStripMenuItem.Enabled = False
                    FinishStepWithErrorToolStripMenuItem.Enabled = False
                Else
                    ' With rights of at least 2, any other colour keeps Start available for
                    ' positions but hides it for orders.
                    If tvOrder.SelectedNode.Parent Is Nothing And Main.ActualUserRights >= UserRights.Schreiben Then
                        StartStepToolStripMenuItem.Enabled = False
                        StartStepToolStripMenuItem.Visible = False
                    ElseIf Not tvOrder.SelectedNode.Parent Is Nothing And Main.ActualUserRights >= UserRights.Schreiben Then
                        StartStepToolStripMenuItem.Visible = True
                        StartStepToolStripMenuItem.Enabled = True
                    Else
                        StartStepToolStripMenuItem.Enabled = False
                    End If
                    ' For every other colour (none, red or blue), the finish and both reset items
                    ' stay disabled whatever the rights.
                    ResetOrderToolStripMenuItem.Enabled = False
                    FinishStepToolStripMenuItem.Enabled = False
                    FinishStepWithErrorToolStripMenuItem.Enabled = False
                    ResetPositionToolStripMenuItem.Enabled = False
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, collapses the order's node and passes the order number to
    ''' Functions.deleteSpecOrder. This handler does not rebuild the tree itself.
    ''' </summary>
    Private Sub DeleteOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteOrderToolStripMenuItem.Click
        Dim typeOfMessage As DialogResult
        typeOfMessage = MessageBox.Show("Are you sure you want to delete the orders number " & TreeViewONo & " ?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If typeOfMessage = DialogResult.Cancel Then
            Exit Sub
        End If
        Select Case typeOfMessage
            Case DialogResult.OK
                tvOrder.Nodes(TreeViewONo.ToString).Collapse()
                Dim func As New Functions()
                func.deleteSpecOrder(TreeViewONo)
        End Select
    End Sub

    ''' <summary>
    ''' Disabling is allowed only while the order's State is still 0; the check and the update run
    ''' on the same connection. Whatever the outcome, this tree and the planned-orders view are
    ''' reloaded afterwards.
    ''' </summary>
    Private Sub DisableOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableOrderToolStripMenuItem.Click
        Dim dbCmd As New DbCommand
        dbCmd.Open()
        ' Only disable Order if not started yet
        Dim DtStartAlreadyDone As DataTable = dbCmd.SqlCommand("SELECT * FROM tblOrder WHERE ONo=" & TreeViewONo & " AND State = 0 ")
        If DtStartAlreadyDone.Rows.Count > 0 Then
            dbCmd.SqlCommand("UPDATE tblOrder SET Enabled = FALSE WHERE ONo=" & TreeViewONo)
            dbCmd.Close()
        Else
            dbCmd.Close()
            MessageBox.Show("This Order is allready started and can't be disabled", "Message", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' genTreeView is called directly, not through startLoadData, so the rebuild happens
        ' regardless of Main.bDbChangeActualOrder.
        genTreeView()
        ShowPlanedOrders.startLoadData()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dbCmd As New DbCommand
        dbCmd.Open()
        dbCmd.SqlCommand("DELETE FROM tblBufferPos WHERE Type = 2")
        dbCmd.Close()
        Main.bDBChanges = True
    End Sub

    ''' <summary>
    ''' Asks only when the tree has at least one order. It passes TreeViewONo, which is 0 if nothing
    ''' was right-clicked yet, together with True to Functions.deleteAllOrders.
    ''' </summary>
    Private Sub bttDeleteAllOrders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDeleteAllOrders.Click
        If tvOrder.Nodes.Count > 0 Then
            Dim typeOfMessage As DialogResult
            typeOfMessage = MessageBox.Show("Are you sure you want to delete the all Orders?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If typeOfMessage = DialogResult.Cancel Then
                Exit Sub
            End If
            Select Case typeOfMessage
                Case DialogResult.OK
                    tvOrder.CollapseAll()
                    Dim func As New Functions()
                    func.deleteAllOrders(TreeViewONo, True)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Disables every order still at State 0 in one statement, the same rule the single-order
    ''' action applies. Orders that have started keep their Enabled flag.
    ''' </summary>
    Private Sub bttDisableAllOrders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDisableAllOrders.Click
        Dim dbCmd As New DbCommand
        dbCmd.Open()
        dbCmd.SqlCommand("UPDATE tblOrder SET Enabled = FALSE WHERE State = 0 ")
        dbCmd.Close()
        genTreeView()
        ShowPlanedOrders.startLoadData()
    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'This is Temp to Force Jobs
        Dim dbCmd As New DbCommand
        dbCmd.Open()
        Dim sSql As String
        sSql = "SELECT tblStep.* FROM tblStep INNER JOIN tblOrderPos ON (tblOrderPos.WPNo = tblStep.WPNo) AND (tblStep.OPos = tblOrderPos.OPos) AND (tblStep.ONo = tblOrderPos.ONo) WHERE (((tblStep.FirstStep)=True)) AND  tblStep.ONo = " & TreeViewONo & " AND tblStep.OPos = " & TreeViewPos
        Dim dtStep As DataTable = dbCmd.SqlCommand(sSql)

        dbCmd.SqlCommand("UPDATE tblOrderPos SET State = 0, StepNo = " & dtStep.Rows(0).Item("StepNo") & ", ResourceID = " & dtStep.Rows(0).Item("ResourceID") & ", OpNo = " & dtStep.Rows(0).Item("OpNo") & " WHERE ONo = " & TreeViewONo & " AND OPos = " & TreeViewPos)

        dbCmd.Close()
        ' End Temp
    End Sub

    ''' <summary>
    ''' Opens the details form as an MDI child. For an order node it passes 1 as the position;
    ''' otherwise it passes the stored OPos. If creating or showing the form throws, it retries 50
    ''' ms apart for up to 21 attempts (i = 0 to 20).
    ''' </summary>
    Private Sub ShowDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDetailsToolStripMenuItem.Click
        Dim i As Integer = 0
        Dim fh1 As ShowOrderDetails
        For i = 0 To 20
            Try
                If xOrderSelected Then
                    fh1 = New ShowOrderDetails(TreeViewONo, 1)
                Else
                    fh1 = New ShowOrderDetails(TreeViewONo, TreeViewPos)
                End If
                fh1.TopLevel = False
                fh1.MdiParent = Main
                fh1.BringToFront()
                fh1.Show()
                Main.MenuIconRefresh()
                Exit For
            Catch ex As Exception
                System.Threading.Thread.Sleep(50)
                If i = 20 Then
                    If MessageBox.Show("Can't read data from TreeView", "Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) = DialogResult.Retry Then
                        ' Retry sets i to 1 and Next then makes it 2, so each retry grants 19
                        ' further attempts (i = 2 to 20) before the question appears again.
                        i = 1
                    End If
                End If
            End Try
        Next
        ' Cleared after use. The next right-click sets it again from the node depth.
        xOrderSelected = False
    End Sub

    ''' <summary>
    ''' User rights set the starting state of the bulk buttons and the step menu items. MouseDown
    ''' re-evaluates the step items for each clicked node.
    ''' </summary>
    Private Sub ShowActualOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Disable function cause user has no rights
        Select Case Main.ActualUserRights
            ' No access disables the bulk delete and disable actions as well as the step actions.
            ' Read-only access keeps the bulk actions enabled but disables the step actions.
            Case UserRights.Kein_Zugriff ' no rights
                DisableComponents()
                StartStepToolStripMenuItem.Enabled = False
                ResetOrderToolStripMenuItem.Enabled = False
                FinishStepToolStripMenuItem.Enabled = False
                FinishStepWithErrorToolStripMenuItem.Enabled = False
            Case UserRights.Lesen ' restricted rights
                EnableComponents()
                StartStepToolStripMenuItem.Enabled = False
                ResetOrderToolStripMenuItem.Enabled = False
                FinishStepToolStripMenuItem.Enabled = False
                FinishStepWithErrorToolStripMenuItem.Enabled = False
            Case UserRights.Schreiben ' Operator
                EnableComponents()
                FinishStepToolStripMenuItem.Enabled = True
                ResetOrderToolStripMenuItem.Enabled = True
                FinishStepWithErrorToolStripMenuItem.Enabled = True
            Case UserRights.Admin ' Administrator
                EnableComponents()
                ResetOrderToolStripMenuItem.Enabled = True
                FinishStepToolStripMenuItem.Enabled = True
                FinishStepWithErrorToolStripMenuItem.Enabled = True
        End Select

        'Load Windows Position
        Dim drResult() As DataRow = Main.dtWindowsPos.Select("Name='" & Name & "'")
        If drResult.Count > 0 Then
            Me.Height = drResult(0).Item("Height")
            Me.Width = drResult(0).Item("Width")
            Me.Location = New Point(drResult(0).Item("X"), drResult(0).Item("Y"))
        End If

        ' Show product pictures in treeview
        myOrderManagement.InitOrderManagement()
        Dim MyImageList As ImageList = myOrderManagement.GetPicturelistPNo

        ' Add Service Pictures into imagelist
        Dim img As Image = Image.FromFile("Pictures/Default/Orders.png")
        MyImageList.Images.Add("ProdOrder", img)
        img = Image.FromFile("Pictures/Default/Service.png")
        MyImageList.Images.Add("Service", img)

        ' Every node image in the tree is drawn at 24 × 24 pixels.
        MyImageList.ImageSize = New Size(24, 24)
        tvOrder.ImageList = MyImageList
    End Sub

    ''' <summary>
    ''' Turns off the bulk delete and disable buttons and the per-order delete and disable items;
    ''' EnableComponents turns the same four on.
    ''' </summary>
    Private Sub DisableComponents()
        bttDeleteAllOrders.Enabled = False
        bttDisableAllOrders.Enabled = False
        DeleteOrderToolStripMenuItem.Enabled = False
        DisableOrderToolStripMenuItem.Enabled = False
    End Sub
    Private Sub EnableComponents()
        bttDeleteAllOrders.Enabled = True
        bttDisableAllOrders.Enabled = True
        DeleteOrderToolStripMenuItem.Enabled = True
        DisableOrderToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Acts only when the selected node is yellow-green (State 10). The position's current step
    ''' decides the result: if it is marked FirstStep, State returns to 0, otherwise to 1. StepNo,
    ''' ResourceID and OpNo are left unchanged.
    ''' </summary>
    Private Sub ResetOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ResetOrderToolStripMenuItem.Click
        Try
            Dim iONo As Integer = TreeViewONo
            ' The position comes from the selected node's key. For an order node, whose key is the
            ' order number, this would be the order number rather than a position.
            Dim iOPos As Integer = tvOrder.SelectedNode.Name.ToString
            If tvOrder.SelectedNode.BackColor = Color.YellowGreen Then
                ' Reset position
                Dim typeOfMessage As DialogResult
                typeOfMessage = MessageBox.Show("Are you sure that you want to reset the actual step of order " & TreeViewONo & " position " & iOPos & " ?", "Reset?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                If typeOfMessage = DialogResult.Cancel Then
                    Exit Sub
                End If
                Select Case typeOfMessage
                    Case DialogResult.OK
                        Dim dbCmd As New DbCommand
                        dbCmd.Open()
                        ' The join on ONo, OPos and StepNo finds the step currently assigned to
                        ' the position. If none matches, indexing (0) throws and the outer catch
                        ' ends the handler silently.
                        Dim bFirstStep As Boolean = CBool(dbCmd.SqlCommand("SELECT tblStep.FirstStep FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.StepNo = tblStep.StepNo) WHERE tblOrderPos.ONo=" & iONo & " AND tblOrderPos.OPos=" & iOPos)(0).Item("FirstStep"))
                        If bFirstStep Then
                            dbCmd.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.State = 0 WHERE tblOrderPos.ONo=" & iONo & " AND tblOrderPos.OPos=" & iOPos)
                        Else
                            dbCmd.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.State = 1 WHERE tblOrderPos.ONo=" & iONo & " AND tblOrderPos.OPos=" & iOPos)
                        End If
                        dbCmd.Close()
                        ' Sets the shared change flag instead of rebuilding this tree directly.
                        Main.bDBChanges = True
                    Case DialogResult.Cancel
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Offered for yellow-green (State 10) positions only; it calls FinishStep with ErrorState 0.
    ''' </summary>
    Private Sub FinishStepToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles FinishStepToolStripMenuItem.Click
        Try
            Dim iONo As Integer
            Dim iPos As Integer
            iONo = TreeViewONo
            iPos = tvOrder.SelectedNode.Name.ToString
            If tvOrder.SelectedNode.BackColor = Color.YellowGreen Then
                Dim typeOfMessage As DialogResult
                typeOfMessage = MessageBox.Show("Are you sure that you want to finish the actual step of order " & TreeViewONo & " position " & iPos & " ?", "Finish?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                If typeOfMessage = DialogResult.Cancel Then
                    Exit Sub
                End If
                Select Case typeOfMessage
                    Case DialogResult.OK
                        FinishStep(0, iONo, iPos)
                        Main.bDBChanges = True
                    Case DialogResult.Cancel
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With ErrorState 0, stamps the current step's end time and moves the position to NextStepNo
    ''' (State 1), or ends it with State 100 when NextStepNo is 0. With any other ErrorState it
    ''' jumps to ErrorStepNo, or ends with State 99 when that is 0. Both paths log a tblPartsReport
    ''' row. The order is then completed and archived once none of its positions is below State 90.
    ''' </summary>
    Private Sub FinishStep(ByVal ErrorState As Integer, ByVal iONo As Integer, ByVal iOPos As Integer)
        Dim iResource As Integer
        Dim dbCmd As New DbCommand
        Dim sSql As String
        dbCmd.Open()
        ' The resource is read before any update, because the updates below change StepNo and
        ' ResourceID. The report row therefore names the resource of the step being finished.
        iResource = dbCmd.SqlCommand("SELECT tblStep.ResourceID FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.WPNo = tblStep.WPNo) AND (tblOrderPos.StepNo = tblStep.StepNo) WHERE ((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ");")(0).Item("ResourceID")
        If ErrorState = 0 Then
            ' The [tblOrderPos]![StepNo] syntax ties the step to the position's current StepNo.
            ' dtStep is read before the position moves on, so NextStepNo refers to the step being
            ' finished.
            sSql = "SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.StepNo)=[tblOrderPos]![StepNo]) AND ((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & "));"
            Dim dtStep As DataTable = dbCmd.SqlCommand(sSql)
            ' The current step gets its end time while StepNo still points to it. After the
            ' advance below, the same join would match the next step instead.
            dbCmd.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[End] = Now() WHERE (((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & "));")
            If dtStep.Rows.Count <> 0 Then

                ' For example, finishing step 20 with NextStepNo 30 moves the position to step 30
                ' with that step's ResourceID and OpNo at State 1. With NextStepNo 0 it becomes
                ' State 100 with StepNo, ResourceID and OpNo set to 0 and End set to now.
                If dtStep.Rows(0).Item("NextStepNo") = 0 Then
                    dbCmd.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = 0, tblOrderPos.End = NOW(), tblOrderPos.State = 100, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0 WHERE ((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ") ;")
                Else
                    ' The subquery reads NextStepNo of the position's current step inside the same
                    ' update, which picks the tblStep row whose values are copied.
                    dbCmd.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ") AND ((tblStep.StepNo)=(SELECT NextStepNo FROM tblStep WHERE ONo= " & iONo & " AND OPos =  " & iOPos & " AND StepNo = tblOrderPos.StepNo)));")
                    ' Special Handling reject parts
                    Dim dt1110 As DataTable = dbCmd.SqlCommand("SELECT tblStepParameter.Parameter FROM tblOrderPos INNER JOIN tblStepParameter ON (tblOrderPos.OPos = tblStepParameter.OPos) AND (tblOrderPos.ONo = tblStepParameter.ONo) AND (tblOrderPos.StepNo = tblStepParameter.StepNo) WHERE (((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ") AND ((tblOrderPos.OpNo)=1110) AND ((tblStepParameter.ParameterNo)=1));")
                    If dt1110.Rows.Count > 0 Then
                        If dt1110.Rows(0).Item("Parameter") = 0 Then
                            dbCmd.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ") AND ((tblStep.StepNo)=(SELECT NextStepNo FROM tblStep WHERE ONo= " & iONo & " AND OPos =  " & iOPos & " AND StepNo = tblOrderPos.StepNo)));")
                        End If
                    End If
                End If
            End If
            ' Logged after every normal finish. ErrorID 0 marks success, and PNo is written as 0.
            dbCmd.SqlCommand("INSERT INTO tblPartsReport ([ResourceID], [TimeStamp], [PNo], [ErrorID]) VALUES (" & iResource & ", NOW(), 0, 0)")
        Else ' Error handling
            ' The current step must exist here, because Rows(0) is read without a count check.
            Dim dtStep As DataTable = dbCmd.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.StepNo)=[tblOrderPos]![StepNo]) AND ((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & "));")
            ' Jump to Error StepNo
            If dtStep.Rows(0).Item("ErrorStepNo") = 0 Then
                ' No error step defined: the position ends with State 99 and its step, resource
                ' and operation are cleared.
                dbCmd.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = 0, tblOrderPos.State = 99, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0, tblOrderPos.End = NOW() WHERE ((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ") ;")
            Else
                ' For example, ErrorStepNo 50 moves the position to step 50 at State 1 with that
                ' step's resource and operation.
                dbCmd.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & ") AND ((tblStep.StepNo)=" & dtStep.Rows(0).Item("ErrorStepNo") & "));")
            End If
            ' ErrorID receives ErrorState, which is 1 when called from the menu.
            dbCmd.SqlCommand("INSERT INTO tblPartsReport ([ResourceID], [TimeStamp], [PNo], [ErrorID]) VALUES (" & iResource & ", NOW(), 0, " & ErrorState & ")")
        End If
        ' Check for finishing order
        Dim dtOrderPosNotFinished As DataTable = dbCmd.SqlCommand("Select * FROM tblOrderPos WHERE State < 90 AND ONo=" & iONo & ";")
        If dtOrderPosNotFinished.Rows.Count = 0 Then ' Finishing Order
            ' The order is stamped State 100 with an end time before its rows are copied, so the
            ' archived order row carries those values.
            dbCmd.SqlCommand("UPDATE tblOrder SET tblOrder.State = 100, tblOrder.End = NOW() WHERE tblOrder.ONo=" & iONo)

            Try
                ' Move all current tables into the finished Tables
                dbCmd.SqlCommand("Insert Into tblFinOrder (ONo) Select * FROM tblOrder WHERE ONo=" & iONo)
                dbCmd.SqlCommand("Insert Into tblFinOrderPos (ONo) Select * FROM tblOrderPos WHERE ONo=" & iONo)
                dbCmd.SqlCommand("Insert Into tblFinStep (ONo) Select * FROM tblStep WHERE ONo=" & iONo)
                dbCmd.SqlCommand("Insert Into tblFinStepParameter (ONo) Select * FROM tblStepParameter WHERE ONo=" & iONo)
                ' Delete current tables
                dbCmd.SqlCommand("DELETE FROM tblOrder WHERE ONo=" & iONo)
                dbCmd.SqlCommand("DELETE FROM tblOrderPos WHERE ONo=" & iONo)
                ' Step parameters are deleted before the steps they belong to.
                dbCmd.SqlCommand("DELETE FROM tblStepParameter WHERE ONo=" & iONo)
                dbCmd.SqlCommand("DELETE FROM tblStep WHERE ONo=" & iONo)
            Catch ex As Exception
                MsgBox("Error on Finish Order" & vbNewLine & ex.Message)

            End Try
        End If
        dbCmd.Close()
    End Sub

    ''' <summary>
    ''' Same checks as the normal finish, but calls FinishStep with ErrorState 1. That value selects
    ''' the error-step path and is logged as the ErrorID.
    ''' </summary>
    Private Sub FinishStepWithErrorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles FinishStepWithErrorToolStripMenuItem.Click
        Try
            Dim iONo As Integer
            Dim iPos As Integer
            iONo = TreeViewONo
            iPos = tvOrder.SelectedNode.Name.ToString
            If tvOrder.SelectedNode.BackColor = Color.YellowGreen Then
                Dim typeOfMessage As DialogResult
                typeOfMessage = MessageBox.Show("Are you sure that you want to finish the actual step of order " & TreeViewONo & " position " & iPos & " with an error ?", "Finish?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                If typeOfMessage = DialogResult.Cancel Then
                    Exit Sub
                End If
                Select Case typeOfMessage
                    Case DialogResult.OK
                        FinishStep(1, iONo, iPos)
                        Main.bDBChanges = True
                    Case DialogResult.Cancel
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the work-plan diagram as an MDI child. As in the details view, an order node passes 1
    ''' as the position and a position node passes its stored OPos.
    ''' </summary>
    Private Sub ShowWorkPlanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowWorkPlanToolStripMenuItem.Click
        If xOrderSelected Then
            Dim fh1 As New ShowWpDiagram(TreeViewONo, 1)
            fh1.TopLevel = False
            fh1.MdiParent = Main
            fh1.BringToFront()
            fh1.Show()
            Main.MenuIconRefresh()
        Else
            Dim fh1 As New ShowWpDiagram(TreeViewONo, TreeViewPos)
            fh1.TopLevel = False
            fh1.MdiParent = Main
            fh1.BringToFront()
            fh1.Show()
            Main.MenuIconRefresh()
        End If

    End Sub

    ''' <summary>
    ''' Runs for any colour except yellow-green, so a step already at State 10 is not started twice.
    ''' The menu offers it for yellow positions and, with rights, for other-coloured positions too.
    ''' </summary>
    Private Sub StartStepToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles StartStepToolStripMenuItem.Click
        Try
            Dim iONo As Integer
            Dim iPos As Integer
            iONo = TreeViewONo
            iPos = tvOrder.SelectedNode.Name.ToString
            If tvOrder.SelectedNode.BackColor <> Color.YellowGreen Then
                Dim typeOfMessage As DialogResult
                typeOfMessage = MessageBox.Show("Are you sure that you want to start the actual step of order " & TreeViewONo & " position " & iPos & " ?", "Start?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                If typeOfMessage = DialogResult.Cancel Then
                    Exit Sub
                End If
                Select Case typeOfMessage
                    Case DialogResult.OK
                        StartStep(iONo, iPos)
                        Main.bDBChanges = True
                    Case DialogResult.Cancel
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the position to State 10, stamps the current step's start, moves the order from State 0
    ''' to 1 with a start time, and starts the parent pallet position if it has no start time yet.
    ''' Errors are shown to the user, and Finally always closes the connection.
    ''' </summary>
    Private Sub StartStep(ByVal iONo As Integer, ByVal iOPos As Integer)
        Dim dbCmd As New DbCommand
        Try
            dbCmd.Open()
            ' IIf reads the State from before the update. A position at State 0 gets NOW() as its
            ' start; one at State 1 resuming a later step keeps its earlier Start.
            dbCmd.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.State = 10, tblOrderPos.Start = IIf([tblOrderPos]![State]=0,NOW(), tblOrderPos.Start) WHERE tblOrderPos.ONo=" & iONo & " AND tblOrderPos.OPos=" & iOPos & ";")
            ' The step start is stamped through the join on StepNo, so it lands on the step
            ' currently assigned to the position.
            dbCmd.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[Start] = Now() WHERE (((tblOrderPos.ONo)=" & iONo & ") AND ((tblOrderPos.OPos)=" & iOPos & "));")

            Dim dtOrderInfo As DataTable = dbCmd.SqlCommand("SELECT State FROM tblOrder WHERE ONo = " & iONo.ToString)
            ' The self-join returns the row whose OPos equals this position's MainOPos. For a
            ' top-level position MainOPos is 0, so nothing matches unless a position 0 exists.
            Dim dtOrderPos As DataTable = dbCmd.SqlCommand("SELECT tblOrderPos_1.* FROM tblOrderPos INNER JOIN tblOrderPos AS tblOrderPos_1 ON (tblOrderPos.ONo = tblOrderPos_1.ONo) AND (tblOrderPos.MainOPos = tblOrderPos_1.OPos) WHERE (((tblOrderPos.OPos)=" & iOPos & ") AND ((tblOrderPos.ONo)=" & iONo & "));")
            If dtOrderInfo.Rows.Count > 0 Then
                If dtOrderInfo.Rows(0).Item("State") = 0 Then
                    dbCmd.SqlCommand("UPDATE tblOrder SET tblOrder.State = 1, tblOrder.Start = NOW() WHERE tblOrder.ONo= " & iONo.ToString)
                End If
            End If
            ' Set Palette automatically to 1 --> running
            If dtOrderPos.Rows.Count > 0 Then
                ' DBNull converts to an empty string, so an empty Start means the parent has never
                ' started. The parent is then set to State 1 with the current time.
                If dtOrderPos.Rows(0).Item("Start").ToString = "" Then
                    dbCmd.SqlCommand("UPDATE tblOrderPos SET State = 1, Start = NOW() WHERE ONo= " & iONo & " AND OPos = " & dtOrderPos.Rows(0).Item("OPos"))
                End If
            End If
        Catch ex As Exception
            MsgBox("Error: Message Task started" & vbNewLine & ex.Message)
        Finally
            dbCmd.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Works on yellow or yellow-green nodes. It returns the position to State 0 at the step marked
    ''' FirstStep and copies that step's StepNo, ResourceID and OpNo. Start and end times already
    ''' written to tblStep are not touched.
    ''' </summary>
    Private Sub ResetPositionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ResetPositionToolStripMenuItem.Click
        Try
            Dim iONo As Integer = TreeViewONo
            Dim iOPos As Integer = tvOrder.SelectedNode.Name.ToString
            If tvOrder.SelectedNode.BackColor = Color.YellowGreen Or tvOrder.SelectedNode.BackColor = Color.Yellow Then
                ' Reset position
                Dim typeOfMessage As DialogResult
                typeOfMessage = MessageBox.Show("Are you sure that you want to reset the actual position of the order " & TreeViewONo & " position " & iOPos & " ?", "Reset?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                If typeOfMessage = DialogResult.Cancel Then
                    Exit Sub
                End If
                Select Case typeOfMessage
                    Case DialogResult.OK
                        Dim dbCmd As New DbCommand
                        dbCmd.Open()
                        ' There must be a FirstStep row for this position. Otherwise reading the
                        ' first row throws and the outer catch ends the handler silently.
                        Dim dtStep As DataTable = dbCmd.SqlCommand("SELECT tblStep.StepNo, tblStep.ResourceID, tblStep.OpNo FROM tblStep WHERE (((tblStep.ONo)= " & iONo & ") AND ((tblStep.OPos)= " & iOPos & ") AND ((tblStep.FirstStep)=True));")
                        dbCmd.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.State = 0, tblOrderPos.StepNo = " & dtStep(0).Item("StepNo") & ", tblOrderPos.ResourceID = " & dtStep(0).Item("ResourceID") & ", tblOrderPos.OpNo = " & dtStep(0).Item("OpNo") & " WHERE tblOrderPos.ONo=" & iONo & " AND tblOrderPos.OPos=" & iOPos)
                        dbCmd.Close()
                        Main.bDBChanges = True
                    Case DialogResult.Cancel
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the size and location back to Main.dtWindowsPos, adding a row keyed by Name on the
    ''' first close. The Rows.Add arguments must follow the table's column order: Name, Height,
    ''' Width, X, Y.
    ''' </summary>
    Private Sub ShowActualOrders_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Save Windows Position
        Dim drResult() As DataRow = Main.dtWindowsPos.Select("Name='" & Name & "'")
        If drResult.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            drResult(0).Item("Height") = Me.Size.Height
            drResult(0).Item("Width") = Me.Size.Width
            drResult(0).Item("X") = Me.Location.X
            drResult(0).Item("Y") = Me.Location.Y
        End If
    End Sub
End Class
