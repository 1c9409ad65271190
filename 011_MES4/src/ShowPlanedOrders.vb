''' <summary>
''' Shows the orders that are not yet enabled as a three-level tree and lets the user enable,
''' delete, export, import and inspect them. genTreeView is the single rebuild routine: it reloads
''' the order, position and work plan tables into the form fields and redraws the tree, keeping the
''' user's expanded nodes. Every action that changes the database calls it afterwards, and
''' startLoadData calls it when Main.bDbChangePlanedOrder is set. A right-click stores the root
''' order number of the clicked node in TreeViewONo, and the context menu handlers act on that
''' number. Export writes disabled orders to XML or CSV, and import writes them back under new order
''' numbers with shifted times. Window size and position are kept in Main.dtWindowsPos, keyed by the
''' form Name, between Load and FormClosed.
''' </summary>
Public Class ShowPlanedOrders

    'Variabeln deklarieren
    '*****************************************************

    Private TreeViewONo As Integer
    Private TreeViewPos As Integer

    ''' <summary>
    ''' Filled anew by every genTreeView call and used only while the tree is built.
    ''' </summary>
    Dim dtOrder As DataTable
    Dim dtOrderPos As DataTable
    Dim dtProductionOrder As DataTable
    Dim dtImageList As DataTable
    ''' <summary>
    ''' Shared by the Load handler, which initialises it and takes the image list from it, and by
    ''' the CSV import, which builds new orders through it.
    ''' </summary>
    Dim myOrderManagement As New OrderManagement


    ''' <summary>
    ''' Rebuilds the tree only when another part of the program has raised the change flag, then
    ''' clears the flag so the next call costs nothing until it is raised again.
    ''' </summary>
    Public Sub startLoadData()


        If Main.bDbChangePlanedOrder = True Then
            genTreeView()
            Main.bDbChangePlanedOrder = False
        End If

        ' Releases any window-update lock, so the tree redraws even when no rebuild happened.
        LockWindowUpdate(0)

    End Sub

    ''' <summary>
    ''' Colours a row yellow when the text in column index 5 is PEND or BUSY; other rows keep their
    ''' current colour. A cell whose Value is Nothing makes ToString throw.
    ''' </summary>
    Public Sub Grid_color(ByVal sGrid As DataGridView)
        Dim I As Integer

        For I = 0 To sGrid.RowCount - 1 Step 1

            If sGrid.Rows(I).Cells(5).Value.ToString <> "" Then

                If sGrid.Rows(I).Cells(5).Value.ToString = "PEND" Then
                    sGrid.Rows(I).DefaultCellStyle.BackColor = Color.Yellow
                ElseIf sGrid.Rows(I).Cells(5).Value.ToString = "BUSY" Then
                    sGrid.Rows(I).DefaultCellStyle.BackColor = Color.Yellow
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds three levels: orders at the root (key ONo), main positions with MainOPos = 0 below
    ''' them (key OPos), and sub positions whose MainOPos equals their parent's OPos. Before
    ''' clearing, it records which nodes are expanded, and afterwards it expands them again by key.
    ''' </summary>
    Public Sub genTreeView()
        Dim tvMain As TreeNode
        Dim key As String
        Dim key2 As String
        Dim text2 As String
        Dim staticParameters() As DataRow
        Dim OPos As Integer

        Dim Text As String

        Dim ProductionOrderCol As Collection = New Collection

        Dim text3 As String
        Dim key3 As String
        Dim alNodes As TreeNode
        Dim staticSubParameters() As DataRow
        Dim OPos2 As Integer

        Dim command As DbCommand = New DbCommand

        command.Open()

        ' Only orders with Enabled = False are shown, in planned start order, which is also the
        ' order of the root nodes.
        dtOrder = command.SqlCommand("SELECT * FROM qrOrder  WHERE Enabled = False ORDER BY PlanedStart")
        dtOrderPos = command.SqlCommand("SELECT * FROM qrOrderPos")
        dtProductionOrder = command.SqlCommand("SELECT * FROM tblWorkPlanDef")

        command.Close()

        Dim alOrderPosList As ArrayList = New ArrayList
        Dim dt As DataTable = New DataTable

        dt.Columns.Add("ONo")
        dt.Columns.Add("OPos")
        ' The expanded state is captured in two places: names of expanded orders go into
        ' alOrderPosList, and (ONo, OPos) pairs of expanded positions inside an expanded order go
        ' into dt.
        alOrderPosList.Clear()

        If tvOrder.Nodes.Count > 0 Then
            For Each n3 As TreeNode In tvOrder.Nodes

                If n3.IsExpanded Then
                    alOrderPosList.Add(n3.Name.ToString)
                    For Each n4 As TreeNode In n3.Nodes

                        If n4.IsExpanded Then
                            dt.Rows.Add(n3.Name.ToString, n4.Name.ToString)

                        End If
                    Next
                End If

            Next
        End If


        ' Suspends redrawing of the tree while it is cleared and refilled, so it does not flicker.
        ' The matching LockWindowUpdate(0) at the end releases the lock.
        LockWindowUpdate(tvOrder.Handle)
        tvOrder.Nodes.Clear()
        For x As Integer = 0 To dtOrder.Rows.Count - 1

            text3 = "ONo: " & dtOrder.Rows(x).Item("ONo") & " | Customer: " & dtOrder.Rows(x).Item("Company") & " | Start: " & dtOrder.Rows(x).Item("PlanedStart") & " | End: " & dtOrder.Rows(x).Item("PlanedEnd")
            key3 = dtOrder.Rows(x).Item("ONo").ToString
            ' The node Name is the order number as text, so later lookups such as
            ' tvOrder.Nodes(ONo) and the filter strings below can use it directly.
            alNodes = tvOrder.Nodes.Add(key3, text3, "ProdOrder", "ProdOrder")

            ' The same State-to-colour mapping is repeated for positions and sub positions. State
            ' 0 clears the colour, 1 and 10 give yellow, 99 gives red, 100 gives a custom colour,
            ' and any other value keeps the default.
            Select Case dtOrder.Rows(x).Item("State")
                Case 0
                    alNodes.BackColor = Color.Empty
                Case 1, 10
                    alNodes.BackColor = Color.Yellow
                Case 99
                    alNodes.BackColor = Color.Red
                Case 100
                    alNodes.BackColor = Color.FromArgb(0, 145, 220)
            End Select
            If dtOrder.Rows(x).Item("Enabled") Then
                alNodes.ForeColor = Color.Black
            Else
                alNodes.ForeColor = Color.FromArgb(0, 145, 220)
            End If
        Next

        For Each n3 As TreeNode In tvOrder.Nodes


            ' Main positions of this order, sorted by OPos. ONo is put into the filter as a bare
            ' number.
            staticSubParameters = dtOrderPos.Select("MainOPos = 0 AND ONo =" & n3.Name.ToString, "OPos ASC")
            For k = 0 To staticSubParameters.Length - 1

                Dim MainProdNr As DataRow()
                ' If no tblWorkPlanDef row has this WPNo, MainProdNr(0) below throws and the
                ' rebuild stops.
                MainProdNr = dtProductionOrder.Select("WPNo= " & staticSubParameters(k).Item("WPNo"))

                OPos = staticSubParameters(k).Item("OPos")
                dtOrderPos.Select("OPos =" & OPos.ToString)

                ' The work plan Type sets the icon of the order node, not of the position node, so
                ' the last position processed decides it. Types 3, 4 and 5 label the position with
                ' the work plan description, and all other types use the part description.
                Select Case MainProdNr(0)("Type")
                    Case 5
                        n3.ImageKey = "Service"
                        n3.SelectedImageKey = "Service"
                        Text = staticSubParameters(k).Item("WPNoDesc")
                    Case 4
                        n3.ImageKey = "ProdOrder"
                        n3.SelectedImageKey = "ProdOrder"
                        Dim TextPNo As String = staticSubParameters(k).Item("PNo").ToString
                        Text = staticSubParameters(k).Item("WPNoDesc")
                    Case 3
                        n3.ImageKey = "ProdOrder"
                        n3.SelectedImageKey = "ProdOrder"
                        Dim TextPNo As String = staticSubParameters(k).Item("PNo").ToString
                        Text = staticSubParameters(k).Item("WPNoDesc")
                    Case Else
                        n3.ImageKey = "ProdOrder"
                        n3.SelectedImageKey = "ProdOrder"
                        Dim TextPNo As String = staticSubParameters(k).Item("PNo").ToString
                        Text = staticSubParameters(k).Item("PNoDesc")
                End Select

                text2 = "OPos: " & staticSubParameters(k).Item("OPos") & " | Order: " & Text & " | Start: " & staticSubParameters(k).Item("PlanedStart") & " | End: " & staticSubParameters(k).Item("PlanedEnd") & " | Start Rsc.: " & staticSubParameters(k).Item("ResourceName")
                key2 = staticSubParameters(k).Item("OPos")

                ' The position icon key is the part number as text, looked up in the image list
                ' the Load handler builds.
                Dim TextOPos As String = staticSubParameters(k).Item("PNo").ToString

                tvMain = n3.Nodes.Add(key2, text2, TextOPos, TextOPos)


                Select Case staticSubParameters(k).Item("State")
                    Case 0
                        tvMain.BackColor = Color.Empty
                    Case 1, 10
                        tvMain.BackColor = Color.Yellow
                    Case 99
                        tvMain.BackColor = Color.Red
                    Case 100
                        tvMain.BackColor = Color.FromArgb(0, 145, 220)
                End Select
                ' Positions inherit the text colour of their parent, so the whole branch matches
                ' its order.
                tvMain.ForeColor = tvMain.Parent.ForeColor
            Next


        Next

        For Each n3 As TreeNode In tvOrder.Nodes


            For Each n4 As TreeNode In n3.Nodes

                ' Sub positions point to their main position through MainOPos, so this is the
                ' second level's OPos combined with the root's ONo.
                staticSubParameters = dtOrderPos.Select("MainOPos = " & n4.Name.ToString & " AND ONo =" & n3.Name.ToString, "OPos ASC")

                If staticSubParameters.Length > 0 Then

                    For k = 0 To staticSubParameters.Length - 1

                        Dim MainProdNr As DataRow()
                        MainProdNr = dtProductionOrder.Select("WPNo= " & staticSubParameters(k).Item("WPNo"))

                        OPos = staticSubParameters(k).Item("OPos")
                        dtOrderPos.Select("MainOPos =" & OPos.ToString)


                        ' Sub positions are numbered in blocks of 100 above their main position.
                        ' For example, MainOPos 2 and OPos 203 give base 200, and the label shows
                        ' 3.
                        Dim mainOPosBase = staticSubParameters(k).Item("MainOPos") * 100

                        ' Unlike main positions, these use Start and End and show StateShort.
                        text2 = "Pallette OPos.: " & staticSubParameters(k).Item("OPos") - mainOPosBase & " | Order: " & staticSubParameters(k).Item("PNoDesc") & " | Start: " & staticSubParameters(k).Item("Start") & " | End: " & staticSubParameters(k).Item("End") & " | State: " & staticSubParameters(k).Item("StateShort") & " | Resource: " & staticSubParameters(k).Item("ResourceName")
                        key2 = staticSubParameters(k).Item("OPos")

                        Dim TextPNo As String = staticSubParameters(k).Item("PNo").ToString

                        tvMain = n4.Nodes.Add(key2, text2, TextPNo, TextPNo)

                        Select Case staticSubParameters(k).Item("State")
                            Case 0
                                tvMain.BackColor = Color.Empty
                            Case 1, 10
                                tvMain.BackColor = Color.Yellow
                            Case 99
                                tvMain.BackColor = Color.Red

                            Case 100
                                tvMain.BackColor = Color.FromArgb(0, 145, 220)
                        End Select
                        tvMain.ForeColor = tvMain.Parent.ForeColor

                    Next
                End If
            Next



        Next

        ' Nodes saved before the rebuild may no longer exist, for example after a delete. The
        ' lookup by key then returns Nothing, and the Try block swallows the resulting exception,
        ' so only surviving nodes are expanded again.
        For i = 0 To alOrderPosList.Count - 1
            Try
                tvOrder.Nodes(alOrderPosList(i)).expand()
            Catch ex As Exception

            End Try

        Next
        ' Positions are restored after their orders, so a position is only reachable when its
        ' order was expanded too.
        For i = 0 To dt.Rows.Count - 1
            Try
                tvOrder.Nodes(dt.Rows(i)!ONo).Nodes(dt.Rows(i)!OPos).expand()
            Catch ex As Exception

            End Try

        Next


        LockWindowUpdate(0)
    End Sub


    Private Sub ShowPlanedOrders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the size and location saved by FormClosed under this form's Name. On the first
        ' open there is no row, and the designer values stay.
        Dim windowPosi() As DataRow = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")

        If windowPosi.Count > 0 Then

            Me.Height = windowPosi(0)("Height")
            Me.Width = windowPosi(0)("Width")

            Me.Location = New Point(windowPosi(0)("X"), windowPosi(0)("Y"))

        End If

        ' Must run before GetPicturelistPNo, which supplies the part images the position nodes use
        ' as keys.
        myOrderManagement.InitOrderManagement()

        Dim tempImageList As ImageList

        tempImageList = myOrderManagement.GetPicturelistPNo()
        Dim Image1 As Image = Bitmap.FromFile("Pictures/Default/Orders.png")
        ' "ProdOrder" and "Service" are the fixed keys genTreeView uses for order icons, so both
        ' must be added before the tree is built.
        tempImageList.Images.Add("ProdOrder", Image1)
        Image1 = Bitmap.FromFile("Pictures/Default/Service.png")
        tempImageList.Images.Add("Service", Image1)

        ' Every image in the list is drawn at 24 by 24 pixels.
        tempImageList.ImageSize = New System.Drawing.Size(24, 24)
        tvOrder.ImageList = tempImageList

        genTreeView()

        ' Only Kein_Zugriff disables the buttons and menu items. Lesen, Schreiben and Admin all
        ' enable them, and any other value leaves them as the designer set them.
        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff
                DisableComponents()
            Case UserRights.Lesen
                EnableComponents()
            Case UserRights.Schreiben
                EnableComponents()
            Case UserRights.Admin
                EnableComponents()
            Case Else

        End Select
    End Sub

    Private Sub DisableComponents()

        bttPlanPos.Enabled = False
        bttWriteOrder.Enabled = False
        bttReload.Enabled = False
        DeleteOrderToolStripMenuItem.Enabled = False
        EnableOrderToolStripMenuItem.Enabled = False

    End Sub
    Private Sub EnableComponents()


        bttPlanPos.Enabled = True
        bttReload.Enabled = True
        bttWriteOrder.Enabled = True
        DeleteOrderToolStripMenuItem.Enabled = True
        EnableOrderToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Enables the order stored in TreeViewONo. Because the tree lists only disabled orders, the
    ''' rebuild removes that order from the view. Main.bDBChanges is raised so other views can
    ''' refresh.
    ''' </summary>
    Private Sub DisableOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableOrderToolStripMenuItem.Click
        Dim command As DbCommand = New DbCommand

        command.Open()
        command.SqlCommand("UPDATE tblOrder SET Enabled = TRUE WHERE ONo=" & TreeViewONo)
        command.Close()

        genTreeView()

        Main.bDBChanges = True

        ' After a rebuild, the first remaining order is selected and focused. An empty tree leaves
        ' nothing selected.
        If tvOrder.Nodes.Count > 0 Then
            Dim t As TreeNode
            t = tvOrder.Nodes(0)
            tvOrder.SelectedNode = t
            tvOrder.Select()
        End If

    End Sub

    ''' <summary>
    ''' A right-click selects the node under the cursor, shows the context menu and climbs to the
    ''' root to find the order number, whatever the node's depth. On empty space GetNodeAt gives
    ''' Nothing, .Parent throws, and the Catch block means no menu appears.
    ''' </summary>
    Private Sub tvOrder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvOrder.MouseDown
        Dim clickedNode As TreeNode = tvOrder.GetNodeAt(e.X, e.Y)


        If e.Button = MouseButtons.Right Then
            Try

                tvOrder.SelectedNode = clickedNode
                If tvOrder.SelectedNode.Parent Is Nothing Then
                    ' ContextMenuStrip.Show returns at once, so TreeViewONo is set before the user
                    ' can pick a menu item.
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))

                    TreeViewONo = tvOrder.SelectedNode.Name.ToString
                    Dim command As DbCommand = New DbCommand
                    command.Open()
                    command.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    command.Close()
                ElseIf tvOrder.SelectedNode.Parent.Parent Is Nothing Then
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))

                    TreeViewONo = tvOrder.SelectedNode.Parent.Name.ToString
                    Dim command As DbCommand = New DbCommand
                    command.Open()
                    command.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    command.Close()
                Else
                    cmTreeView.Show(tvOrder, New Point(e.X, e.Y))

                    TreeViewONo = tvOrder.SelectedNode.Parent.Parent.Name.ToString
                    Dim command As DbCommand = New DbCommand
                    command.Open()
                    command.SqlCommand("SELECT Enabled FROM tblOrder WHERE ONo = " & TreeViewONo)
                    command.Close()
                End If


            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub DeleteOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteOrderToolStripMenuItem.Click
        ' Answering Cancel, or closing the box, returns Cancel and leaves the order untouched.
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete the orders number " & TreeViewONo & " ?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

        If result = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        ElseIf result = Windows.Forms.DialogResult.OK Then

            ' Collapsing first keeps genTreeView from recording the deleted order as expanded.
            tvOrder.Nodes.Item(TreeViewONo.ToString).Collapse()

            Dim myFunctions As New Functions
            myFunctions.deleteSpecOrder(TreeViewONo)
            genTreeView()
            If tvOrder.Nodes.Count > 0 Then
                Dim t As TreeNode
                t = tvOrder.Nodes(0)
                tvOrder.SelectedNode = t
                tvOrder.Select()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Enables every disabled order at once. The rebuild then shows only orders that other sessions
    ''' have added since.
    ''' </summary>
    Private Sub bttWriteOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttWriteOrder.Click
        Dim command As New DbCommand
        command.Open()
        command.SqlCommand("UPDATE tblOrder SET Enabled = True WHERE Enabled=False;")
        command.Close()
        genTreeView()
        Main.bDBChanges = True
        If tvOrder.Nodes.Count > 0 Then
            Dim t As TreeNode
            t = tvOrder.Nodes(0)
            tvOrder.SelectedNode = t
            tvOrder.Select()
        End If
    End Sub

    Private Sub bttReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttReload.Click

        ' Asks for confirmation only when the tree shows at least one order; with an empty tree
        ' the click does nothing.
        If tvOrder.Nodes.Count > 0 Then


            Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete the all Orders?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

            If result = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            ElseIf result = Windows.Forms.DialogResult.OK Then

                Dim myFunctions As New Functions
                ' The currently stored order number is passed along with False. What
                ' deleteAllOrders does with them is decided inside Functions.
                myFunctions.deleteAllOrders(TreeViewONo, False)

                genTreeView()

                If tvOrder.Nodes.Count > 0 Then
                    Dim t As TreeNode
                    t = tvOrder.Nodes(0)
                    tvOrder.SelectedNode = t
                    tvOrder.Select()
                End If

            End If

        End If
    End Sub

    Private Sub ShowDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDetailsToolStripMenuItem.Click

        ' An order node opens the details with 1 as the second argument. A position or sub
        ' position node passes its own Name, which is its OPos.
        If tvOrder.SelectedNode.Parent Is Nothing Then

            With New ShowOrderDetails(TreeViewONo, 1)
                ' TopLevel must be False before the form can be made an MDI child of Main.
                .TopLevel = False
                .MdiParent = Main
                .BringToFront()

                .Show()
            End With

            Main.MenuIconRefresh()

        Else
            With New ShowOrderDetails(TreeViewONo, tvOrder.SelectedNode.Name.ToString)
                .TopLevel = False
                .MdiParent = Main
                .BringToFront()

                .Show()
            End With

            Main.MenuIconRefresh()
        End If

    End Sub

    Private Sub bttPlanPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttPlanPos.Click
        Dim myForm As New PlanningOrders

        ' Modal, so the tree is not rebuilt here; a refresh depends on the change flag and
        ' startLoadData.
        myForm.ShowDialog()
        myForm.Close()
    End Sub

    Private Sub bttExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttExport.Click
        ExportOrders()
    End Sub

    Private Sub ExportOrders()
        Dim path As String

        path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        sfdExport.InitialDirectory = path
        sfdExport.Filter = "(*.xml)|*.xml|(*.csv)|*.csv"
        sfdExport.FileName = "OrderPos"

        If sfdExport.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FileName As String
            FileName = sfdExport.FileName
            ' FilterIndex is 1-based and follows the order of the Filter string: 1 is XML and 2 is
            ' CSV.
            Select Case sfdExport.FilterIndex
                Case 1
                    ExportXML(FileName)
                Case 2
                    ExportCSV(FileName)
                Case Else

            End Select

        End If

    End Sub

    Private Sub ExportXML(ByVal Path As String)

        ' These local tables hide the form fields of the same names. The fields that hold the tree
        ' data stay untouched.
        Dim dsOrders As New DataSet("ExportOrders")
        Dim dtOrder As DataTable
        Dim dtOrderPos As DataTable
        Dim dtSteps As DataTable
        Dim dtParameter As DataTable

        Dim command As DbCommand = New DbCommand


        command.Open()
        ' All four queries select only rows that belong to disabled orders, so the export matches
        ' what the tree shows.
        dtOrder = command.SqlCommand("SELECT tblOrder.* FROM tblOrder WHERE (((tblOrder.Enabled)=False));")
        dtOrderPos = command.SqlCommand("SELECT tblOrderPos.* FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE (((tblOrder.Enabled)=False));")
        dtSteps = command.SqlCommand("SELECT tblStep.* FROM tblStep INNER JOIN tblOrder ON tblStep.ONo = tblOrder.ONo WHERE (((tblOrder.Enabled)=False));")
        dtParameter = command.SqlCommand("SELECT tblStepParameter.* FROM tblStepParameter INNER JOIN tblOrder ON tblStepParameter.ONo = tblOrder.ONo WHERE (((tblOrder.Enabled)=False));")

        command.Close()

        dsOrders.Tables.Add(dtOrder)
        dsOrders.Tables.Add(dtOrderPos)
        dsOrders.Tables.Add(dtSteps)
        dsOrders.Tables.Add(dtParameter)

        ' CreateXmlOrders reads these exact table names back, so they must stay in step with the
        ' import.
        dsOrders.Tables(0).TableName = "Order"
        dsOrders.Tables(1).TableName = "OrderPos"
        dsOrders.Tables(2).TableName = "Steps"
        dsOrders.Tables(3).TableName = "StepsParameter"

        dsOrders.WriteXml(Path)

    End Sub


    Private Sub ExportCSV(ByVal Path As String)

        Dim dtPartsReport As DataTable = New DataTable
        Dim dcCno As DataColumn
        Dim dcONo As DataColumn
        Dim dcOpos As DataColumn
        Dim dcPStart As DataColumn
        Dim dcMainOPos As DataColumn
        Dim dcPno As DataColumn

        'Init Tables
        '----------------------------------------

        'PartsReport Table
        dcONo = New DataColumn("ONo")
        dcONo.DataType = GetType(Int32)
        dcOpos = New DataColumn("OPos")
        dcOpos.DataType = GetType(Int32)
        dcPno = New DataColumn("PNo")
        dcPno.DataType = GetType(Int32)

        dcPStart = New DataColumn("TimeStamp")
        dcPStart.DataType = GetType(DateTime)
        dcPStart.ColumnName = "TimeStamp"
        dcCno = New DataColumn("CNo")
        dcPno.DataType = GetType(Int32)
        dcMainOPos = New DataColumn("MainOPos")
        dcPno.DataType = GetType(Int32)

        dtPartsReport.TableName = "PartsReport"
        dtPartsReport.Columns.Add(dcONo)
        dtPartsReport.Columns.Add(dcOpos)
        dtPartsReport.Columns.Add(dcCno)
        dtPartsReport.Columns.Add(dcPno)
        dtPartsReport.Columns.Add(dcMainOPos)


        dtPartsReport.Columns.Add(dcPStart)


        Dim command As DbCommand = New DbCommand
        command.Open()
        ' Only main positions (MainOPos = 0) of disabled orders are exported.
        Dim dtOrder As DataTable = command.SqlCommand("SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.PlanedStart, tblOrderPos.WPNo, tblOrderPos.PNo, tblOrder.CNo, tblOrderPos.MainOPos FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE (((tblOrder.Enabled)=False) AND ((tblOrderPos.MainOPos)=0));")
        command.Close()
        Dim output As String

        For Each datarow As DataRow In dtOrder.Rows
            ' Rows.Add fills by position, so these values must follow the column order above: ONo,
            ' OPos, CNo, PNo, MainOPos, TimeStamp.
            dtPartsReport.Rows.Add(datarow!ONo, datarow!OPos, datarow!CNo, datarow!PNo, datarow!MainOPos, datarow!PlanedStart)
        Next

        Dim myTools = New Tools
        output = myTools.table_to_csv(dtPartsReport)

        ' False overwrites any existing file instead of appending to it.
        My.Computer.FileSystem.WriteAllText(Path, output.ToString, False)


    End Sub


    Private Sub bttImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttImport.Click

        Dim path As String
        path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        ofdImport.InitialDirectory = path
        ofdImport.Filter = "(*.xml)|*.xml|(*.csv)|*.csv"
        ofdImport.FileName = ""

        If ofdImport.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FileName As String
            Dim command As DbCommand = New DbCommand
            Dim dtMaxTime As DataTable
            Dim MaxPlanedEnd As DateTime
            FileName = ofdImport.FileName
            command.Open()
            ' The latest planned end of any position, newest first, sets the earliest start for
            ' imported XML orders.
            dtMaxTime = command.SqlCommand("SELECT tblOrderPos.PlanedEnd FROM tblOrderPos ORDER BY tblOrderPos.PlanedEnd DESC;")
            command.Close()
            If dtMaxTime.Rows.Count > 0 Then
                ' Imported orders start at the later of that planned end and now. For example, a
                ' latest end of tomorrow 14:00 gives 14:00 tomorrow, and a past end gives Now.
                ' With no positions at all, Now is used as well.
                If dtMaxTime.Rows.Count > 0 And dtMaxTime.Rows(0)("PlanedEnd") > Now Then
                    MaxPlanedEnd = dtMaxTime.Rows(0)("PlanedEnd")
                Else
                    MaxPlanedEnd = Now
                End If
            Else 'if there are no orders
                MaxPlanedEnd = Now
            End If


            Select Case ofdImport.FilterIndex
                Case 1

                    Dim dsAllOrders As New DataSet
                    dsAllOrders.ReadXml(FileName)

                    CreateXmlOrders(dsAllOrders, MaxPlanedEnd)

                Case 2

                    Dim myTools = New Tools
                    Dim dtStruct As DataTable
                    Dim dcONo As DataColumn
                    Dim dtONos As DataTable

                    ' The CSV is read with ';' as separator and needs at least the columns ONo,
                    ' PNo and Count.
                    dtStruct = myTools.csv_to_table(FileName, ";")
                    dcONo = New DataColumn("ONo")
                    dcONo.DataType = GetType(Int32)

                    dtONos = New DataTable
                    dtONos.TableName = "ONos"
                    dtONos.Columns.Add(dcONo)


                    ' Collects each distinct order number once, so rows sharing an ONo become
                    ' positions of one new order.
                    For Each datarow As DataRow In dtStruct.Rows

                        If dtONos.Select("ONo = " & datarow!ONo).Count = 0 Then
                            dtONos.Rows.Add(datarow!ONo)

                        End If

                    Next


                    For Each datarow As DataRow In dtONos.Rows

                        myOrderManagement.calcStartTimes()

                        Dim datastruct As dsNewOrder = New dsNewOrder

                        For Each datarow2 As DataRow In dtStruct.Select("ONo = " & datarow!ONo)

                            ' The next position number is one more than the rows already
                            ' collected. The first part gets 1, and later parts follow after any
                            ' positions the earlier parts added.
                            Dim ii = datastruct.Tables("OrderPos").Rows.Count + 1

                            Dim table = myOrderManagement.GetTablesForPNo(datarow2!PNo, 0, ii, datarow2!Count, Nothing, 0)

                            For Each datarow56 As DataRow In table.Tables("StepParameter").Rows
                                datastruct.Tables("StepParameter").ImportRow(datarow56)
                            Next

                            For Each datarow56 As DataRow In table.Tables("Step").Rows
                                datastruct.Tables("Step").ImportRow(datarow56)
                            Next

                            For Each datarow56 As DataRow In table.Tables("OrderPos").Rows
                                datastruct.Tables("OrderPos").ImportRow(datarow56)
                            Next

                        Next
                        ' Times are calculated from Now, and the order is written under the ONo
                        ' found in the file.
                        datastruct = myOrderManagement.CalculateTimes(datastruct, Now)
                        myOrderManagement.WriteOrders(datastruct, False, datarow!ONo, Now, Now, 0)

                    Next

                Case Else
            End Select
            genTreeView()
        End If
    End Sub

    ''' <summary>
    ''' Writes the exported orders back as new disabled orders with State 0. Each old order number
    ''' is mapped to a fresh one, and its positions, steps and parameters are copied under the new
    ''' number. Every time value is shifted by the same offset.
    ''' </summary>
    Private Sub CreateXmlOrders(ByVal dsOrders As DataSet, ByVal StartTime As DateTime)
        Dim Timestamp As DateTime
        Dim Rows() As DataRow
        Dim Offset As TimeSpan
        Dim OffsetSec As Integer

        Dim command As DbCommand = New DbCommand


        ' Only orders with ONo > 0 take part in finding the earliest start.
        Rows = dsOrders.Tables("Order").Select("ONo > 0", "PlanedStart ASC")
        If Rows.Count > 0 Then
            Timestamp = Rows(0)("PlanedStart")

            ' The offset moves the earliest order start onto StartTime and keeps the spacing
            ' between all times. For example, an earliest start of 08:00 and a StartTime of 10:30
            ' give OffsetSec 9000, so a position at 09:15 becomes 11:45.
            Offset = StartTime - Timestamp
            OffsetSec = Offset.TotalSeconds

            Dim newOrderNumber As Integer
            Dim oldOrderNumber As Integer = 0

            command.Open()
            For Each DR As DataRow In dsOrders.Tables("Order").Rows
                oldOrderNumber = DR("ONo")
                ' The number comes from the shared counter in Main.dtConfigONo. The counter then
                ' advances by Step, or wraps to minONo when the next value would reach maxONo or
                ' NextONo is below minONo. For example, with min 1000, max 2000 and step 1,
                ' NextONo 1999 is used and the next order gets 1000.
                newOrderNumber = Main.dtConfigONo.Rows(0)("NextONo")
                If Main.dtConfigONo.Rows(0)("NextONo") + Main.dtConfigONo.Rows(0)("Step") < Main.dtConfigONo.Rows(0)("maxONo") And Main.dtConfigONo.Rows(0)("NextONo") >= Main.dtConfigONo.Rows(0)("minONo") Then
                    Main.dtConfigONo.Rows(0)("NextONo") = Main.dtConfigONo.Rows(0)("NextONo") + Main.dtConfigONo.Rows(0)("Step")
                Else
                    Main.dtConfigONo.Rows(0)("NextONo") = Main.dtConfigONo.Rows(0)("minONo")
                End If


                Dim TimestampOrder As DateTime = DR("PlanedStart")
                TimestampOrder = TimestampOrder.AddSeconds(OffsetSec)
                Dim TimestampEndOrder As DateTime = DR("PlanedEnd")
                TimestampEndOrder = TimestampEndOrder.AddSeconds(OffsetSec)
                Dim TimestampReleaseOrder As DateTime = DR("Release")
                TimestampReleaseOrder = TimestampReleaseOrder.AddSeconds(OffsetSec)

                ' Dates are joined into the SQL as text in the current culture's default format,
                ' and the new order is stored with Enabled False.
                command.SqlCommand("INSERT INTO tblOrder(ONo, PlanedStart, PlanedEnd, CNo, State, Enabled, Release) " & "VALUES(" & newOrderNumber & ", '" & TimestampOrder & "', '" & TimestampEndOrder & "', " & SqlNumber(DR("CNo")) & ", 0, " & False & ",  '" & TimestampReleaseOrder & "'  )")

                ' Child rows are found by the old order number from the file and inserted under
                ' the new one.
                For Each DR1 As DataRow In dsOrders.Tables("OrderPos").Select("ONo =" & oldOrderNumber)

                    TimestampOrder = DR1("PlanedStart")
                    TimestampOrder = TimestampOrder.AddSeconds(OffsetSec)
                    TimestampEndOrder = DR1("PlanedEnd")
                    TimestampEndOrder = TimestampEndOrder.AddSeconds(OffsetSec)
                    ' State and WONo are reset to 0. All other position values are copied through
                    ' SqlNumber.
                    command.SqlCommand("INSERT INTO tblOrderPos(ONo, OPos, PlanedStart, PlanedEnd, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo, subOrderBlocked) " & "VALUES(" & newOrderNumber & ", " & SqlNumber(DR1("OPos")) & ", '" & TimestampOrder & "', '" & TimestampEndOrder & "', " & SqlNumber(DR1("WPNo")) & ", " & SqlNumber(DR1("StepNo")) & ", " & SqlNumber(DR1("MainOPos")) & ", 0, " & SqlNumber(DR1("ResourceID")) & ", " & SqlNumber(DR1("OpNo")) & ", 0, " & SqlNumber(DR1("PNo")) & ", " & SqlNumber(DR1("subOrderBlocked")) & ")")
                Next

                For Each DR2 As DataRow In dsOrders.Tables("Steps").Select("ONo =" & oldOrderNumber)
                    TimestampOrder = DR2("PlanedStart")
                    TimestampOrder = TimestampOrder.AddSeconds(OffsetSec)
                    TimestampEndOrder = DR2("PlanedEnd")
                    TimestampEndOrder = TimestampEndOrder.AddSeconds(OffsetSec)
                    ' Single quotes in Description are doubled so the text stays one SQL literal.
                    command.SqlCommand("INSERT INTO tblStep(WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, OpNoType, ResourceID, TransportTime, ErrorStep) " & "VALUES(" & SqlNumber(DR2("WPNo")) & ", " & SqlNumber(DR2("StepNo")) & ", " & newOrderNumber & ", " & SqlNumber(DR2("OPos")) & ", '" & Replace(DR2("Description").ToString, "'", "''") & "', " & SqlNumber(DR2("OpNo")) & ", " & SqlNumber(DR2("NextStepNo")) & ", " & SqlNumber(DR2("FirstStep")) & ", " & SqlNumber(DR2("ErrorStepNo")) & ", " & SqlNumber(DR2("NewPNo")) & ", '" & TimestampOrder & "', '" & TimestampEndOrder & "' , " & SqlNumber(DR2("OpNoType")) & ", " & SqlNumber(DR2("ResourceID")) & ", " & SqlNumber(DR2("TransportTime")) & ", " & SqlNumber(DR2("ErrorStep")) & ")")
                Next

                For Each DR3 As DataRow In dsOrders.Tables("StepsParameter").Select("ONo =" & oldOrderNumber)

                    ' Parameters carry no times, so only the order number changes.
                    command.SqlCommand("INSERT INTO tblStepparameter(WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) " & "VALUES(" & SqlNumber(DR3("WPNo")) & ", " & SqlNumber(DR3("StepNo")) & ", " & newOrderNumber & ", " & SqlNumber(DR3("OPos")) & ", " & SqlNumber(DR3("ParameterNo")) & ", " & SqlNumber(DR3("Parameter")) & ")")

                Next
            Next
            command.Close()

        End If
    End Sub

    ''' <summary>
    ''' Formats a value for an SQL VALUES list. Nothing, DBNull and blank text give NULL.
    ''' Text that parses as Boolean comes back as True or False. Anything else is read and written
    ''' as a decimal in the invariant culture, so 1.5 stays "1.5" and "1e3" becomes "1000".
    ''' Non-numeric text makes Decimal.Parse throw.
    ''' </summary>
    Private Function SqlNumber(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return "NULL"
        Dim s As String = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture).Trim()
        If s = "" Then Return "NULL"
        Dim flag As Boolean
        If Boolean.TryParse(s, flag) Then Return flag.ToString()
        Return Decimal.Parse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Saves this form's size and location for the next Load.
    ''' </summary>
    Private Sub ShowPlanedOrders_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim windowPosi() As DataRow = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")

        If windowPosi.Count = 0 Then
            ' Rows.Add fills by position, so the values must follow the column order of
            ' dtWindowsPos: Name, Height, Width, X, Y.
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            windowPosi(0)("Height") = Me.Size.Height
            windowPosi(0)("Width") = Me.Size.Width
            windowPosi(0)("X") = Me.Location.X
            windowPosi(0)("Y") = Me.Location.Y

        End If
    End Sub
End Class
