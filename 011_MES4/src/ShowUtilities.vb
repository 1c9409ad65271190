''' <summary>
''' Lists utility parts, meaning part types 9 up to 19 from tblPartsType and tblParts, in a tree
''' grouped by type, and shows their instances (boxes, carriers or pallets) in an upper grid and the
''' positions of the chosen box or pallet in a lower grid. Selecting a part node runs LoadData,
''' which binds dgvUtility; a selection change there runs the positions query that fills
''' dgvPositions. Right-click handlers store the clicked row's type, part number, ID, order and
''' order position in shared fields, which the context-menu click handlers then read, so a
''' right-click must come before those menu actions. Edit dialogs open modally, after which LoadData
''' re-reads and the earlier row selection is restored by index. Window size and position are
''' restored from Main.dtWindowsPos on load and written back on closing.
''' </summary>
Public Class ShowUtilities
    ''' <summary>
    ''' Type/Description rows that become the root nodes; dtUtilitiesParts holds every part of those
    ''' types, used for the child nodes and for the part's own picture in LoadData.
    ''' </summary>
    Private dtUtilities As DataTable
    Private dtUtilitiesParts As DataTable
    ''' <summary>
    ''' Each table holds the latest query result for its kind; the right-click and edit handlers
    ''' index them by grid row index, which matches because the grid is bound to the same table and
    ''' sorting is turned off.
    ''' </summary>
    Private dtBox As DataTable = Nothing
    Private dtPallet As DataTable = Nothing
    Private dtCarrier As DataTable = Nothing
    ''' <summary>
    ''' Positions of the selected box or pallet, bound to dgvPositions and indexed by its row index
    ''' in the position handlers.
    ''' </summary>
    Private dtPositions As DataTable = Nothing
    ''' <summary>
    ''' These five fields are written by the two MouseDown handlers and read by the Clear, Order
    ''' details, Edit and Fill menu handlers.
    ''' </summary>
    Private selectID As Integer
    Private selectType As Integer
    Private selectPNo As Integer
    Private SelectONo As Integer
    Private SelectOPos As Integer

    ''' <summary>
    ''' Entries in dtWindowsPos are keyed by the form's Name, the same key FormClosing writes under.
    ''' </summary>
    Private Sub ShowUtilities_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Formgröße/position übernehmen
        Dim rowsWindowPos() As DataRow = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        ' With no saved entry, the form keeps its designer size and location.
        If rowsWindowPos.Count > 0 Then
            Me.Height = rowsWindowPos(0)("Height")
            Me.Width = rowsWindowPos(0)("Width")
            Me.Location = New Point(rowsWindowPos(0)("X"), rowsWindowPos(0)("Y"))
        End If

        genTreeview()

        'user rights
        Select Case Main.ActualUserRights
            Case UserRights.VIEWER
                DisableComponents()
            Case UserRights.OPERATOR
                EnableComponents()
            Case UserRights.EDITOR
                EnableComponents()
            Case UserRights.ADMIN
                EnableComponents()
        End Select
    End Sub

    ''' <summary>
    ''' Focuses a given utility from outside: it selects the child node whose Name equals the part
    ''' number under the root whose Name equals the type, then selects the grid row whose first cell
    ''' equals the ID. An ID of 0 or less does nothing. Example: selectUtil(3, 9, 25) expands root
    ''' "9", selects child "25" and then selects the box row with BoxID 3.
    ''' </summary>
    Public Sub selectUtil(getUtilityId As Integer, getUtilityType As Integer, getUtilityPNo As Integer)
        If getUtilityId > 0 Then
            'select node of treeview
            For Each Node As TreeNode In tvUtilitys.Nodes
                ' Node names are the numeric Type and PNo strings set in genTreeview, so CDbl
                ' turns them back into numbers for the comparison.
                If CDbl(Node.Name) = getUtilityType Then
                    For Each NodeSub As TreeNode In Node.Nodes
                        If CDbl(NodeSub.Name) = getUtilityPNo Then
                            Node.Expand()
                            ' Setting SelectedNode raises AfterSelect, which runs LoadData, so
                            ' dgvUtility already holds this part's rows when the loop below
                            ' searches it.
                            tvUtilitys.SelectedNode = NodeSub
                            ' Exit For leaves only the inner loop; the outer loop still checks the
                            ' remaining root nodes.
                            Exit For
                        End If
                    Next
                End If
            Next

            'select row of datagridview
            Dim countRow As Integer = 0
            For Each DGVRow As DataGridViewRow In dgvUtility.Rows
                ' Cell 0 is the bound ID column (BoxID, CarrierID or PalletID) for every utility
                ' type.
                If DGVRow.Cells(0).Value = getUtilityId Then
                    'selektiere row
                    DGVRow.Selected = True
                    Exit For
                End If
                countRow += 1
            Next
        End If

    End Sub

    Private Sub DisableComponents()
        ClearToolStripMenuItem.Enabled = False
        EditToolStripMenuItem1.Enabled = False
    End Sub

    Private Sub EnableComponents()

        ClearToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds the two-level tree: one root per type and, under it, one child per part of that type
    ''' sorted by part number. Root nodes are keyed by Type and child nodes by PNo, and the rest of
    ''' the form reads these keys back as numbers.
    ''' </summary>
    Private Sub genTreeview()
        'load parts from database
        Dim cmd As DbCommand = New DbCommand

        ' Both tables are read in one open connection and kept in fields; only in-memory filtering
        ' follows.
        cmd.Open()
        dtUtilities = cmd.SqlCommand("SELECT Type, Description FROM tblPartsType WHERE Type>=9 and Type < 20")
        dtUtilitiesParts = cmd.SqlCommand("SELECT * FROM tblParts WHERE Type>=9 and Type < 20")
        cmd.Close()

        ' Clearing first keeps a repeated call from duplicating nodes.
        tvUtilitys.Nodes.Clear()

        'Alle Knoten erzeugen
        Dim Desc, Type As String
        For Each tabrow As DataRow In dtUtilities.Rows
            Desc = tabrow.Item("Description")
            Type = tabrow.Item("Type")
            tvUtilitys.Nodes.Add(Type, Desc, 1, 1)
        Next

        For Each Node As TreeNode In tvUtilitys.Nodes
            ' DataTable.Select filters in memory and sorts by the second argument; for root "9" it
            ' returns every part row with Type 9 in ascending PNo order.
            Dim FindPartRows As DataRow() = dtUtilitiesParts.Select("Type =" & Node.Name, "PNo ASC")
            For Each row As DataRow In FindPartRows
                ' Child text reads like "25 | description", while the key stays the bare PNo.
                Dim FullDesc As String = (row("PNo") & " | " & row("Description"))
                Dim PNo As String = row("PNo")
                Node.Nodes.Add(PNo, FullDesc, 3, 3)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only child nodes (parts) have a parent, so only they load data; selecting a type root leaves
    ''' the upper grid without columns.
    ''' </summary>
    Private Sub tvUtilitys_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvUtilitys.AfterSelect
        dgvUtility.Columns.Clear()
        If Not tvUtilitys.SelectedNode.Parent Is Nothing Then
            ' Node names are strings and are converted to LoadData's Integer parameters, the part
            ' number first and the type second.
            LoadData(tvUtilitys.SelectedNode.Name, tvUtilitys.SelectedNode.Parent.Name)
        Else
            dgvUtility.Columns.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the grid when Main has set bDbChangeUtility, keeping the selected row and the
    ''' scroll offset. It needs a selected cell and a selected part node. Clearing the flag at the
    ''' end makes later calls do nothing until it is set again.
    ''' </summary>
    Public Sub autoReload()
        If Main.bDbChangeUtility Then
            Dim selectedColumn As Integer = dgvUtility.SelectedCells(0).ColumnIndex
            Dim selectedRow As Integer = dgvUtility.SelectedCells(0).RowIndex
            Dim firstRow As Integer = dgvUtility.FirstDisplayedScrollingRowIndex 'save scroll position
            LoadData(tvUtilitys.SelectedNode.Name, tvUtilitys.SelectedNode.Parent.Name) 're-read data
            'select last selected row
            dgvUtility.Rows(selectedRow).Selected = True
            dgvUtility.FirstDisplayedScrollingRowIndex = firstRow
            Main.bDbChangeUtility = False
        End If
    End Sub

    ''' <summary>
    ''' Fills dgvUtility for one utility part: it binds the type-specific query, adds an image
    ''' column, and for boxes and pallets a Resource column, then fills those unbound cells row by
    ''' row. It ends by showing the part's picture in pbPart. Type values other than 9, 10 and 11
    ''' bind nothing.
    ''' </summary>
    Private Sub LoadData(PNo As Integer, Type As Integer)
        'get data from database
        Dim cmd As DbCommand = New DbCommand
        cmd.Open()
        ' All buffer positions with their resource names, read once and searched in memory per row
        ' below instead of querying for each row.
        Dim dtBuffer As DataTable = cmd.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.BoxID, tblBufferPos.PalletID, tblResource.ResourceName FROM tblResource INNER JOIN tblBufferPos ON tblResource.ResourceID = tblBufferPos.ResourceId;")

        ' The utility part's own tblParts row, used as the fallback picture and for pbPart; the
        ' code reads its first element, so PNo has to be among the loaded parts.
        Dim FindPartRows As DataRow() = dtUtilitiesParts.Select("PNo=" & PNo)
        dgvUtility.Columns.Clear()

        Select Case Type
            Case 9 'box
                ' Bound columns here are BoxID, ONo and Picture (index 2); the added "filled"
                ' column becomes index 3.
                dtBox = cmd.SqlCommand("SELECT tblBox.BoxID, tblBox.ONo, tblParts.Picture FROM (tblBoxDef INNER JOIN tblBox ON tblBoxDef.BoxPNo = tblBox.BoxPNo) INNER JOIN tblParts ON tblBoxDef.BoxPNo = tblParts.PNo WHERE (((tblBoxDef.BoxPNo)=" & PNo & ")) Order By tblBox.BoxID;")
                ' Added to the table before binding so the grid shows it as a normal bound column.
                dtBox.Columns.Add("filled", GetType(String))
                dgvUtility.DataSource = dtBox
                dgvUtility.Columns(2).Visible = False 'hide image col

                Dim BoxPNo As Integer = tvUtilitys.SelectedNode.Name
                ' Counts all positions of box ID 1 of this box part; that count is used as the
                ' total for every box of the part.
                Dim tempDt As DataTable = cmd.SqlCommand("SELECT Count(tblBoxPos.BoxPos) AS AnzahlvonBoxPos FROM tblBoxPos GROUP BY tblBoxPos.BoxPNo, tblBoxPos.BoxId HAVING (((tblBoxPos.BoxPNo)=" & BoxPNo & ") AND ((tblBoxPos.BoxId)=1));")
                For Each dr As DataRow In dtBox.Rows
                    ' Counts only the occupied positions (PNo > 0) of this box; with 3 occupied
                    ' and a total of 8 from box 1 the cell reads "3/8".
                    Dim dtBoxPos As DataTable = cmd.SqlCommand("SELECT Count(tblBoxPos.BoxPos) AS AnzahlvonBoxPos FROM tblBoxPos WHERE (((tblBoxPos.PNo)>0)) GROUP BY tblBoxPos.BoxPNo, tblBoxPos.BoxId HAVING (((tblBoxPos.BoxPNo)=" & BoxPNo & ") AND ((tblBoxPos.BoxId)=" & dr.Item(0) & "));")

                    ' No row from the grouped query means the box has no occupied position.
                    If dtBoxPos.Rows.Count > 0 Then
                        'filled/tempDt
                        dr.Item("filled") = dtBoxPos(0)("AnzahlvonBoxPos").ToString & "/" & tempDt(0)("AnzahlvonBoxPos")
                    Else
                        ' If box 1 has no positions, tempDt has no rows and tempDt(0) throws,
                        ' which the Catch turns into "0/0".
                        Try
                            'filled /tempDt
                            dr.Item("filled") = "0/" & tempDt(0)("AnzahlvonBoxPos")
                        Catch ex As Exception
                            dr.Item("filled") = "0/0"
                        End Try

                    End If
                Next
            Case 10 'carrier
                ' Bound columns are CarrierID, ONo, OPos, PNo and Picture (index 4); Picture comes
                ' from the part loaded on the carrier, and the inner join leaves out carriers
                ' whose PNo has no tblParts row.
                dtCarrier = cmd.SqlCommand("SELECT tblCarrier.CarrierID, tblCarrier.ONo, tblCarrier.OPos, tblCarrier.PNo, tblParts.Picture FROM (tblCarrierDef INNER JOIN tblCarrier ON tblCarrierDef.CarrierTypeID = tblCarrier.CarrierTypeID) INNER JOIN tblParts ON tblCarrier.PNo = tblParts.PNo WHERE (((tblCarrierDef.PNo)=" & PNo & ")) Order By tblCarrier.CarrierID;")
                dgvUtility.DataSource = dtCarrier
                dgvUtility.Columns(4).Visible = False 'hide image col
            Case 11 'pallet
                ' Same column layout as carriers: PalletID, ONo, OPos, PNo and Picture at index 4,
                ' joined on the pallet's loaded part.
                dtPallet = cmd.SqlCommand("SELECT tblPallet.PalletID, tblPallet.ONo, tblPallet.OPos, tblPallet.PNo, tblParts.Picture FROM (tblPalletDef INNER JOIN tblPallet ON tblPalletDef.PalletPNo = tblPallet.PalletPNo) INNER JOIN tblParts ON tblPallet.PNo = tblParts.PNo WHERE (((tblPalletDef.PalletPNo)=" & PNo & ")) ORDER BY tblPallet.PalletID;")
                dgvUtility.DataSource = dtPallet
                dgvUtility.Columns(4).Visible = False 'hide image col
        End Select

        'Image
        Dim dgvImageColumn As New DataGridViewImageColumn
        dgvImageColumn.ImageLayout = DataGridViewImageCellLayout.Zoom
        dgvImageColumn.HeaderText = "Image"
        dgvImageColumn.Name = "MyImageColumn"
        dgvUtility.Columns.Add(dgvImageColumn)

        ' Unbound cells are filled by position; iRowNo walks the grid in the same order as the
        ' bound table's rows.
        Dim iRowNo As Integer = 0

        Try

            Select Case Type
                Case 9 'box
                    Dim dgvTextBoxColumnResource As New DataGridViewTextBoxColumn
                    dgvTextBoxColumnResource.HeaderText = "Resource"
                    dgvTextBoxColumnResource.Name = "Resource"
                    dgvUtility.Columns.Add(dgvTextBoxColumnResource)

                    For Each tabrow As DataRow In dtBox.Rows
                        'find resource
                        Dim BoxId, BoxPNo, ResId, BufNo, BufPos As Integer
                        Dim foundRows As DataRow()
                        Dim strResource As String = "not defined"
                        BoxId = tabrow.Item("BoxId")
                        ' The box part number is the key searched in tblBufferPos.PNo, together
                        ' with the BoxID.
                        BoxPNo = PNo
                        ResId = 0
                        BufNo = 0
                        BufPos = 0
                        If BoxPNo > 0 Then
                            ' Only the first matching buffer position is shown.
                            foundRows = dtBuffer.Select("BoxId = " & BoxId & " AND PNo= " & BoxPNo)
                            If foundRows.Count > 0 Then
                                'is resource known?
                                ResId = foundRows(0)("ResourceId")
                                strResource = foundRows(0)("ResourceName")
                                BufNo = foundRows(0)("BufNo")
                                BufPos = foundRows(0)("BufPos")
                                ' Column 5 is the Resource column; the tooltip adds the resource
                                ' ID, buffer number and buffer position.
                                dgvUtility.Rows(iRowNo).Cells(5).ToolTipText = ResId & " | " & strResource & vbNewLine & "BufNo: " & BufNo & vbNewLine & "BufPos: " & BufPos
                            Else
                                strResource = "not defined"
                            End If
                        End If
                        dgvUtility.Rows(iRowNo).Cells(5).Value = strResource
                        ' Picture is the box part's image path; an empty value falls back to the
                        ' default image, a path relative to the working directory.
                        If Not tabrow("Picture").ToString = "" Then
                            Dim PicFile As String = tabrow("Picture")
                            ' Image.FromFile throws when the file cannot be loaded; the outer
                            ' Catch then shows the message and the remaining rows stay unfilled.
                            Dim i As Image = Image.FromFile(PicFile)
                            dgvUtility.Rows(iRowNo).Cells(4).Value = i
                        Else
                            Dim Pic As Image = Image.FromFile("Pictures/Default/empty.png")
                            dgvUtility.Rows(iRowNo).Cells(4).Value = Pic
                        End If
                        iRowNo += 1
                    Next
                Case 10 'carrier
                    For Each tabrow As DataRow In dtCarrier.Rows
                        ' For carriers, the loaded part's picture is shown; an empty value falls
                        ' back to the carrier part's own picture.
                        If Not tabrow("Picture").ToString = "" Then
                            Dim path As String = tabrow("Picture")
                            Dim i As Image = Image.FromFile(path)
                            dgvUtility.Rows(iRowNo).Cells(5).Value = i
                        Else
                            Dim img As Image = Image.FromFile(FindPartRows(0).Item("Picture"))
                            dgvUtility.Rows(iRowNo).Cells(5).Value = img
                        End If
                        iRowNo += 1
                    Next
                Case 11 'pallet
                    'Spalte Resource einfügen
                    Dim dgvTextBoxColumnResource As New DataGridViewTextBoxColumn
                    dgvTextBoxColumnResource.HeaderText = "Resource"
                    dgvTextBoxColumnResource.Name = "Resource"
                    dgvUtility.Columns.Add(dgvTextBoxColumnResource)

                    For Each tabrow As DataRow In dtPallet.Rows
                        'find resource
                        Dim PalletId, PalletPNo, ResId, BufNo, BufPos As Integer
                        Dim foundRows As DataRow()
                        Dim strResource As String = "not defined"
                        PalletId = tabrow("PalletId")
                        ' Unlike the box case, the key is the pallet row's own PNo column, so a
                        ' pallet with PNo 0 skips the lookup and stays "not defined".
                        PalletPNo = tabrow("PNo")
                        ResId = 0
                        BufNo = 0
                        BufPos = 0
                        If PalletPNo > 0 Then
                            foundRows = dtBuffer.Select("PalletId = " & PalletId & " AND PNo= " & PalletPNo)
                            ' With no match, foundRows(0) throws; the empty Catch leaves the
                            ' defaults, "not defined" and no tooltip.
                            Try
                                'is resource known?
                                ResId = foundRows(0)("ResourceId")
                                BufNo = foundRows(0)("BufNo")
                                BufPos = foundRows(0)("BufPos")
                                strResource = foundRows(0)("ResourceName")
                                dgvUtility.Rows(iRowNo).Cells(6).ToolTipText = ResId & " | " & strResource & vbNewLine & "BufNo: " & BufNo & vbNewLine & "BufPos: " & BufPos
                            Catch ex As Exception

                            End Try
                        End If
                        ' Column 6 is the Resource column, placed after the image column at 5.
                        dgvUtility.Rows(iRowNo).Cells(6).Value = strResource
                        If Not tabrow("Picture").ToString = "" Then
                            Dim path As String = tabrow("Picture")
                            Dim i As Image = Image.FromFile(path)
                            dgvUtility.Rows(iRowNo).Cells(5).Value = i
                        Else
                            Dim img As Image = Image.FromFile(FindPartRows(0).Item("Picture"))
                            dgvUtility.Rows(iRowNo).Cells(5).Value = img
                        End If
                        iRowNo += 1
                    Next
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Reassigning only when the path differs keeps the picture box from reloading the same
        ' image on each refresh.
        If Not pbPart.ImageLocation = FindPartRows(0).Item("Picture") Then
            pbPart.ImageLocation = FindPartRows(0).Item("Picture")
        End If
        cmd.Close()

        ' Sorting stays off because the handlers map grid row indices directly onto dtBox,
        ' dtCarrier and dtPallet rows.
        For Each column As DataGridViewColumn In dgvUtility.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub

    ''' <summary>
    ''' Loads the positions of the selected box or pallet into dgvPositions; for carriers the lower
    ''' grid is only cleared. The Disposing check skips this while the form is torn down. Any
    ''' exception, including having no selected cell, is swallowed and leaves the positions grid
    ''' cleared.
    ''' </summary>
    Private Sub dgvUtility_SelectionChanged(sender As Object, e As EventArgs) Handles dgvUtility.SelectionChanged
        If Not Disposing AndAlso Not tvUtilitys.SelectedNode.Parent Is Nothing Then
            Dim db As New DbCommand
            Dim iPNo As Integer = tvUtilitys.SelectedNode.Name
            Dim iType As Integer = tvUtilitys.SelectedNode.Parent.Name
            Try
                dgvPositions.Columns.Clear()
                Dim iColumn As Integer = dgvUtility.SelectedCells(0).ColumnIndex
                Dim iRow As Integer = dgvUtility.SelectedCells(0).RowIndex
                ' Cell 0 holds the BoxID or PalletID of the selected row.
                Dim iId As Integer = dgvUtility.Rows(iRow).Cells(0).Value

                db.Open()
                Select Case iType
                    Case 9 'box
                        ' Columns BoxPos, ONo, OPos, PNo and Picture; the inner join on the
                        ' position's PNo leaves out positions whose PNo has no tblParts row.
                        dtPositions = db.SqlCommand("SELECT tblBoxPos.BoxPos, tblBoxPos.ONo, tblBoxPos.OPos, tblBoxPos.PNo, tblParts.Picture FROM tblParts INNER JOIN (tblBoxDef INNER JOIN tblBoxPos ON tblBoxDef.BoxPNo = tblBoxPos.BoxPNo) ON tblParts.PNo = tblBoxPos.PNo WHERE (((tblBoxPos.BoxId)=" & iId & ") AND ((tblBoxDef.BoxPNo)=" & iPNo & ")) ORDER BY tblBoxPos.BoxPos;")
                        dgvPositions.DataSource = dtPositions
                        dgvPositions.Columns(4).Visible = False
                    Case 11 'pallet
                        dtPositions = db.SqlCommand("SELECT tblPalletPos.PalletPos, tblPalletPos.ONo, tblPalletPos.OPos, tblPalletPos.PNo, tblParts.Picture FROM (tblPalletPos INNER JOIN (tblPalletDef INNER JOIN tblPallet ON tblPalletDef.PalletPNo = tblPallet.PalletPNo) ON (tblPalletPos.PalletPNo = tblPallet.PalletPNo) AND (tblPalletPos.PalletID = tblPallet.PalletID)) INNER JOIN tblParts ON tblPalletPos.PNo = tblParts.PNo WHERE (((tblPalletDef.PalletPNo)=" & iPNo & ") AND ((tblPalletPos.PalletID)=" & iId & ")) ORDER BY tblPalletPos.PalletPos;")
                        dgvPositions.DataSource = dtPositions
                        dgvPositions.Columns(4).Visible = False 'hide image col

                        ' For pallets only the position number, PNo and image stay visible.
                        dgvPositions.Columns(1).Visible = False
                        dgvPositions.Columns(2).Visible = False
                End Select

                ' Carriers have no position table, so no image column is added for them.
                If Not iType = 10 Then '10 = carrier
                    'Image
                    Dim dgvImageColumn As New DataGridViewImageColumn
                    dgvImageColumn.ImageLayout = DataGridViewImageCellLayout.Zoom
                    dgvImageColumn.HeaderText = "Image"
                    dgvImageColumn.Name = "MyImageColumn"
                    dgvPositions.Columns.Add(dgvImageColumn)

                    Dim iRowNo As Integer = 0
                    Select Case iType

                        Case 9 'box
                            For Each tabrow As DataRow In dtPositions.Rows
                                If Not tabrow("Picture").ToString = "" Then
                                    Dim path As String = tabrow("Picture")
                                    Dim i As Image = Image.FromFile(path)
                                    dgvPositions.Rows(iRowNo).Cells(5).Value = i
                                Else
                                    Dim img As Image = Image.FromFile("Pictures/Default/empty.png")
                                    dgvPositions.Rows(iRowNo).Cells(5).Value = img
                                End If
                                iRowNo += 1
                            Next
                        Case 11 'pallet
                            For Each tabrow As DataRow In dtPositions.Rows
                                If Not tabrow("Picture").ToString = "" Then
                                    Dim path As String = tabrow("Picture")
                                    Dim i As Image = Image.FromFile(path)
                                    dgvPositions.Rows(iRowNo).Cells(5).Value = i
                                Else
                                    Dim img As Image = Image.FromFile("Pictures/Default/empty.png")
                                    dgvPositions.Rows(iRowNo).Cells(5).Value = img
                                End If
                                iRowNo += 1
                            Next
                    End Select
                End If

                db.Close()
            Catch ex As Exception
            End Try
            ' Sorting stays off because the position handlers index dtPositions by grid row index.
            For Each column As DataGridViewColumn In dgvPositions.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Else
            dgvPositions.Columns.Clear()
        End If

    End Sub

    ''' <summary>
    ''' A right-click first makes the clicked cell current, so it selects the row just as a
    ''' left-click does, and then records that row's ID, order and order position for the context
    ''' menu. It reads SelectedRows(0), so it relies on a cell selection also selecting its whole
    ''' row.
    ''' </summary>
    Private Sub dgvUtility_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvUtility.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim HTI As DataGridView.HitTestInfo = dgvUtility.HitTest(e.X, e.Y)
            If HTI.Type = DataGridViewHitTestType.Cell Then
                dgvUtility.CurrentCell = dgvUtility(HTI.ColumnIndex, HTI.RowIndex)
                dgvUtility.CurrentCell.Selected = True

                ' The type and part number come from the tree, because the grid rows do not carry
                ' them.
                selectPNo = tvUtilitys.SelectedNode.Name
                selectType = tvUtilitys.SelectedNode.Parent.Name

                Select Case selectType

                    Case 9 'box
                        selectID = dtBox.Rows(dgvUtility.SelectedRows(0).Index)(0)
                        SelectONo = dtBox.Rows(dgvUtility.SelectedRows(0).Index)("ONo")
                        ' Boxes have no order position; a 0 here makes Order details open position
                        ' 1.
                        SelectOPos = 0

                        ' Fill is offered only for boxes, and only to rights above VIEWER.
                        Select Case Main.ActualUserRights
                            Case UserRights.VIEWER
                                FillToolStripMenuItem.Enabled = False
                            Case UserRights.OPERATOR
                                FillToolStripMenuItem.Enabled = True
                            Case UserRights.EDITOR
                                FillToolStripMenuItem.Enabled = True
                            Case UserRights.ADMIN
                                FillToolStripMenuItem.Enabled = True
                        End Select

                    Case 10 'carrier
                        selectID = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)(0)
                        SelectONo = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)("ONo")
                        SelectOPos = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)("OPos")

                        FillToolStripMenuItem.Enabled = False

                    Case 11 'pallet
                        selectID = dtPallet.Rows(dgvUtility.SelectedRows(0).Index)(0)
                        SelectONo = dtPallet.Rows(dgvUtility.SelectedRows(0).Index)("ONo")
                        SelectOPos = dtPallet.Rows(dgvUtility.SelectedRows(0).Index)("OPos")

                        FillToolStripMenuItem.Enabled = False
                End Select

                ' ONo 0 means no order is assigned, so there are no order details to show.
                If SelectONo > 0 Then
                    OrderDetailsToolStripMenuItem.Enabled = True
                Else
                    OrderDetailsToolStripMenuItem.Enabled = False
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the order and part data of the utility stored by the last right-click. For boxes and
    ''' pallets their position rows are reset as well, and a box is also marked as not full. A
    ''' carrier is matched by CarrierID alone. The grid is not re-read here; instead Main.bDBChanges
    ''' is set.
    ''' </summary>
    Private Sub ClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearToolStripMenuItem.Click
        Dim db As New DbCommand
        db.Open()
        Select Case selectType
            Case 9 'box
                db.SqlCommand("UPDATE tblBox INNER JOIN tblBoxPos ON (tblBox.BoxID = tblBoxPos.BoxId) AND (tblBox.BoxPNo = tblBoxPos.BoxPNo) SET tblBox.ONo = 0, tblBoxPos.ONo = 0, tblBoxPos.OPos = 0, tblBoxPos.PNo = 0, tblBox.[Full] = False WHERE (((tblBox.BoxPNo)=" & selectPNo & ") AND ((tblBox.BoxID)=" & selectID & "));")
            Case 10 'carrier
                db.SqlCommand("UPDATE tblCarrier SET tblCarrier.ONo = 0, tblCarrier.OPos = 0, tblCarrier.PNo = 0 WHERE (((tblCarrier.CarrierID)=" & selectID & "));")
            Case 11 'pallet
                db.SqlCommand("UPDATE tblPalletPos INNER JOIN tblPallet ON (tblPallet.PalletID = tblPalletPos.PalletID) AND (tblPalletPos.PalletPNo = tblPallet.PalletPNo) SET tblPallet.ONo = 0, tblPallet.OPos = 0, tblPallet.PNo = 0, tblPalletPos.ONo = 0, tblPalletPos.OPos = 0, tblPalletPos.PNo = 0 WHERE (((tblPallet.PalletPNo)=" & selectPNo & ") AND ((tblPallet.PalletID)=" & selectID & "));")
        End Select
        db.Close()
        Main.bDBChanges = True
    End Sub

    ''' <summary>
    ''' Opens order details as an MDI child of Main; an order position of 0 (boxes) is shown as
    ''' position 1.
    ''' </summary>
    Private Sub OrderDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OrderDetailsToolStripMenuItem.Click
        If SelectOPos = 0 Then
            Dim frmOD = New ShowOrderDetails(SelectONo, 1)
            frmOD.TopLevel = False
            frmOD.MdiParent = Main
            frmOD.BringToFront()
            frmOD.Show()

        Else
            Dim frmOD = New ShowOrderDetails(SelectONo, SelectOPos)
            frmOD.TopLevel = False
            frmOD.MdiParent = Main
            frmOD.BringToFront()
            frmOD.Show()
        End If

        Main.MenuIconRefresh()
    End Sub

    ''' <summary>
    ''' Right-click on a position row: it stores that position's order and order position and the
    ''' tree's type and part number. selectID is left unchanged, so it keeps the last value from the
    ''' upper grid. Edit is offered only for box positions and only to rights above VIEWER.
    ''' </summary>
    Private Sub dgvPositions_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvPositions.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim HTI As DataGridView.HitTestInfo = dgvPositions.HitTest(e.X, e.Y)
            If HTI.Type = DataGridViewHitTestType.Cell Then
                dgvPositions.CurrentCell = dgvPositions(HTI.ColumnIndex, HTI.RowIndex)
                dgvPositions.CurrentCell.Selected = True

                Dim selectedPosIndex As Integer = dgvPositions.SelectedRows(0).Index
                SelectONo = dtPositions.Rows(dgvPositions.SelectedRows(0).Index)("ONo")
                SelectOPos = dtPositions.Rows(dgvPositions.SelectedRows(0).Index)("OPos")

                selectPNo = tvUtilitys.SelectedNode.Name
                selectType = tvUtilitys.SelectedNode.Parent.Name

                If SelectONo > 0 Then
                    OrderDetailsToolStripMenuItem1.Enabled = True
                Else
                    OrderDetailsToolStripMenuItem1.Enabled = False
                End If

                Select Case selectType
                    Case 9 'box
                        Select Case Main.ActualUserRights
                            Case UserRights.VIEWER
                                EditToolStripMenuItem.Enabled = False
                            Case UserRights.OPERATOR
                                EditToolStripMenuItem.Enabled = True
                            Case UserRights.EDITOR
                                EditToolStripMenuItem.Enabled = True
                            Case UserRights.ADMIN
                                EditToolStripMenuItem.Enabled = True
                        End Select

                    Case 10 'carrier
                        EditToolStripMenuItem.Enabled = False
                    Case 11 'pallet
                        EditToolStripMenuItem.Enabled = False
                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same behavior as the upper grid's Order details item, but without refreshing Main's menu
    ''' icons.
    ''' </summary>
    Private Sub OrderDetailsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OrderDetailsToolStripMenuItem1.Click
        If SelectOPos = 0 Then
            Dim frmOD = New ShowOrderDetails(SelectONo, 1)
            frmOD.TopLevel = False
            frmOD.MdiParent = Main
            frmOD.BringToFront()
            frmOD.Show()
            Exit Sub
        End If
        Dim frmOD2 = New ShowOrderDetails(SelectONo, SelectOPos)
        frmOD2.TopLevel = False
        frmOD2.MdiParent = Main
        frmOD2.BringToFront()
        frmOD2.Show()
    End Sub

    ''' <summary>
    ''' Edits one box position in a modal EditUtilityPos dialog. The dialog gets the position's PNo,
    ''' the BoxID of the selected upper row, the BoxPos, the type and the box part number.
    ''' Afterwards it re-reads and restores both selections by their earlier row indices. Carrier
    ''' and pallet positions do nothing.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.Click
        Dim window As EditUtilityPos
        Select Case selectType
            Case 9 'box
                Dim type As Integer
                Dim pno, id, bpos As Integer

                type = selectType ' Typ (Box, Palette....)
                pno = dtPositions.Rows(dgvPositions.SelectedRows(0).Index)("PNo")
                id = dtBox.Rows(dgvUtility.SelectedRows(0).Index)("BoxID") 'Nummer von Box
                bpos = dtPositions.Rows(dgvPositions.SelectedRows(0).Index)("BoxPos")

                window = New EditUtilityPos(pno, id, bpos, type, selectPNo)
                window.ShowDialog()

                Dim selectedColumn As Integer = dgvUtility.SelectedCells(0).ColumnIndex
                Dim selectedRow As Integer = dgvUtility.SelectedCells(0).RowIndex
                Dim selectedPosRow As Integer = dgvPositions.SelectedCells(0).RowIndex
                ' Reselecting the upper row raises SelectionChanged, which refills dgvPositions
                ' before the position row is reselected; the saved index has to still exist after
                ' the refresh.
                LoadData(tvUtilitys.SelectedNode.Name, tvUtilitys.SelectedNode.Parent.Name) 're-read data
                'select last selected row
                dgvUtility.Rows(selectedRow).Selected = True
                dgvPositions.Rows(selectedPosRow).Selected = True
            Case 10 'carrier

            Case 11 'pallet

        End Select
    End Sub

    ''' <summary>
    ''' Opens EditUtilityAllPos for the whole selected box, then re-reads and restores the earlier
    ''' selection the same way as the position edit. Carriers and pallets do nothing.
    ''' </summary>
    Private Sub FillToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FillToolStripMenuItem.Click
        Dim window As EditUtilityAllPos
        Select Case selectType
            Case 9 'box
                Dim type As Integer
                Dim id As Integer

                type = selectType
                id = dtBox.Rows(dgvUtility.SelectedRows(0).Index)("BoxID")

                window = New EditUtilityAllPos(id, type, selectPNo)
                window.ShowDialog()

                Dim selectedColumn As Integer = dgvUtility.SelectedCells(0).ColumnIndex
                Dim selectedRow As Integer = dgvUtility.SelectedCells(0).RowIndex
                ' A box that shows no positions has no position row to select again (-1).
                Dim selectedPosRow As Integer = If(dgvPositions.SelectedCells.Count > 0, dgvPositions.SelectedCells(0).RowIndex, -1)
                LoadData(tvUtilitys.SelectedNode.Name, tvUtilitys.SelectedNode.Parent.Name) 're-read data
                'select last selected row
                dgvUtility.Rows(selectedRow).Selected = True
                If selectedPosRow >= 0 Then dgvPositions.Rows(selectedPosRow).Selected = True
            Case 10 'carrier

            Case 11 'pallet

        End Select
    End Sub

    ''' <summary>
    ''' Stores the size and position under the form's Name. A new row is added in the column order
    ''' Name, Height, Width, X, Y, and an existing row has its four values overwritten. Load reads
    ''' these same columns.
    ''' </summary>
    Private Sub ShowUtilities_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Größe/Position speichern
        Dim rowsWindowPos() As DataRow = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If rowsWindowPos.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            rowsWindowPos(0)("Height") = Me.Size.Height
            rowsWindowPos(0)("Width") = Me.Size.Width
            rowsWindowPos(0)("X") = Me.Location.X
            rowsWindowPos(0)("Y") = Me.Location.Y
        End If
    End Sub

    ''' <summary>
    ''' Edits the selected carrier in a modal EditUtility dialog with its loaded PNo, ONo, OPos,
    ''' CarrierID, the type and the carrier part number, then re-reads and reselects the earlier
    ''' row. Only the carrier type is handled.
    ''' </summary>
    Private Sub EditToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles EditToolStripMenuItem1.Click
        Dim type As Integer = selectType
        Select Case selectType
            Case 10 'Carrier
                Dim id As Integer
                Dim pno As Integer
                Dim ono As Integer
                Dim opos As Integer

                ' These values come from the row picked by the last right-click, which also set
                ' selectType.
                id = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)("CarrierID")
                pno = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)("PNo")
                ono = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)("ONo")
                opos = dtCarrier.Rows(dgvUtility.SelectedRows(0).Index)("OPos")

                Dim window = New EditUtility(pno, ono, opos, id, type, selectPNo)
                window.ShowDialog()

                Dim selectedColumn As Integer = dgvUtility.SelectedCells(0).ColumnIndex
                Dim selectedRow As Integer = dgvUtility.SelectedCells(0).RowIndex
                LoadData(tvUtilitys.SelectedNode.Name, tvUtilitys.SelectedNode.Parent.Name) 're-read data
                'select last selected row
                dgvUtility.Rows(selectedRow).Selected = True
        End Select
    End Sub

End Class
