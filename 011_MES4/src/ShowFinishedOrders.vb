''' <summary>
''' Shows finished orders whose end time falls in the range picked in dtStart and dtEnd, as a tree
''' with one node per order, its top-level positions below it and their sub-positions below those.
''' Each node is coloured by state, error flag and whether the order is enabled. genTreeView
''' rebuilds the tree and keeps the current expansion. A right click stores the order number of the
''' clicked node's root in TreeViewONo, which the delete and details menu items then use. Selecting
''' a node draws real against planned durations in chOrderTime, and the window size and position are
''' saved on close and restored on load.
''' </summary>
Public Class ShowFinishedOrders
    ''' <summary>
    ''' Order number of the node that was right-clicked last, set in tvOrder_MouseDown; it stays 0
    ''' until the first right click.
    ''' </summary>
    Dim TreeViewONo As Integer
    Dim TreeViewPos As Integer
    Dim dtImageList As DataTable
    ''' <summary>
    ''' Must be initialised in the Load handler before GetPicturelistPNo supplies the tree's image
    ''' list.
    ''' </summary>
    Dim myOrderManagement As New OrderManagement()

    ''' <summary>
    ''' Färbt die Zeilen eines DataGrid entsprechend des ordner/Produktions-Zustands
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Grid_color(ByVal sGrid As DataGridView)
        For i As Integer = 0 To sGrid.RowCount - 1
            ' Cell index 5 is compared as text. An empty value skips the row, and any value other
            ' than PEND or BUSY leaves the row's existing back colour unchanged; both states get
            ' the same yellow.
            If sGrid.Rows(i).Cells(5).Value.ToString <> "" Then
                If sGrid.Rows(i).Cells(5).Value.ToString = "PEND" Then
                    sGrid.Rows(i).DefaultCellStyle.BackColor = Color.Yellow
                ElseIf sGrid.Rows(i).Cells(5).Value.ToString = "BUSY" Then
                    sGrid.Rows(i).DefaultCellStyle.BackColor = Color.Yellow
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads finished orders and positions for the picked date range and rebuilds tvOrder in three
    ''' levels. It records which nodes were expanded beforehand and expands them again afterwards,
    ''' so the user's view survives a reload or a delete.
    ''' </summary>
    Public Sub genTreeView()
        'Spalten lesen : Start
        Dim dtColumn As New Collection
        'Spalten lesen : End
        'Datenbankdaten lesen : Start
        Dim myDbCommand As New DbCommand
        Dim dtOrder As DataTable
        Dim dtOrderPos As DataTable
        Dim dtWorkPlanDef As DataTable
        Dim StartDate As Date
        Dim EndDate As Date
        Dim DateDiff As TimeSpan
        ' The pickers show Main.DateTimeFormat, which is set in the Load handler, and CDate parses
        ' that text back into a Date.
        StartDate = CDate(dtStart.Text)
        EndDate = CDate(dtEnd.Text)
        DateDiff = EndDate - StartDate
        ' Both ends are written as yyyy-MM-dd HH:mm:ss and placed between # signs, which mark date
        ' literals in this SQL dialect.
        Dim strdtStart As String = StartDate.ToString("yyyy-MM-dd HH:mm:ss")
        Dim strdtEnd As String = EndDate.ToString("yyyy-MM-dd HH:mm:ss")
        myDbCommand.Open()
        ' Both ends of the range are inclusive and the newest End comes first, which gives the
        ' order of the top-level nodes. The inner join drops any order with no matching customer
        ' row.
        dtOrder = myDbCommand.SqlCommand("SELECT tblFinOrder.ONo, tblFinOrder.PlanedStart, tblFinOrder.PlanedEnd, tblFinOrder.Start, tblFinOrder.End, tblFinOrder.CNo, tblFinOrder.State, tblFinOrder.Enabled, tblFinOrder.Release, tblCustomer.[FirstName] + ' ' +  tblCustomer.[LastName] AS Name, tblCustomer.Company FROM tblFinOrder INNER JOIN tblCustomer ON tblFinOrder.CNo = tblCustomer.CNo WHERE (((tblFinOrder.End)<=#" & strdtEnd & "#) AND ((tblFinOrder.End)>=#" & strdtStart & "#)) ORDER BY tblFinOrder.End DESC")
        ' Positions are filtered by their own End, not their order's End, so a position that ends
        ' outside the range is missing even if its order is shown. Every inner join also drops
        ' positions that have no matching state, operation, resource, part or work plan row.
        dtOrderPos = myDbCommand.SqlCommand("SELECT tblStates.Short AS StateShort, tblOperation.Description AS OpNoDesc, tblResource.ResourceName, tblParts.Description AS PNoDesc, tblFinOrderPos.ONo, tblFinOrderPos.OPos, tblFinOrderPos.PlanedStart, tblFinOrderPos.PlanedEnd, tblFinOrderPos.Start, tblFinOrderPos.End, tblFinOrderPos.WPNo, tblFinOrderPos.StepNo, tblFinOrderPos.MainOPos, tblFinOrderPos.State, tblFinOrderPos.ResourceID, tblFinOrderPos.OpNo, tblFinOrderPos.WONo, tblFinOrderPos.PNo, tblFinOrderPos.[Error] , tblFinOrderPos.subOrderBlocked, tblParts.Picture, tblWorkPlanDef.Short AS WPNoDesc FROM ((tblResource INNER JOIN (tblOperation INNER JOIN (tblFinOrderPos INNER JOIN tblStates ON tblFinOrderPos.State = tblStates.State) ON tblOperation.OpNo = tblFinOrderPos.OpNo) ON tblResource.ResourceID = tblFinOrderPos.ResourceID) INNER JOIN tblParts ON tblFinOrderPos.PNo = tblParts.PNo) INNER JOIN tblWorkPlanDef ON tblFinOrderPos.WPNo = tblWorkPlanDef.WPNo WHERE (((tblFinOrderPos.End)<=#" & strdtEnd & "#) AND ((tblFinOrderPos.End)>=#" & strdtStart & "#));")
        ' Holds all work plan definitions, used below to look up each position's Type by WPNo.
        dtWorkPlanDef = myDbCommand.SqlCommand("SELECT * FROM tblWorkPlanDef")
        myDbCommand.Close()
        'Datenbankdaten lesen : End

        Dim datArray As New ArrayList

        ' Stores (ONo, OPos) pairs for expanded second-level nodes, while datArray stores the keys
        ' of expanded order nodes. Node names are used as the keys in both.
        Dim dt As New DataTable
        dt.Columns.Add("ONo")
        dt.Columns.Add("OPos")

        datArray.Clear()

        ' The expansion state must be captured here, before Nodes.Clear below. A position node is
        ' recorded only if its order node is expanded too.
        If tvOrder.Nodes.Count > 0 Then
            Dim i As TreeNode
            For Each i In tvOrder.Nodes
                If i.IsExpanded = True Then
                    datArray.Add(i.Name.ToString())
                    Dim ii As TreeNode
                    For Each ii In i.Nodes
                        If ii.IsExpanded = True Then
                            dt.Rows.Add(i.Name.ToString(), ii.Name.ToString())
                        End If
                    Next
                End If
            Next
        End If

        ' Passing the tree's window handle stops it repainting during the rebuild, and the call
        ' with 0 in the Finally block turns painting back on even if the rebuild throws.
        LockWindowUpdate(tvOrder.Handle)
        Try
            tvOrder.Nodes.Clear()
            'Order-Ebene : Start
            For i As Integer = 0 To dtOrder.Rows.Count - 1
                Dim MyTreeNodeText As String = "ONo: " & dtOrder.Rows(i).Item("ONo") & " | Customer: " & dtOrder.Rows(i).Item("Company") & " | Start: " & dtOrder.Rows(i).Item("Start") & " | End: " & dtOrder.Rows(i).Item("End")
                ' The node name is the order number as text. Later Select filters and the
                ' Nodes(key) lookups rely on it, and so do the right-click and selection handlers.
                Dim MyTreeNodeKeyName As String = dtOrder.Rows(i).Item("ONo").ToString()
                Dim myTreeNode As TreeNode = tvOrder.Nodes.Add(MyTreeNodeKeyName, MyTreeNodeText, "ProdOrder", "ProdOrder")

                ' State mapping, which is repeated for both position levels: 0 has no background,
                ' 1 or 10 is yellow, 99 is red, 100 is blue RGB(0,145,220), and any other value
                ' keeps the default.
                Select Case dtOrder.Rows(i).Item("State")
                    Case 0
                        myTreeNode.BackColor = Nothing
                    Case 1, 10
                        myTreeNode.BackColor = Color.Yellow
                    Case 99
                        myTreeNode.BackColor = Color.Red
                    Case 100
                        myTreeNode.BackColor = Color.FromArgb(0, 145, 220)
                    Case Else
                End Select

                ' A disabled order gets the blue text colour. Its child nodes copy their parent's
                ' ForeColor, so the whole branch shows the same colour.
                If dtOrder.Rows(i).Item("Enabled") Then
                    myTreeNode.ForeColor = Color.Black
                Else
                    myTreeNode.ForeColor = Color.FromArgb(0, 145, 220)
                End If
            Next
            'Order-Ebene : End

            'OrderPos-Ebene Ebenen : Start

            'Ebene 1
            For Each i As TreeNode In tvOrder.Nodes
                ' Level 1 takes the positions of this order that have MainOPos 0, sorted by
                ' ascending OPos.
                Dim ParentOrderSort() As DataRow = dtOrderPos.Select("MainOPos = 0 AND ONo =" & i.Name.ToString(), "OPos ASC")
                For j As Integer = 0 To ParentOrderSort.Length - 1
                    ' The position query already inner-joins tblWorkPlanDef on WPNo, so each
                    ' position read there has a match in this table and index 0 below exists.
                    Dim dtWorkPlanDefSort() As DataRow = dtWorkPlanDef.Select("WPNo= " & ParentOrderSort(j).Item("WPNo"))
                    Dim MyOPos As Integer = ParentOrderSort(j).Item("OPos")
                    Dim ParentOrderStateSort() As DataRow = dtOrderPos.Select("OPos =" & MyOPos.ToString())
                    Dim PictureName As String = ""
                    Dim MyTreeNodeText As String

                    ' The work plan Type picks the icon and label. Type 5 uses the Service icon
                    ' and the work plan short name, 3 and 4 use the part picture and the short
                    ' name, and any other type uses the part picture and the part description. The
                    ' order node's own ImageKey is also overwritten for each position, so the last
                    ' position wins: with types 4 then 5 the order shows the Service icon.
                    Select Case dtWorkPlanDefSort(0).Item("Type")
                        Case 5
                            i.ImageKey = "Service"
                            i.SelectedImageKey = "Service"
                            PictureName = "Service"
                            MyTreeNodeText = ParentOrderSort(j).Item("WPNoDesc")
                        Case 4
                            i.ImageKey = "ProdOrder"
                            i.SelectedImageKey = "ProdOrder"
                            PictureName = ParentOrderSort(j).Item("PNo").ToString()
                            MyTreeNodeText = ParentOrderSort(j).Item("WPNoDesc")
                        Case 3
                            i.ImageKey = "ProdOrder"
                            i.SelectedImageKey = "ProdOrder"
                            PictureName = ParentOrderSort(j).Item("PNo").ToString()
                            MyTreeNodeText = ParentOrderSort(j).Item("WPNoDesc")
                        Case Else
                            i.ImageKey = "ProdOrder"
                            i.SelectedImageKey = "ProdOrder"
                            PictureName = ParentOrderSort(j).Item("PNo").ToString()
                            MyTreeNodeText = ParentOrderSort(j).Item("PNoDesc")
                    End Select

                    Dim MyTreeNodeText2 As String = "OPos: " & ParentOrderSort(j).Item("OPos") & " | Order: " & MyTreeNodeText & " | Start: " & ParentOrderSort(j).Item("Start") & " | End: " & ParentOrderSort(j).Item("End") & " | State: " & ParentOrderSort(j).Item("StateShort")

                    ' The key is OPos as text. Level 2 below matches it against MainOPos.
                    Dim MyTreeNodeKeyName As String = ParentOrderSort(j).Item("OPos")
                    Dim mySubTreeNode As TreeNode = i.Nodes.Add(MyTreeNodeKeyName, MyTreeNodeText2, PictureName, PictureName)

                    Select Case ParentOrderSort(j).Item("State")
                        Case 0
                            mySubTreeNode.BackColor = Nothing
                        Case 1, 10
                            mySubTreeNode.BackColor = Color.Yellow
                        Case 99
                            mySubTreeNode.BackColor = Color.Red
                        Case 100
                            mySubTreeNode.BackColor = Color.FromArgb(0, 145, 220)
                        Case Else
                    End Select

                    ' An error flag overrides whatever colour the state set.
                    If ParentOrderSort(j).Item("Error") Then
                        mySubTreeNode.BackColor = Color.Red
                    End If

                    ' Copies the order node's enabled or disabled text colour.
                    mySubTreeNode.ForeColor = mySubTreeNode.Parent.ForeColor
                Next
            Next

            'Ebene 2
            For Each i As TreeNode In tvOrder.Nodes
                For Each ii As TreeNode In i.Nodes
                    ' Level 2 takes the positions of the same order whose MainOPos equals this
                    ' level-1 node's OPos.
                    Dim ParentOrderSort() As DataRow = dtOrderPos.Select("MainOPos = " & ii.Name.ToString & " AND ONo =" & i.Name.ToString(), "OPos ASC")

                    If ParentOrderSort.Length > 0 Then
                        For j As Integer = 0 To ParentOrderSort.Length - 1
                            Dim dtWorkPlanDefSort() As DataRow = dtWorkPlanDef.Select("WPNo= " & ParentOrderSort(j).Item("WPNo"))

                            Dim MyOPos As Integer = ParentOrderSort(j).Item("OPos")
                            Dim ParentOrderStateSort() As DataRow = dtOrderPos.Select("MainOPos =" & MyOPos.ToString())

                            ' The shown pallet number is OPos minus MainOPos times 100. For
                            ' example, MainOPos 3 and OPos 305 give 305 − 300 = 5.
                            Dim MainOPos = ParentOrderSort(j).Item("MainOPos") * 100
                            Dim MyTreeNodeText2 As String = "Pallette OPos.: " & ParentOrderSort(j).Item("OPos") - MainOPos & " | Order: " & ParentOrderSort(j).Item("PNoDesc") & " | Start: " & ParentOrderSort(j).Item("Start") & " | End: " & ParentOrderSort(j).Item("End") & " | State: " & ParentOrderSort(j).Item("StateShort") & " | Resource: " & ParentOrderSort(j).Item("ResourceName")
                            Dim MyTreeNodeKeyName As String = ParentOrderSort(j).Item("OPos")

                            ' The part number as text is used as the image key into the list from
                            ' GetPicturelistPNo.
                            Dim PictureName As String = ParentOrderSort(j).Item("PNo").ToString()
                            Dim mySubTreeNode As TreeNode = ii.Nodes.Add(MyTreeNodeKeyName, MyTreeNodeText2, PictureName, PictureName)

                            Select Case ParentOrderSort(j).Item("State")
                                Case 0
                                    mySubTreeNode.BackColor = Nothing
                                Case 1, 10
                                    mySubTreeNode.BackColor = Color.Yellow
                                Case 99
                                    mySubTreeNode.BackColor = Color.Red
                                Case 100
                                    mySubTreeNode.BackColor = Color.FromArgb(0, 145, 220)
                                Case Else
                            End Select

                            ' The parent here is the level-1 node, which already carries its
                            ' order's text colour.
                            mySubTreeNode.ForeColor = mySubTreeNode.Parent.ForeColor
                        Next
                    End If

                Next
            Next
            'OrderPos-Ebene Ebenen : End

            For i As Integer = 0 To datArray.Count - 1
                ' The string indexer returns Nothing when an order is no longer in the range, and
                ' the empty Catch swallows the resulting exception so the remaining nodes are
                ' still restored.
                Try
                    tvOrder.Nodes(datArray(i)).expand()
                Catch ex As Exception

                End Try
            Next

            For i As Integer = 0 To dt.Rows.Count - 1
                Try
                    ' The order node is looked up first and then the position node inside it; a
                    ' missing key at either level is skipped the same way.
                    tvOrder.Nodes(dt.Rows(i).Item("ONo")).Nodes(dt.Rows(i).Item("OPos")).expand()
                Catch ex As Exception

                End Try
            Next

        Finally
            LockWindowUpdate(0)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the height, width and location saved by the FormClosed handler under this form's
    ''' Name, then prepares the image list and pickers and builds the tree for the first time.
    ''' </summary>
    Private Sub ShowPlanedOrders_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim WindowPosRows As DataRow() = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If WindowPosRows.Count > 0 Then
            Me.Height = WindowPosRows(0).Item("Height")
            Me.Width = WindowPosRows(0).Item("Width")
            Me.Location = New Point(WindowPosRows(0).Item("X"), WindowPosRows(0).Item("Y"))
        End If

        ' Initialisation has to happen before the picture list is requested on the next line.
        myOrderManagement.InitOrderManagement()

        Dim myImageList As ImageList = myOrderManagement.GetPicturelistPNo()
        Dim Image As Image

        ' The path is relative and resolves against the current working directory. The keys
        ' ProdOrder and Service added here are the ones genTreeView uses for order and service
        ' nodes.
        Image = Image.FromFile("Pictures/Default/Orders.png")
        myImageList.Images.Add("ProdOrder", Image)

        Image = Image.FromFile("Pictures/Default/Service.png")
        myImageList.Images.Add("Service", Image)

        dtStart.CustomFormat = Main.DateTimeFormat
        dtEnd.CustomFormat = Main.DateTimeFormat

        ' The initial range covers the last hour. It is shorter if Main.startTime is more recent
        ' than that: a start time 20 minutes ago makes the range start there.
        If Main.startTime > Now.AddHours(-1) Then
            dtStart.Text = Main.startTime
        Else
            dtStart.Text = Now.AddHours(-1)
        End If
        dtEnd.Text = Now

        'Picturelist
        myImageList.ImageSize = New System.Drawing.Size(24, 24)
        ' Assigning the list lets node image keys resolve, both the part numbers and the two fixed
        ' keys.
        tvOrder.ImageList = myImageList

        genTreeView()
    End Sub

    Private Sub bttLoad_Click(sender As System.Object, e As System.EventArgs) Handles bttLoad.Click
        ' Rebuilds the tree with whatever range the pickers show now.
        genTreeView()
    End Sub

    ''' <summary>
    ''' A right click selects the node under the pointer, opens cmTreeView and stores that node's
    ''' root order number in TreeViewONo. The node's depth decides how many Parent steps are needed.
    ''' Clicking empty space sets SelectedNode to Nothing, the Parent access then throws, and the
    ''' empty Catch leaves the menu closed.
    ''' </summary>
    Private Sub tvOrder_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvOrder.MouseDown
        Dim node As TreeNode = tvOrder.GetNodeAt(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Try
                tvOrder.SelectedNode = node
                If tvOrder.SelectedNode.Parent Is Nothing Then
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))
                    ' The node name is converted implicitly to the Integer field; order node names
                    ' are order numbers.
                    TreeViewONo = tvOrder.SelectedNode.Name.ToString()

                    Dim myDbCommand As New DbCommand
                    Dim dtOrder As DataTable

                    myDbCommand.Open()
                    dtOrder = myDbCommand.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    myDbCommand.Close()

                ElseIf tvOrder.SelectedNode.Parent.Parent Is Nothing Then
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))
                    ' A position node: its parent is the order node.
                    TreeViewONo = tvOrder.SelectedNode.Parent.Name.ToString()

                    Dim myDbCommand As New DbCommand
                    Dim dtOrder As DataTable

                    myDbCommand.Open()
                    dtOrder = myDbCommand.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    myDbCommand.Close()

                Else
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))
                    ' A pallet node: its grandparent is the order node.
                    TreeViewONo = tvOrder.SelectedNode.Parent.Parent.Name.ToString()

                    Dim myDbCommand As New DbCommand
                    Dim dtOrder As DataTable

                    myDbCommand.Open()
                    dtOrder = myDbCommand.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    myDbCommand.Close()
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' After an OK confirmation, deletes the order in TreeViewONo from every finished-order table,
    ''' rebuilds the tree and selects the first node. Selecting that node fires AfterSelect, which
    ''' reloads the chart.
    ''' </summary>
    Private Sub DeleteOrderToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteOrderToolStripMenuItem.Click
        Dim DResult As DialogResult

        DResult = MessageBox.Show("Are you sure you want to delete the orders number " & TreeViewONo & " ?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        If DResult <> DialogResult.Cancel Then
            If DResult = DialogResult.OK Then
                ' Collapsing first keeps the deleted order out of the expansion state that
                ' genTreeView captures and restores.
                tvOrder.Nodes(TreeViewONo.ToString()).Collapse()

                ' Rows are deleted from the most dependent table first: step parameters, then
                ' steps, then positions, and the order row last.
                Dim OrderStepparameterDeleteQuery As String = "DELETE FROM tblFinStepParameter WHERE ONo = " & TreeViewONo
                Dim OrderStepDeleteQuery As String = "DELETE FROM tblFinStep WHERE ONo = " & TreeViewONo
                Dim OrderPosDeleteQuery As String = "DELETE FROM tblFinOrderPos WHERE ONo = " & TreeViewONo
                Dim OrderDeleteQuery As String = "DELETE FROM tblFinOrder WHERE ONo = " & TreeViewONo

                Dim myDbCommand As New DbCommand
                myDbCommand.Open()
                myDbCommand.SqlCommand(OrderStepparameterDeleteQuery)
                myDbCommand.SqlCommand(OrderStepDeleteQuery)
                myDbCommand.SqlCommand(OrderPosDeleteQuery)
                myDbCommand.SqlCommand(OrderDeleteQuery)
                myDbCommand.Close()

                genTreeView()
                If tvOrder.Nodes.Count > 0 Then
                    tvOrder.SelectedNode = tvOrder.Nodes(0)
                    tvOrder.Select()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens ShowOrderDetails as an MDI child of Main for the order in TreeViewONo. An order node
    ''' passes 1 as the second argument, and any deeper node passes its own name, which is its OPos.
    ''' </summary>
    Private Sub ShowDetailsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ShowDetailsToolStripMenuItem.Click
        If tvOrder.SelectedNode.Parent Is Nothing Then
            Dim OrderDetails As New ShowOrderDetails(TreeViewONo, 1)
            OrderDetails.TopLevel = False
            OrderDetails.MdiParent = Main
            OrderDetails.BringToFront()
            OrderDetails.Show()
            Main.MenuIconRefresh()
        Else
            Dim OrderDetails As New ShowOrderDetails(TreeViewONo, tvOrder.SelectedNode.Name.ToString)
            OrderDetails.TopLevel = False
            OrderDetails.MdiParent = Main
            OrderDetails.BringToFront()
            OrderDetails.Show()
            Main.MenuIconRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then removes every finished order with ONo above 0 from the same
    ''' four tables, children first. It does nothing when the tree is empty.
    ''' </summary>
    Private Sub bttReload_Click(sender As System.Object, e As System.EventArgs) Handles bttReload.Click
        If tvOrder.Nodes.Count > 0 Then
            Dim DResult As DialogResult

            DResult = MessageBox.Show("Are you sure you want to delete the all Orders?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
            If DResult <> DialogResult.Cancel Then
                If DResult = DialogResult.OK Then
                    Try
                        ' TreeViewONo may not be in the current tree (for example 0 before any
                        ' right click), so a failed collapse is ignored.
                        tvOrder.Nodes(TreeViewONo.ToString()).Collapse()
                    Catch ex As Exception

                    End Try

                    Dim OrderStepparameterDeleteQuery As String = "DELETE FROM tblFinStepParameter WHERE ONo > 0"
                    Dim OrderStepDeleteQuery As String = "DELETE FROM tblFinStep WHERE ONo > 0"
                    Dim OrderPosDeleteQuery As String = "DELETE FROM tblFinOrderPos WHERE ONo > 0"
                    Dim OrderDeleteQuery As String = "DELETE FROM tblFinOrder WHERE ONo > 0"

                    Dim myDbCommand As New DbCommand
                    myDbCommand.Open()
                    myDbCommand.SqlCommand(OrderStepparameterDeleteQuery)
                    myDbCommand.SqlCommand(OrderStepDeleteQuery)
                    myDbCommand.SqlCommand(OrderPosDeleteQuery)
                    myDbCommand.SqlCommand(OrderDeleteQuery)
                    myDbCommand.Close()

                    genTreeView()
                    If tvOrder.Nodes.Count > 0 Then
                        tvOrder.SelectedNode = tvOrder.Nodes(0)
                        tvOrder.Select()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up controls for the current user's rights. NoControlAccess disables the bulk delete
    ''' button and the delete menu item, the three other listed rights enable them, and any other
    ''' value leaves the designer state.
    ''' </summary>
    Private Sub ShowFinishedOrders_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Select Case Main.ActualUserRights
            Case UserAccessRights.NoControlAccess
                DisableComponents()
            Case UserAccessRights.FullControl
                EnableComponents()
            Case UserAccessRights.FrontendAdmin
                EnableComponents()
            Case UserAccessRights.FrontendUser
                EnableComponents()
        End Select
    End Sub

    Private Sub DisableComponents()
        bttReload.Enabled = False
        DeleteOrderToolStripMenuItem.Enabled = False
    End Sub

    Private Sub EnableComponents()
        bttReload.Enabled = True
        DeleteOrderToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Serialises dt through DataSet.GetXml and copies it node by node into a UTF-16 file.
    ''' Processing instructions at the top tell Excel to open it as a sheet, and date columns are
    ''' rewritten in Main.DateTimeFormat.
    ''' </summary>
    Private Sub CreateExcelFile(dt As DataTable, savepath As String)
        Dim ds As New DataSet("MyDataSet")
        Dim nodeType As String = String.Empty

        Dim FS As New System.IO.FileStream(savepath, IO.FileMode.Create)
        Dim xmlWriter As New Xml.XmlTextWriter(FS, System.Text.Encoding.Unicode)
        Dim reader As Xml.XmlTextReader

        Try
            ' A table can belong to only one DataSet, so this throws if dt already has one. The
            ' exception goes to the empty Catch, and the writer is still closed after it.
            ds.Tables.Add(dt)
            reader = New Xml.XmlTextReader(ds.GetXml(), Xml.XmlNodeType.Element, Nothing)
            reader.Normalization = True
            xmlWriter.Indentation = 5
            xmlWriter.WriteProcessingInstruction("xml", "version='1.0'")
            xmlWriter.WriteProcessingInstruction("mso-application", "progid='Excel.Sheet'")
            While reader.Read()
                Select Case reader.NodeType
                    Case Xml.XmlNodeType.Element
                        xmlWriter.WriteStartElement(reader.Name)
                        ' Remembers the latest element name so the following text node knows which
                        ' column it belongs to.
                        nodeType = reader.Name
                    Case Xml.XmlNodeType.Text

                        ' Only the Start, PlanedStart, End, PlanedEnd and Release columns are
                        ' parsed with CDate and reformatted; all other text is copied unchanged.
                        If nodeType = "Start" Or nodeType = "PlanedStart" Or
                            nodeType = "End" Or nodeType = "PlanedEnd" Or nodeType = "Release" Then
                            xmlWriter.WriteString(CDate(reader.Value).ToString(Main.DateTimeFormat))
                        Else
                            xmlWriter.WriteString(reader.Value)
                        End If

                    Case Xml.XmlNodeType.EndElement
                        xmlWriter.WriteEndElement()
                End Select
            End While
        Catch ex As Exception

        End Try
        xmlWriter.Close()
    End Sub

    ''' <summary>
    ''' Exports the steps of the finished orders in the picked range to a CSV file chosen by the
    ''' user, defaulting to OrderPosSteps in the Documents folder.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        sfdExport.InitialDirectory = path
        sfdExport.Filter = " (*.csv)|*.csv"
        sfdExport.FileName = "OrderPosSteps"

        If sfdExport.ShowDialog() = DialogResult.OK Then
            Dim fileName As String = sfdExport.FileName

            Dim StartDate As Date
            Dim EndDate As Date
            Dim DateDiff As TimeSpan
            StartDate = CDate(dtStart.Text)
            EndDate = CDate(dtEnd.Text)
            DateDiff = EndDate - StartDate
            Dim strdtStart As String = StartDate.ToString("yyyy-MM-dd HH:mm:ss")
            Dim strdtEnd As String = EndDate.ToString("yyyy-MM-dd HH:mm:ss")
            Dim myTools As New Tools

            Dim dtOrderStep As DataTable

            Dim myDbCommand As New DbCommand
            myDbCommand.Open()
            ' This filter uses the order's End, unlike the tree, which filters positions by their
            ' own End. Steps are matched to positions on both ONo and OPos, and the position's PNo
            ' is added to each step row.
            dtOrderStep = myDbCommand.SqlCommand("SELECT tblFinOrderPos.PNo, tblFinStep.* FROM tblFinOrder INNER JOIN (tblFinOrderPos INNER JOIN tblFinStep ON (tblFinOrderPos.ONo = tblFinStep.ONo) AND (tblFinOrderPos.OPos = tblFinStep.OPos)) ON tblFinOrder.ONo = tblFinOrderPos.ONo WHERE (((tblFinOrder.End)<=#" & strdtEnd & "#) AND ((tblFinOrder.End)>=#" & strdtStart & "#));")
            myDbCommand.Close()

            Dim temp As String = myTools.table_to_csv(dtOrderStep)

            ' Passing False overwrites an existing file rather than appending to it.
            My.Computer.FileSystem.WriteAllText(fileName, temp.ToString(), False)
        End If
    End Sub

    ''' <summary>
    ''' Works out the order number and position for the chart from the selected node's depth. An
    ''' order node passes 0 as the position, and deeper nodes pass their own name, which is their
    ''' OPos.
    ''' </summary>
    Private Sub tvOrder_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvOrder.AfterSelect
        If tvOrder.SelectedNode.Parent Is Nothing Then
            LoadOrderTimeChart(tvOrder.SelectedNode.Name.ToString(), 0)
        Else
            If tvOrder.SelectedNode.Parent.Parent Is Nothing Then
                LoadOrderTimeChart(tvOrder.SelectedNode.Parent.Name.ToString(), tvOrder.SelectedNode.Name.ToString())
            Else
                LoadOrderTimeChart(tvOrder.SelectedNode.Parent.Parent.Name.ToString(), tvOrder.SelectedNode.Name.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every position of the order and charts, for each row, the actual duration from Start
    ''' to End against the planned duration from PlanedStart to PlanedEnd, both in seconds. Any
    ''' failure, such as a null date, is swallowed; if it happens after Series.Clear, the chart is
    ''' left without series.
    ''' </summary>
    Private Sub LoadOrderTimeChart(getONo As Integer, getOPos As Integer)
        Try

            Dim dtFinOrderPos As DataTable
            '' Datenbank Verbindung und abfrage
            Dim myDbCommand As New DbCommand
            myDbCommand.Open()
            dtFinOrderPos = myDbCommand.SqlCommand("SELECT * FROM tblFinOrderPos WHERE ONo =" & getONo)
            myDbCommand.Close()

            chOrderTime.Series.Clear()

            Dim dt As New DataTable
            dt.Columns.Add("Order")
            dt.Columns.Add("RealTime")
            dt.Columns.Add("PlanedTime")

            ' Position 0 means the whole order: every position of it is charted.
            If getOPos = 0 Then
                For i As Integer = 0 To dtFinOrderPos.Rows.Count - 1
                    ' Durations are whole seconds. For example, a Start of 10:00:00 and an End of
                    ' 10:02:30 give 150.
                    Dim RealDateDiff As Integer = CInt(DateDiff("s", dtFinOrderPos.Rows(i).Item("Start"), dtFinOrderPos.Rows(i).Item("End")))
                    Dim PlanedDateDiff As Integer = CInt(DateDiff("s", dtFinOrderPos.Rows(i).Item("PlanedStart"), dtFinOrderPos.Rows(i).Item("PlanedEnd")))

                    dt.Rows.Add("ONo: " & dtFinOrderPos.Rows(i).Item("ONo") & " [" & dtFinOrderPos.Rows(i).Item("OPos") & "]", RealDateDiff, PlanedDateDiff)
                Next
            Else
                ' Matches the selected position itself plus the positions whose MainOPos points to
                ' it, so a top-level position is charted together with its pallets.
                Dim ParentOrderSort() As DataRow = dtFinOrderPos.Select("OPos =" & getOPos & " OR MainOPos=" & getOPos)

                For Each row As DataRow In ParentOrderSort
                    Dim RealDateDiff As Integer = CInt(DateDiff("s", row.Item("Start"), row.Item("End")))
                    Dim PlanedDateDiff As Integer = CInt(DateDiff("s", row.Item("PlanedStart"), row.Item("PlanedEnd")))

                    dt.Rows.Add("ONo: " & row.Item("ONo") & " [" & row.Item("OPos") & "]", RealDateDiff, PlanedDateDiff)
                Next
            End If

            ' The table is bound before the series are added, and both series read their X label
            ' from the Order column.
            chOrderTime.DataSource = dt

            chOrderTime.Series.Add("Time [s]")
            chOrderTime.Series("Time [s]").XValueMember = "Order"
            chOrderTime.Series("Time [s]").YValueMembers = "RealTime"

            chOrderTime.Series.Add("Calculated Time [s]")
            chOrderTime.Series("Calculated Time [s]").XValueMember = "Order"
            chOrderTime.Series("Calculated Time [s]").YValueMembers = "PlanedTime"

            ' #VALY and #AXISLABEL are chart keywords replaced per point by the Y value and the
            ' axis label.
            chOrderTime.Series("Time [s]").ToolTip = "Time: #VALYs" & "\n" & "Order: #AXISLABEL"
            chOrderTime.Series("Calculated Time [s]").ToolTip = "Time: #VALYs" & "\n" & "Order: #AXISLABEL"

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cb3D_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb3D.CheckedChanged
        ' Switches only the first chart area between 2D and 3D.
        chOrderTime.ChartAreas(0).Area3DStyle.Enable3D = cb3D.Checked
    End Sub

    ''' <summary>
    ''' Saves the form's size and location under its Name in Main.dtWindowsPos. It adds a row in the
    ''' column order Name, Height, Width, X, Y when none exists yet; the Load handler reads this row
    ''' back.
    ''' </summary>
    Private Sub ShowFinishedOrders_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim WindowPosRows As DataRow() = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If WindowPosRows.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            WindowPosRows(0).Item("Height") = Me.Size.Height
            WindowPosRows(0).Item("Width") = Me.Size.Width
            WindowPosRows(0).Item("X") = Me.Location.X
            WindowPosRows(0).Item("Y") = Me.Location.Y
        End If
    End Sub
End Class
