''' <summary>
''' Builds a new production order as a tree of positions, with a bill of materials and a planned
''' start time, and then saves it. Each added position gets its rows from OrderManagement, which are
''' imported into the shared dataset dsOrder; the tree, parts list and start time are then rebuilt
''' from that dataset. Deleting a position changes dsOrder first and then redraws the tree from it.
''' Saving takes the next order number from Main's configuration, advances the number in memory and
''' in the config file, writes the order and resets the form through initData.
''' </summary>
Public Class SetNewProdOrder
    Dim dsOrder As dsNewOrder
    Dim myOrderManagement As New OrderManagement
    Dim PosStartTimes As DataTable
    Dim TreeViewPos As Integer

    Private Sub SetNewProdOrder_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim drWindowDim() As DataRow
        ' Restores the size and position saved for this form's name by the FormClosed handler;
        ' with no saved row the designer defaults remain.
        drWindowDim = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If drWindowDim.Count > 0 Then
            Me.Height = drWindowDim(0).Item("Height")
            Me.Width = drWindowDim(0).Item("Width")
            Me.Location = New Point(drWindowDim(0).Item("X"), drWindowDim(0).Item("Y"))
        End If

        dtPlanedStart.CustomFormat = Main.DateTimeFormat

        txtONo.DataBindings.Clear()
        ' DataSourceUpdateMode.Never makes the box display-only: text typed here never flows back
        ' into the order-number configuration.
        txtONo.DataBindings.Add("Text", Main.bsConfigONo, "NextONo", False, DataSourceUpdateMode.Never)

        myOrderManagement.InitOrderManagement()
        Dim imlTreeViewImages As ImageList = myOrderManagement.GetPicturelistPNo
        ' The same list feeds the tree and the parts list, where images are looked up by the PNo
        ' string as key.
        imlTreeViewImages.ImageSize = New Size(32, 32)
        tvOrder.ImageList = imlTreeViewImages
        lvBillOfMaterials.SmallImageList = imlTreeViewImages

        initData()
    End Sub

    Private Sub initData()
        dsOrder = New dsNewOrder
        ' Start times are fetched once per new order and reused by each getPossibleStarttime call
        ' in addPosition.
        PosStartTimes = myOrderManagement.calcStartTimes
        dtPlanedStart.Text = Now
        tvOrder.Nodes.Clear()
        lvBillOfMaterials.Items.Clear()
        bttCreateActiveOrder.Enabled = False
        bttCreateOrder.Enabled = False
        bttDelPos.Enabled = False
    End Sub

    Private Sub bttAddPosition_Click(sender As System.Object, e As System.EventArgs) Handles bttAddPosition.Click
        addPosition(False)
        getBillOfMaterials()
    End Sub

    Private Sub getBillOfMaterials()
        ' The whole list is rebuilt from every StepParameter row collected so far, so it always
        ' reflects all positions in dsOrder.
        Dim dtBillOfMaterials As DataTable = myOrderManagement.GetBillOfMaterialsForDS(dsOrder.Tables("StepParameter"))
        lvBillOfMaterials.Items.Clear()
        For Each drPart As DataRow In dtBillOfMaterials.Rows
            Dim li As New ListViewItem
            li.Text = drPart("Description")
            li.SubItems.Add(drPart("Quantity"))
            li.ImageKey = drPart("PNo").ToString
            lvBillOfMaterials.Items.Add(li)
        Next
    End Sub


    Private Sub addPosition(ByVal DrawOnMousePos As Boolean)
        Dim dtPNos As DataTable = myOrderManagement.GetPNosForWPType
        Dim frmNewProdPos As New NewProdPos(dtPNos)
        If DrawOnMousePos Then
            frmNewProdPos.StartPosition = FormStartPosition.Manual
            Dim MousePosition As Point = Cursor.Position
            ' Shifting 100 pixels up and left places the dialog around the pointer instead of
            ' below-right of it.
            MousePosition.X -= 100
            MousePosition.Y -= 100
            frmNewProdPos.Location = MousePosition
        Else
            frmNewProdPos.StartPosition = FormStartPosition.WindowsDefaultLocation
        End If
        frmNewProdPos.ShowDialog()
        ' A position is added only if both part number and quantity are positive; otherwise
        ' dsOrder and the tree stay unchanged.
        If frmNewProdPos.PNo > 0 And frmNewProdPos.Quantity > 0 Then
            ' A new top-level position is numbered one above the current count of root nodes, so
            ' with two roots it gets 3.
            Dim MainOPos As Integer = tvOrder.Nodes.Count + 1
            Dim GetOrder As DataSet = myOrderManagement.GetTablesForPNo(frmNewProdPos.PNo, 0, MainOPos, frmNewProdPos.Quantity, Nothing, 0)
            genTreeView(GetOrder, dtPNos)
            ' ImportRow copies the fetched rows into dsOrder, which collects every position of the
            ' order.
            For Each dr As DataRow In GetOrder.Tables("StepParameter").Rows
                dsOrder.Tables("StepParameter").ImportRow(dr)
            Next
            For Each dr As DataRow In GetOrder.Tables("Step").Rows
                dsOrder.Tables("Step").ImportRow(dr)
            Next
            For Each dr As DataRow In GetOrder.Tables("OrderPos").Rows
                dsOrder.Tables("OrderPos").ImportRow(dr)
            Next

            ' The picker is moved to the first start time getPossibleStarttime allows from its
            ' current value; the times in dsOrder are then recalculated from that start.
            dtPlanedStart.Text = myOrderManagement.getPossibleStarttime(CDate(dtPlanedStart.Text), CDate(dtPlanedStart.Text), PosStartTimes).ToString
            dsOrder = myOrderManagement.CalculateTimes(dsOrder, CDate(dtPlanedStart.Text))

            bttCreateActiveOrder.Enabled = True
            bttCreateOrder.Enabled = True
            bttDelPos.Enabled = True
        End If
    End Sub

    Private Sub genTreeView(ByVal dsGetOrder As DataSet, ByVal dtPNos As DataTable)
        ' Root nodes are positions whose MainOPos is 0; each node's Name is its OPos, which the
        ' second loop uses to find children.
        Dim drTopPositionRows() As DataRow = dsGetOrder.Tables("OrderPos").Select("MainOPos=0", "OPos ASC")
        For DRCT As Integer = 0 To drTopPositionRows.Length - 1
            Dim drPosition As DataRow = drTopPositionRows(DRCT)
            ' The part's display text requires that every PNo in the order has a row in dtPNos;
            ' otherwise drPNo(0) fails.
            Dim drPNo() As DataRow = dtPNos.Select("PNo = " & drPosition("PNo"))
            Dim drText As String = "OPos: " & drPosition("OPos") & " | Part: " & drPNo(0).Item("DisplayMember")
            Dim drName As String = drPosition("OPos").ToString
            tvOrder.Nodes.Add(drName, drText, drPosition("PNo").ToString, drPosition("PNo").ToString)
        Next
        For Each tvn As TreeNode In tvOrder.Nodes
            Dim drPositionRows() As DataRow = dsGetOrder.Tables("OrderPos").Select("MainOPos=" & tvn.Name.ToString, "OPos ASC")
            For DRCT As Integer = 0 To drPositionRows.Length - 1
                Dim drPosition As DataRow = drPositionRows(DRCT)
                Dim drPNo() As DataRow = dtPNos.Select("PNo = " & drPosition("PNo"))
                Dim tmpOPos As Object = drPosition("MainOPos") * 100
                ' Subtraction binds tighter than &, so a child with OPos 203 under MainOPos 2 is
                ' shown as OPos 3 (203 - 200).
                Dim drText As String = "OPos: " & drPosition("OPos") - tmpOPos & " | Part: " & drPNo(0).Item("DisplayMember")
                Dim drName As String = drPosition("OPos").ToString
                tvn.Nodes.Add(drName, drText, drPosition("PNo").ToString, drPosition("PNo").ToString)
            Next
        Next


    End Sub

    Private Sub bttCreateActiveOrder_Click(sender As System.Object, e As System.EventArgs) Handles bttCreateActiveOrder.Click
        Dim currentONo As Integer = Main.dtConfigONo.Rows(0).Item("NextONo")
        ' The number in use is captured before advancing. With NextONo 1000 and Step 1 it becomes
        ' 1001; if NextONo + Step is not below maxONo, or NextONo is below minONo, it resets to
        ' minONo.
        If Main.dtConfigONo.Rows(0).Item("NextONo") + Main.dtConfigONo.Rows(0).Item("Step") < Main.dtConfigONo.Rows(0).Item("maxONo") And Main.dtConfigONo.Rows(0).Item("NextONo") >= Main.dtConfigONo.Rows(0).Item("minONo") Then
            Main.dtConfigONo.Rows(0).Item("NextONo") += Main.dtConfigONo.Rows(0).Item("Step")
        Else
            Main.dtConfigONo.Rows(0).Item("NextONo") = Main.dtConfigONo.Rows(0).Item("minONo")
        End If
        Dim ds As New DataSet
        ds.Clear()
        ds.ReadXml("Configuration\Config.xml")
        ' Column lookup by name is case-insensitive, so "nextONo" matches "NextONo". The file gets
        ' the number the next order takes.
        ds.Tables("ConfigONo").Rows(0).Item("nextONo") = Main.dtConfigONo.Rows(0).Item("NextONo")
        ds.WriteXml("Configuration\Config.xml")

        ' The two create buttons differ only in the True or False flag passed to WriteOrders;
        ' initData then clears the form for a fresh order.
        myOrderManagement.WriteOrders(dsOrder, True, currentONo, CDate(dtPlanedStart.Text), CDate(dtPlanedStart.Text), 0)
        Main.bDBChanges = True
        initData()
    End Sub

    Private Sub bttCreateOrder_Click(sender As System.Object, e As System.EventArgs) Handles bttCreateOrder.Click
        Dim currentONo As Integer = Main.dtConfigONo.Rows(0).Item("NextONo")
        If Main.dtConfigONo.Rows(0).Item("NextONo") + Main.dtConfigONo.Rows(0).Item("Step") < Main.dtConfigONo.Rows(0).Item("maxONo") And Main.dtConfigONo.Rows(0).Item("NextONo") >= Main.dtConfigONo.Rows(0).Item("minONo") Then
            Main.dtConfigONo.Rows(0).Item("NextONo") += Main.dtConfigONo.Rows(0).Item("Step")
        Else
            Main.dtConfigONo.Rows(0).Item("NextONo") = Main.dtConfigONo.Rows(0).Item("minONo")
        End If
        Dim ds As New DataSet
        ds.Clear()
        ds.ReadXml("Configuration\Config.xml")
        ' Same numbering and config-file update as in the handler above; the file gets the number
        ' the next order takes.
        ds.Tables("ConfigONo").Rows(0).Item("nextONo") = Main.dtConfigONo.Rows(0).Item("NextONo")
        ds.WriteXml("Configuration\Config.xml")

        myOrderManagement.WriteOrders(dsOrder, False, currentONo, CDate(dtPlanedStart.Text), CDate(dtPlanedStart.Text), 0)
        Main.bDBChanges = True
        initData()
    End Sub

    Private Sub bttDelPos_Click(sender As System.Object, e As System.EventArgs) Handles bttDelPos.Click
        ' Clears every position, not only the selected one; the parts list and buttons are reset
        ' here because DelAll does not touch them.
        DelAll()
        lvBillOfMaterials.Items.Clear()
        bttCreateActiveOrder.Enabled = False
        bttCreateOrder.Enabled = False
        bttDelPos.Enabled = False
    End Sub

    Private Sub DelAll()
        dsOrder = New dsNewOrder
        tvOrder.Nodes.Clear()
    End Sub

    Private Sub tvOrder_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tvOrder.MouseDown
        Dim tvnTreeViewNode As TreeNode = tvOrder.GetNodeAt(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Try
                tvOrder.SelectedNode = tvnTreeViewNode
                ' Only root nodes can be deleted. Clicking empty space leaves SelectedNode as
                ' Nothing, so the Parent check throws and the catch disables Delete.
                If tvOrder.SelectedNode.Parent Is Nothing Then
                    ' The node Name holds the OPos text, converted here to the integer later
                    ' passed to delPos.
                    TreeViewPos = tvOrder.SelectedNode.Name.ToString
                    DeleteToolStripMenuItem.Enabled = True
                Else
                    DeleteToolStripMenuItem.Enabled = False
                End If
            Catch ex As Exception
                DeleteToolStripMenuItem.Enabled = False
            End Try
        End If
    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddToolStripMenuItem.Click
        addPosition(True)
        getBillOfMaterials()
    End Sub

    Private Sub delPos(ByVal Position As Integer)
        ' delPositions takes an array, so the single position is wrapped in a one-element array.
        Dim darDelPositions(0) As Integer
        darDelPositions(0) = Position
        myOrderManagement.delPositions(dsOrder, darDelPositions)
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        delPos(TreeViewPos)
        ' The tree is rebuilt from the whole of dsOrder after deletion rather than removing one
        ' node.
        tvOrder.Nodes.Clear()
        Dim dtPNos As DataTable = myOrderManagement.GetPNosForWPType
        genTreeView(dsOrder, dtPNos)
        getBillOfMaterials()
        ' With no root left there is nothing to save or delete, so the three action buttons are
        ' disabled.
        If tvOrder.Nodes.Count = 0 Then
            bttCreateActiveOrder.Enabled = False
            bttCreateOrder.Enabled = False
            bttDelPos.Enabled = False
        End If
    End Sub

    Private Sub dtPlanedStart_ValueChanged(sender As Object, e As System.EventArgs) Handles dtPlanedStart.ValueChanged
        ' Times are recalculated only while the order has positions.
        If tvOrder.Nodes.Count > 0 Then
            myOrderManagement.CalculateTimes(dsOrder, CDate(dtPlanedStart.Text))
        End If
    End Sub

    Private Sub SetNewProdOrder_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim drWindowDim() As DataRow
        drWindowDim = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If drWindowDim.Count = 0 Then
            ' The new row's values follow dtWindowsPos column order: Name, Height, Width, X, Y.
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            drWindowDim(0).Item("Height") = Me.Size.Height
            drWindowDim(0).Item("Width") = Me.Size.Width
            drWindowDim(0).Item("X") = Me.Location.X
            drWindowDim(0).Item("Y") = Me.Location.Y
        End If
    End Sub
End Class
