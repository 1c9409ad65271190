''' <summary>
''' Shows what the buffers hold. A tree lists each resource that has buffers, with its buffers as
''' child nodes. Choosing a node fills a grid with buffer positions from tblBufferPos joined to
''' tblParts, and part pictures go into an extra image column. LoadData is the only place the grid
''' is rebuilt, and it reads the selected tree node, so a node must be selected before any path
''' calls it. A right click on grid rows collects the selected rows into arrBufferPossitions, which
''' the clear and edit menu entries then act on; a right click on the tree stores the IDs used to
''' open a watch window. Save writes the shown buffer to XML, Load writes part numbers back from
''' such a file, and window geometry is read from and written back to Main.dtWindowsPos.
''' </summary>
Public Class ShowBuffer
    ''' <summary>
    ''' Filled by genTreeview with only those resources that own at least one buffer and have an ID
    ''' above 0; each row becomes one root node of the tree.
    ''' </summary>
    Dim dtResource As DataTable             ' Tabelle mit den Resourcen (ResourceID, ResourceName, Description, Picture)
    ''' <summary>
    ''' Also carries the buffer type number as TypeNo. The clear action looks up TypeNo per resource
    ''' and buffer to decide between deleting a position and blanking it.
    ''' </summary>
    Dim dtBuffer As DataTable               ' Tabelle mit den Buffernummern (ResourceId, BufNo, Description)
    ''' <summary>
    ''' Replaced on every LoadData. Its row order matches the grid rows, because grid selection
    ''' indexes are used directly as row indexes into this table by the context menu and detail
    ''' handlers. In resource view it has BufNo as an extra first column.
    ''' </summary>
    Dim dtResBuffer As DataTable            ' Tabele der Buffer (BufPos, PNo, Description, ONo, OPos, TimeStamp, PalletID, BoxId, Descritption, BasePallet)

    Dim xRscSelected As Boolean                     ' gibt an ob eine Resource oder eine Buffer markiert ist für den Watchfenster
    ''' <summary>
    ''' Declared as Integer although prefixed str; the tree node Name is converted on assignment in
    ''' tvBuffers_MouseDown and later passed to BufferWatchWindow.
    ''' </summary>
    Dim strResourceID As Integer                    ' ResourceId eines Resource oder Buffers
    ''' <summary>
    ''' 0 when a resource node was right-clicked, otherwise the number of the clicked buffer node.
    ''' </summary>
    Dim strBufNo As Integer                         ' BufNo eines Buffers
    ''' <summary>
    ''' Rebuilt on each right click on a grid cell, with one BufferPositions entry per selected row.
    ''' ClearToolStripMenuItem_Click adjusts and consumes it, and EditBufferPos receives the same
    ''' list.
    ''' </summary>
    Private arrBufferPossitions As New ArrayList    ' arrBufferPossitions = element aus der tblBufferPos (BufPos, BufNo, ResourceId, PalletID, BoxId, PNo)
    ''' <summary>
    ''' Identifies one position by ResourceID, BufNo and BufPos, together with pallet, box and part
    ''' number as read from the grid row at the moment of the right click.
    ''' </summary>
    Structure BufferPositions
        Dim BufPos As Integer
        Dim BufNo As Integer
        Dim ResourceID As Integer
        Dim PalletID As Integer
        Dim BoxId As Integer
        Dim PNo As Integer
    End Structure


    '########################################################################################
    '##########      Öffnen des Fensters      ###############################################
    '########################################################################################
    '----------------------------------------------------------------------------------------
    Private Sub ShowBuffer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Das Anzeigefenster wird geöffnet. Position und Größe entsprechend der Windows-Datei
        ' Anzeige der Buffer nach Freigabe
        Dim DR_WindowPos As DataRow()
        ' The saved geometry is found by the form's Name; if no row matches, the designer size and
        ' position stay as they are.
        DR_WindowPos = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If DR_WindowPos.Count > 0 Then
            Me.Height = DR_WindowPos(0).Item("Height")
            Me.Width = DR_WindowPos(0).Item("Width")
            Me.Location = New Point(CInt(DR_WindowPos(0).Item("X")), CInt(DR_WindowPos(0).Item("Y")))
        End If

        ' Only Kein_Zugriff disables the load and save buttons and the Clear and Edit entries; the
        ' other three rights enable them. Any other value leaves the designer state unchanged.
        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff
                DisableComponents()
            Case UserRights.Lesen
                EnableComponents()
            Case UserRights.Schreiben
                EnableComponents()
            Case UserRights.Admin
                EnableComponents()
        End Select

        '----------------
        '-- Sqlbefehle --
        '----------------
        ' dtResource  = Resourcen tabelle aus der Datenbank
        ' dtBuffer    = Tabelle mit den Buffernummern (Resource ID, BufNo, Buffer Beschreibung)

        genTreeview()

        ' This runs after the rights check, so the rights are checked here again: Load and Save
        ' need buffers in the tree and rights above 0.
        If tvBuffers.Nodes.Count > 0 And Main.ActualUserRights > 0 Then
            bttLoad.Enabled = True
            bttSave.Enabled = True
        Else
            bttLoad.Enabled = False
            bttSave.Enabled = False
        End If

    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub DisableComponents()
        ' Only the starting state: Clear is set again from the rights on every right click in the
        ' grid, and LoadData sets the buttons again on every selection.
        bttLoad.Enabled = False
        bttSave.Enabled = False
        ClearToolStripMenuItem.Enabled = False
        EditToolStripMenuItem.Enabled = False

    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub EnableComponents()
        ' LoadData later overrides the button states depending on whether a buffer or a resource
        ' node is chosen.
        bttLoad.Enabled = True
        bttSave.Enabled = True
        ClearToolStripMenuItem.Enabled = True
        EditToolStripMenuItem.Enabled = True

    End Sub
    '########################################################################################
    '##########      Aufbauen des Treeview    ###############################################
    '########################################################################################
    '----------------------------------------------------------------------------------------
    Private Sub genTreeview()
        ' Den Treeview für diese Anzeige vorbereiten
        Dim Dbcmd As New DbCommand
        ' One connection serves both queries and is closed before the tree is built; the tree is
        ' built only from the two in-memory tables.
        Dbcmd.Open()
        ' get the resource table
        dtResource = Dbcmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.PlcType, tblResource.IP, tblResource.Picture, tblResource.ParallelProcessing FROM tblResource INNER JOIN tblBuffer ON tblResource.ResourceID = tblBuffer.ResourceId GROUP BY tblResource.ResourceID, tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.PlcType, tblResource.IP, tblResource.Picture, tblResource.ParallelProcessing HAVING (((tblResource.ResourceID)>0)) ORDER BY tblResource.ResourceID;")
        ' The inner join with tblBufferType drops any buffer whose Type has no entry there, so
        ' such a buffer is neither shown in the tree nor found by the clear action.
        dtBuffer = Dbcmd.SqlCommand("SELECT tblBuffer.ResourceId, tblBuffer.BufNo, tblBuffer.Description, tblBufferType.Description AS Type, tblBuffer.Type as TypeNo FROM tblBufferType INNER JOIN tblBuffer ON tblBufferType.Type = tblBuffer.Type;")
        Dbcmd.Close()

        Dim rscText As String
        Dim rscTag As String

        ' Clearing first makes a repeated call rebuild the tree instead of appending to it.
        tvBuffers.Nodes.Clear()
        For Each Resource As DataRow In dtResource.Rows
            ' Node key (Name) is the ResourceID as text, and the rest of the form converts it back
            ' to an integer. Example: ResourceID 5 named Robot gives key "5" and text "5 | Robot".
            ' Image index 1 marks resource nodes, 3 marks buffer nodes.
            rscText = Resource.Item("ResourceID") & " | " & Resource.Item("ResourceName")
            rscTag = Resource.Item("ResourceID")
            tvBuffers.Nodes.Add(rscTag, rscText, 1, 1)
        Next


        For Each RscNode As TreeNode In tvBuffers.Nodes
            ' Filters the in-memory buffer table by the parent's key, e.g. key "5" gives the
            ' filter "ResourceId =5", and sorts children by BufNo. The child key is the BufNo, so
            ' a buffer node's Name plus its Parent's Name identify the buffer.
            For Each BufRow As DataRow In dtBuffer.Select("ResourceId =" & RscNode.Name, "BufNo ASC")

                rscText = BufRow.Item("BufNo") & " | " & BufRow.Item("Description")
                rscTag = BufRow.Item("BufNo")
                RscNode.Nodes.Add(rscTag, rscText, 3, 3)
            Next
        Next

    End Sub
    '########################################################################################
    '##########      Anzeige Buffer oder Ressource    #######################################
    '########################################################################################
    '----------------------------------------------------------------------------------------
    Private Sub tvBuffers_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvBuffers.AfterSelect
        ' Every new selection reloads the grid, whether made by a left click or by
        ' tvBuffers_MouseDown setting SelectedNode on a right click.
        LoadData()

        ' Disable selection of screen on loading
        If dgvBuffer.RowCount > 0 Then dgvBuffer.CurrentRow.Selected = False
    End Sub
    '----------------------------------------------------------------------------------------
    Public Sub autoReload()
        ' Runs only when Main.bDbChangeBuffer is set. After the reload, the selection and scroll
        ' position are put back by row index, not by BufPos, where that row is still there, and the
        ' flag is reset.
        If Main.bDbChangeBuffer Then
            Dim arrSelRows As New ArrayList
            Dim arrSelRowsCount As Integer
            Dim firstViewRow As Integer
            arrSelRows.Clear()
            ' Row indexes are captured before LoadData, because LoadData replaces the data source
            ' and drops the selection.
            For i As Integer = 0 To dgvBuffer.SelectedRows.Count - 1
                arrSelRows.Add(dgvBuffer.SelectedRows(i).Index)
            Next
            firstViewRow = dgvBuffer.FirstDisplayedScrollingRowIndex

            ' With no buffer or resource chosen yet there is nothing to reload.
            If tvBuffers.SelectedNode IsNot Nothing Then LoadData()

            arrSelRowsCount = arrSelRows.Count
            For i As Integer = 0 To arrSelRowsCount - 1
                ' Indexes beyond the new row count are skipped. Example: with rows 7 and 9
                ' selected and 8 rows after the reload, only row 7 is selected again.
                If arrSelRows(i) < dgvBuffer.RowCount Then dgvBuffer.Rows(arrSelRows(i)).Selected = True
            Next
            ' FirstDisplayedScrollingRowIndex is -1 when no row is shown, so the range check keeps
            ' an invalid index away from the setter.
            If firstViewRow >= 0 And firstViewRow < dgvBuffer.RowCount Then dgvBuffer.FirstDisplayedScrollingRowIndex = firstViewRow
            ' Cleared whether or not a reload happened, so a change made while no node is selected
            ' is not replayed later.
            Main.bDbChangeBuffer = False
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub LoadData()

        ' Disabled during the rebuild and enabled again only at the very end of the method.
        dgvBuffer.Enabled = False
        ' The pictures of the last load are released, as the rebuilt grid gets new ones.
        For Each row As DataGridViewRow In dgvBuffer.Rows
            row.Cells("MyImageColumn").Value.Dispose()
        Next
        ' A node with a parent is a buffer node and is read by resource and buffer; a root node is
        ' a resource and is read across all its buffers. Precondition: a node must be selected, as
        ' its Parent is read here.
        If Not tvBuffers.SelectedNode.Parent Is Nothing Then
            '---------- wenn ein Buffer ausgesucht ist ----------------
            Dim firstViewRow As Integer = 0
            Dim xScrollBox As Boolean = False
            ' Only the index of SelectedRows(0) is kept; it is made the current cell again after
            ' the rebuild so the view stays near where the user was.
            If dgvBuffer.SelectedRows.Count > 0 Then
                xScrollBox = True
                firstViewRow = dgvBuffer.SelectedRows(0).Index
            End If

            ' Clearing also drops the previous image column; binding the data source below
            ' generates the data columns anew.
            dgvBuffer.Columns.Clear()
            ' Node keys are converted implicitly to Integer: the node key is the buffer number,
            ' the parent key the resource ID.
            Dim BuffNo As Integer = tvBuffers.SelectedNode.Name
            Dim ResourceId As Integer = tvBuffers.SelectedNode.Parent.Name

            Dim Dbcmd As New DbCommand
            Dbcmd.Open()
            ' The LEFT JOIN lists every position of the buffer, including those whose PNo has no
            ' row in tblParts; Description, Picture and BasePallet are then DBNull.
            dtResBuffer = Dbcmd.SqlCommand("SELECT tblBufferPos.BufPos, tblBufferPos.PNo, tblParts.Description, tblParts.Picture, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.TimeStamp, tblBufferPos.PalletID, tblBufferPos.BoxID, tblParts.BasePallet, tblBufferPos.Booked FROM tblBufferPos LEFT JOIN tblParts ON tblBufferPos.PNo = tblParts.PNo WHERE (((tblBufferPos.ResourceId)=" & ResourceId & ") AND ((tblBufferPos.BufNo)=" & BuffNo & ")) ORDER BY tblBufferPos.BufPos;")
            dgvBuffer.DataSource = dtResBuffer
            ' Index 3 is Picture in this query (BufPos, PNo, Description, Picture, …); the raw
            ' value is hidden because the image column added below shows it as a picture.
            dgvBuffer.Columns(3).Visible = False
            dgvBuffer.Columns("BasePallet").Visible = False
            dgvBuffer.Columns("ONo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("OPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("BufPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Description").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("PNo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("TimeStamp").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("PalletID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BoxID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Picture").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' Booked stays in the table, hidden, because the row colouring at the end of the
            ' method reads it.
            dgvBuffer.Columns("Booked").Visible = False

            Dim column As New DataGridViewImageColumn
            column.ImageLayout = DataGridViewImageCellLayout.Zoom
            column.HeaderText = "Image"
            column.Name = "MyImageColumn"
            ' Eleven bound columns occupy indexes 0 to 10, so the image column lands at index 11,
            ' which the loop below writes by number.
            dgvBuffer.Columns.Add(column)
            Dim i As Integer = 0
            ' Relies on grid row i matching table row i, which holds right after binding with
            ' sorting off. A non-empty Picture goes through Tools.PictureOrDefault; an empty or
            ' DBNull one gets the empty picture, loaded from disk once per such row.
            For Each DataRow As DataRow In dtResBuffer.Rows
                If DataRow.Item("Picture").ToString <> "" Then
                    Dim icon As Image = Tools.PictureOrDefault(DataRow.Item("Picture"))
                    dgvBuffer.Rows(i).Cells(11).Value = icon
                Else
                    ' Relative path, resolved against the process's current directory.
                    Dim icon As Image = Image.FromFile("Pictures/Default/empty.png")
                    dgvBuffer.Rows(i).Cells(11).Value = icon
                End If
                i += 1
            Next
            Dbcmd.Close()

            ' Setting CurrentCell to a row that no longer exists throws; the exception is ignored
            ' and the grid keeps its default current cell. Example: row 12 was selected and the
            ' reloaded buffer has 10 rows.
            If xScrollBox Then
                Try
                    dgvBuffer.CurrentCell = dgvBuffer(0, firstViewRow)
                Catch ex As Exception

                End Try
            End If

            ' In buffer view Load and Save follow the rights alone: any value above 0 enables
            ' them.
            bttLoad.Enabled = Main.ActualUserRights > 0
            bttSave.Enabled = Main.ActualUserRights > 0
        Else
            '---------- wenn eine Rscource ausgesucht ist  ------------

            Dim firstViewRow As Integer = 0
            Dim xScrollBox As Boolean = False
            If dgvBuffer.SelectedRows.Count > 0 Then
                xScrollBox = True
                firstViewRow = dgvBuffer.SelectedRows(0).Index
            End If


            dgvBuffer.Columns.Clear()
            ' A resource node's key is the resource ID itself.
            Dim ResourceId As Integer = tvBuffers.SelectedNode.Name

            Dim Dbcmd As New DbCommand
            Dbcmd.Open()
            ' BufNo comes first, and ordering by BufNo then BufPos keeps all positions of one
            ' buffer together; the colour banding below depends on both.
            dtResBuffer = Dbcmd.SqlCommand("SELECT tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.PNo, tblParts.Description, tblParts.Picture, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.TimeStamp, tblBufferPos.PalletID, tblBufferPos.BoxID, tblParts.BasePallet, tblBufferPos.Booked FROM tblBufferPos LEFT JOIN tblParts ON tblBufferPos.PNo = tblParts.PNo WHERE (((tblBufferPos.ResourceId)=" & ResourceId & ") ) ORDER BY tblBufferPos.BufNo, tblBufferPos.BufPos ;")
            dgvBuffer.DataSource = dtResBuffer
            ' With BufNo in front, Picture moves to index 4; twelve bound columns mean the image
            ' column lands at index 12.
            dgvBuffer.Columns(4).Visible = False
            dgvBuffer.Columns("BasePallet").Visible = False
            dgvBuffer.Columns("ONo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("OPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("BufNo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BufPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Description").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("PNo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("TimeStamp").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("PalletID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BoxID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Picture").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvBuffer.Columns("Booked").Visible = False

            Dim column As New DataGridViewImageColumn
            column.ImageLayout = DataGridViewImageCellLayout.Zoom
            column.HeaderText = "Image"
            column.Name = "MyImageColumn"
            dgvBuffer.Columns.Add(column)
            Dim i As Integer = 0

            For Each DataRow As DataRow In dtResBuffer.Rows
                If DataRow.Item("Picture").ToString <> "" Then
                    Dim icon As Image = Tools.PictureOrDefault(DataRow.Item("Picture"))
                    dgvBuffer.Rows(i).Cells(12).Value = icon
                Else
                    Dim icon As Image = Image.FromFile("Pictures/Default/empty.png")
                    dgvBuffer.Rows(i).Cells(12).Value = icon
                End If
                i += 1
            Next
            Dbcmd.Close()

            If xScrollBox Then
                Try
                    dgvBuffer.CurrentCell = dgvBuffer(0, firstViewRow)
                Catch ex As Exception

                End Try
            End If
            ' Set to False again after the banding, so in resource view Load and Save end up
            ' disabled; bttSave_Click and bttLoad_Click read the Parent of the selected node,
            ' which a resource node lacks.
            bttLoad.Enabled = True
            bttSave.Enabled = True

            ' Den Hintergrund für die Zeile mit derselben TemplateNummer farben

            If dgvBuffer.Rows.Count > 0 Then
                Dim Template As Integer
                ' Cell 0 is BufNo here. Template starts at the first row's buffer number, and each
                ' change of number flips the colour between white and light gray. Example: BufNo
                ' 1,1,2,2,2,3 gives white, white, gray, gray, gray, white.
                Template = dgvBuffer.Rows(0).Cells(0).Value.ToString

                Dim BackColor As Color = Color.White
                For j As Integer = 0 To dgvBuffer.RowCount - 1

                    ' Late-bound comparison of the cell object with the Integer Template, so
                    ' buffer numbers are compared as numbers.
                    If dgvBuffer.Rows(j).Cells(0).Value <> Template Then
                        Template = dgvBuffer.Rows(j).Cells(0).Value.ToString
                        If BackColor = Color.White Then
                            BackColor = Color.LightGray
                        Else
                            BackColor = Color.White
                        End If
                    End If

                    dgvBuffer.Rows(j).DefaultCellStyle.BackColor = BackColor
                Next
            End If
            bttLoad.Enabled = False
            bttSave.Enabled = False
        End If
        ' The row that becomes current when the grid is bound is deselected, so no row appears
        ' chosen until the user clicks.
        If dgvBuffer.RowCount > 0 Then dgvBuffer.CurrentRow.Selected = False

        ' Sorting is turned off on every column, the image column included, because grid row
        ' indexes are used as dtResBuffer row indexes throughout the form; a sorted grid would
        ' make them point at other positions.
        For Each column As DataGridViewColumn In dgvBuffer.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        For Each row As DataGridViewRow In dgvBuffer.Rows
            ' Booked is read through late binding as a Boolean. Booked positions get an IndianRed
            ' background, which also replaces the banding colour in resource view.
            If row.Cells("Booked").Value Then
                row.DefaultCellStyle.BackColor = Color.IndianRed
                row.DefaultCellStyle.ForeColor = Color.Black
            End If
        Next

        dgvBuffer.Enabled = True
    End Sub
    '########################################################################################
    '##########      Kontextmenü    #########################################################
    '########################################################################################
    '----------------------------------------------------------------------------------------
    Private Sub dgvBuffer_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dgvBuffer.MouseDown


        ' Only right clicks on a cell are handled. They prepare arrBufferPossitions and the
        ' enabled state of the grid menu entries before an entry is chosen.
        If e.Button = Windows.Forms.MouseButtons.Right Then


            Dim hti As DataGridView.HitTestInfo = dgvBuffer.HitTest(e.X, e.Y)


            If hti.Type = DataGridViewHitTestType.Cell Then

                If Not tvBuffers.SelectedNode.Parent Is Nothing Then

                    ' A right click on an unselected row moves the current cell there and selects
                    ' it; a click on a row that is already selected leaves the selection as it is,
                    ' so actions cover all selected rows.
                    If Not dgvBuffer.Rows(hti.RowIndex).Selected Then
                        dgvBuffer.CurrentCell = dgvBuffer(hti.ColumnIndex, hti.RowIndex)
                        dgvBuffer.CurrentCell.Selected = True
                    End If


                    ' The list is rebuilt from scratch on every right click.
                    If arrBufferPossitions.Count > 0 Then arrBufferPossitions.Clear()

                    For i As Integer = 0 To dgvBuffer.SelectedRows.Count - 1
                        Dim subBufPos As BufferPositions
                        ' SelectedRows(i).Index is used as a dtResBuffer row index, which matches
                        ' only because sorting is disabled. In buffer view BufNo and ResourceID
                        ' come from the selected node and its parent.
                        subBufPos.BufPos = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("BufPos")
                        subBufPos.BufNo = tvBuffers.SelectedNode.Name
                        subBufPos.ResourceID = tvBuffers.SelectedNode.Parent.Name
                        subBufPos.PalletID = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("PalletID")
                        subBufPos.BoxId = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("BoxID")
                        subBufPos.PNo = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("PNo")

                        arrBufferPossitions.Add(subBufPos)
                    Next

                Else

                    If Not dgvBuffer.Rows(hti.RowIndex).Selected Then
                        dgvBuffer.CurrentCell = dgvBuffer(hti.ColumnIndex, hti.RowIndex)
                        dgvBuffer.CurrentCell.Selected = True
                    End If


                    If arrBufferPossitions.Count > 0 Then arrBufferPossitions.Clear()

                    For i As Integer = 0 To dgvBuffer.SelectedRows.Count - 1
                        Dim subBufPos As BufferPositions
                        subBufPos.BufPos = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("BufPos")
                        ' In resource view each row carries its own BufNo, since one grid then
                        ' spans several buffers; ResourceID comes from the root node.
                        subBufPos.BufNo = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("BufNo")
                        subBufPos.ResourceID = tvBuffers.SelectedNode.Name
                        subBufPos.PalletID = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("PalletID")
                        subBufPos.BoxId = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("BoxID")
                        subBufPos.PNo = dtResBuffer.Rows(dgvBuffer.SelectedRows(i).Index).Item("PNo")

                        arrBufferPossitions.Add(subBufPos)
                    Next

                End If

                ' Order and utility details are offered only for exactly one selected row: order
                ' details when its ONo is above 0, utility details when its box or pallet ID is
                ' above 0. With several rows both are disabled.
                If arrBufferPossitions.Count = 1 Then
                    If dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("ONo") > 0 Then
                        OrderDetailsToolStripMenuItem.Enabled = True
                    Else
                        OrderDetailsToolStripMenuItem.Enabled = False
                    End If

                    If arrBufferPossitions(0).BoxId > 0 Or arrBufferPossitions(0).PalletID > 0 Then
                        UtilityDetailsToolStripMenuItem.Enabled = True
                    Else
                        UtilityDetailsToolStripMenuItem.Enabled = False
                    End If
                Else
                    UtilityDetailsToolStripMenuItem.Enabled = False
                    OrderDetailsToolStripMenuItem.Enabled = False
                End If
                ' Clear is set from the rights on every right click, overriding the state set when
                ' the form opened.
                If Main.ActualUserRights > 0 Then
                    ClearToolStripMenuItem.Enabled = True
                Else
                    ClearToolStripMenuItem.Enabled = False
                End If
            End If
        End If


    End Sub

    '########################################################################################
    '##########      Kontextmenü - Einträge    ##############################################
    '########################################################################################


    '----------------------------------------------------------------------------------------
    Private Sub ClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearToolStripMenuItem.Click
        ' Functions supplies the EventBuf call made after each cleared position.
        Dim clsFunction As New Functions
        Cursor.Current = Cursors.WaitCursor

        ' Der Buffer wird gelöscht.
        '
        Dim DbCmd As New DbCommand
        Dim dblResult As DataTable


        ' One connection stays open for all deletes, updates and events and is closed after the
        ' loop.
        DbCmd.Open()
        For i As Integer = 0 To arrBufferPossitions.Count - 1

            ' TypeNo comes from the in-memory dtBuffer, so the pair must be in that table or the
            ' (0) index throws. Type 2 buffers lose the position row and have later positions
            ' moved down; every other type keeps the row and blanks its contents.
            Dim bufType As Integer = dtBuffer.Select("ResourceID = " & arrBufferPossitions(i).ResourceID & " AND BufNo = " & arrBufferPossitions(i).BufNo)(0).Item("TypeNo")
            If bufType = 2 Then

                ' Example for type 2: clearing BufPos 3 in a buffer with positions 1 to 5 deletes
                ' row 3, then renumbers 4 to 3 and 5 to 4, leaving 1 to 4 without a gap.
                DbCmd.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceId = " & arrBufferPossitions(i).ResourceID & " AND BufNo = " & arrBufferPossitions(i).BufNo & " AND BufPos = " & arrBufferPossitions(i).BufPos)
                dblResult = DbCmd.SqlCommand("Select tblBufferPos.BufPos FROM tblBufferPos WHERE ResourceId = " & arrBufferPossitions(i).ResourceID & " AND BufNo = " & arrBufferPossitions(i).BufNo & " AND BufPos > " & arrBufferPossitions(i).BufPos)

                For Each row As DataRow In dblResult.Rows
                    ' Each update finds the row by its old BufPos and writes that value minus one.
                    DbCmd.SqlCommand("UPDATE tblBufferPos SET Bufpos = " & (row.Item("BufPos") - 1) & " WHERE ResourceId = " & arrBufferPossitions(i).ResourceID & " AND BufNo = " & arrBufferPossitions(i).BufNo & " AND BufPos = " & row.Item("BufPos"))
                Next
                ' The positions still to be cleared behind this one moved up as well.
                For j As Integer = i + 1 To arrBufferPossitions.Count - 1
                    ' BufferPositions is a structure held boxed in the ArrayList, so a copy is
                    ' changed and written back; changing the copy alone would leave the list
                    ' unchanged. Example: positions 2 then 5 of one buffer are selected; after 2
                    ' is deleted, old 5 is now 4, so the second entry becomes 4 before its turn.
                    Dim laterPos As BufferPositions = arrBufferPossitions(j)
                    If laterPos.ResourceID = arrBufferPossitions(i).ResourceID And laterPos.BufNo = arrBufferPossitions(i).BufNo And laterPos.BufPos > arrBufferPossitions(i).BufPos Then
                        laterPos.BufPos -= 1
                        arrBufferPossitions(j) = laterPos
                    End If
                Next
            Else
                ' Keeps the row and its BufPos; part, order, pallet, box and booking are reset,
                ' and the timestamp is set to the database's current time.
                DbCmd.SqlCommand("UPDATE tblBufferPos SET PNo = 0, ONo = 0, OPos = 0, [TimeStamp] = NOW(), PalletID = 0, BoxID = 0, Booked = False WHERE ResourceId = " & arrBufferPossitions(i).ResourceID & " AND BufNo = " & arrBufferPossitions(i).BufNo & " AND BufPos = " & arrBufferPossitions(i).BufPos)
            End If


            ' Called per position with the open connection. Any exception from it is swallowed, so
            ' a failing event does not stop the remaining positions from being cleared.
            Try
                clsFunction.EventBuf(DbCmd, arrBufferPossitions(i).ResourceID, arrBufferPossitions(i).BufNo, arrBufferPossitions(i).BufPos)

            Catch ex As Exception

            End Try

        Next
        DbCmd.Close()


        ' Selection and scroll position are put back by row index after the reload; in a type 2
        ' buffer the rows have shifted, so the restored selection marks whatever rows now sit at
        ' those indexes.
        Dim arrSelRows As New ArrayList
        Dim arrSelRowsCount As Integer

        arrSelRows.Clear()
        Try
            For i As Integer = 0 To dgvBuffer.SelectedRows.Count - 1
                arrSelRows.Add(dgvBuffer.SelectedRows(i).Index)
            Next
            Dim firstViewRow As Integer = dgvBuffer.FirstDisplayedScrollingRowIndex

            LoadData()

            arrSelRowsCount = arrSelRows.Count
            For i As Integer = 0 To arrSelRowsCount - 1
                Try
                    ' An index beyond the reloaded row count, possible after type 2 deletes,
                    ' throws and is skipped on its own.
                    dgvBuffer.Rows(arrSelRows(i)).Selected = True
                Catch ex As Exception

                End Try

            Next
            ' If this or any step above throws, the outer Catch reloads once more without
            ' restoring the selection.
            dgvBuffer.FirstDisplayedScrollingRowIndex = firstViewRow

        Catch ex As Exception
            LoadData()
        End Try
        Cursor.Current = Cursors.Default
    End Sub


    '----------------------------------------------------------------------------------------
    Private Sub EditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.Click
        ' The dialog gets the list built at the last right click on the grid; ShowDialog is modal,
        ' so the reload below sees whatever it wrote.
        Dim EditClass As New EditBufferPos(arrBufferPossitions)
        EditClass.ShowDialog()

        Dim arrSelRows As New ArrayList
        Dim arrSelRowsCount As Integer

        arrSelRows.Clear()
        ' Selection and first visible row are captured and put back by index around the reload, as
        ' in the clear handler.
        For i As Integer = 0 To dgvBuffer.SelectedRows.Count - 1
            arrSelRows.Add(dgvBuffer.SelectedRows(i).Index)
        Next
        Dim firstViewRow As Integer = dgvBuffer.FirstDisplayedScrollingRowIndex

        LoadData()

        arrSelRowsCount = arrSelRows.Count
        For i As Integer = 0 To arrSelRowsCount - 1
            dgvBuffer.Rows(arrSelRows(i)).Selected = True
        Next
        dgvBuffer.FirstDisplayedScrollingRowIndex = firstViewRow
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub bttSave_Click(sender As Object, e As EventArgs) Handles bttSave.Click
        ' Die Bufferbelegung wird exportiert.
        '
        Dim xRscID As Integer    ' Resource Id
        Dim xBufNr As Integer    ' Buffer Number
        ' Requires a buffer node: its key is the buffer number and the parent key the resource ID.
        xBufNr = tvBuffers.SelectedNode.Name
        xRscID = tvBuffers.SelectedNode.Parent.Name

        sfdBuffer.InitialDirectory = Application.StartupPath & "\InitData"
        sfdBuffer.Filter = " (*.xml)|*.xml"
        ' Suggested name, e.g. resource 5 and buffer 2 give Resource_5_BufNo_2.
        sfdBuffer.FileName = "Resource_" & xRscID & "_BufNo_" & xBufNr
        dtBuffer.TableName = "Buffer"
        Dim dtDataSet As New DataSet("Buffers")
        ' dtResBuffer is the only table of a DataSet named Buffers, so WriteXml writes the rows
        ' currently loaded, hidden columns such as Picture, BasePallet and Booked included.
        dtDataSet.EnforceConstraints = False
        dtDataSet.Tables.Add(dtResBuffer)

        If (sfdBuffer.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            dtDataSet.WriteXml(sfdBuffer.FileName)
        End If
        ' A DataTable can belong to only one DataSet at a time, so the table is detached again
        ' whether or not the dialog was confirmed.
        dtDataSet.Tables.Clear()
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub bttLoad_Click(sender As Object, e As EventArgs) Handles bttLoad.Click
        ' Die Bufferbelegung wird importiert.
        '
        Dim xRscID As Integer    ' Resource Id
        Dim xBufNr As Integer    ' Buffer Number
        ' Same precondition as saving: a buffer node must be selected.
        xBufNr = tvBuffers.SelectedNode.Name
        xRscID = tvBuffers.SelectedNode.Parent.Name

        Dim Dbcmd1 As DbCommand

        Dim dtExport As New DataSet
        Dim dtExportTable As New DataTable
        Dim dtProducts As DataTable
        ofdBuffer.InitialDirectory = Application.StartupPath & "\InitData"
        ofdBuffer.Filter = " (*.xml)|*.xml"

        If (ofdBuffer.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' Only the first table in the file is used, which is the single table bttSave_Click
            ' writes.
            dtExport.ReadXml(ofdBuffer.FileName)
            dtExportTable = dtExport.Tables(0)
            Dbcmd1 = New DbCommand
            ' The file must have exactly as many rows as the buffer now shows, or nothing is
            ' written. Rows are then matched to positions by their BufPos value, not by their
            ' order.
            If dtResBuffer.Rows.Count = dtExportTable.Rows.Count Then
                Dbcmd1.Open()
                ' All parts are loaded once so each PNo in the file can be checked in memory.
                dtProducts = Dbcmd1.SqlCommand("SELECT *  FROM tblParts")
                Dim pNoError As Boolean = True
                For Each row As DataRow In dtExportTable.Rows
                    Dim pNoValue As Integer
                    Dim bufPosValue As Integer
                    ' Every row needs an integer PNo and BufPos and a PNo present in tblParts; the
                    ' first failing row ends the check and nothing is written. Example: one row
                    ' with PNo abc, or with a PNo of 99 missing from tblParts, rejects the whole
                    ' file.
                    If Not Integer.TryParse(row.Item("PNo").ToString, pNoValue) OrElse Not Integer.TryParse(row.Item("BufPos").ToString, bufPosValue) OrElse dtProducts.Select("PNo = " & pNoValue).Length = 0 Then
                        pNoError = False
                        Exit For
                    End If
                Next
                If pNoError Then
                    For Each row As DataRow In dtExportTable.Rows
                        ' Only PNo comes from the file; order number and position are reset to 0
                        ' and the timestamp set, while pallet, box and booking stay as they are. A
                        ' BufPos from the file that is not in this buffer updates no row.
                        Dbcmd1.SqlCommand("UPDATE tblBufferPos SET PNo = " & CInt(row.Item("PNo")) & ", ONo = 0, OPos = 0, [TimeStamp] = now() WHERE ResourceId = " & xRscID & " AND BufNo = " & xBufNr & " AND BufPos = " & CInt(row.Item("BufPos")))

                    Next
                Else
                    MessageBox.Show("One or more product number are not defiened in this Projekt." & vbCrLf & "It is not possible to load this configuration.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Dbcmd1.Close()
            Else
                MessageBox.Show("The positions are not eaqual to the xml file." & vbCrLf & "It is not possible to load this configuration.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        ' The grid is reloaded also after a cancelled dialog or a rejected file.
        LoadData()
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub OrderDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OrderDetailsToolStripMenuItem.Click
        ' Reads the single selected row; the entry is enabled only when exactly one row with ONo
        ' above 0 is selected.
        Dim OrderNo As Integer = dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("ONo")
        Dim OrderPos As Integer = dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("OPos")
        ' An OPos of 0 opens the order at position 1; any other value opens that position.
        If OrderPos = 0 Then
            Dim OrderDetails As New ShowOrderDetails(OrderNo, 1)
            OrderDetails.TopLevel = False
            OrderDetails.MdiParent = Main
            OrderDetails.BringToFront()
            OrderDetails.Show()
        Else
            Dim OrderDetails As New ShowOrderDetails(OrderNo, OrderPos)
            OrderDetails.TopLevel = False
            OrderDetails.MdiParent = Main
            OrderDetails.BringToFront()
            OrderDetails.Show()
        End If
        Main.MenuIconRefresh()
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub UtilityDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UtilityDetailsToolStripMenuItem.Click
        Dim pNo As Integer = dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("PNo")
        Dim boxId As Integer = dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("BoxID")
        Dim PalletId As Integer = dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("PalletID")
        Dim viewID As Integer
        Dim viewTypeID As Integer
        Dim pNo2 As Integer
        ' A box ID takes priority over a pallet ID. A box passes type 9 with the row's PNo; a
        ' pallet passes type 11 with the part's BasePallet, or PNo when BasePallet is 0. With both
        ' IDs at 0 all three values stay 0, but the entry is disabled in that case.
        If boxId > 0 Then
            viewID = boxId
            viewTypeID = 9
            pNo2 = pNo
        ElseIf PalletId > 0 Then
            viewID = PalletId
            viewTypeID = 11
            pNo2 = dtResBuffer.Rows(dgvBuffer.SelectedRows(0).Index).Item("BasePallet")
            If pNo2 = 0 Then : pNo2 = pNo : End If
        End If

        ' ShowUtilities is the form's default instance, so while it stays open repeated calls show
        ' the same window and only change its selection through selectUtil.
        ShowUtilities.TopLevel = False
        ShowUtilities.MdiParent = Main
        ShowUtilities.BringToFront()
        ShowUtilities.Show()
        ShowUtilities.selectUtil(viewID, viewTypeID, pNo2)

    End Sub

    '########################################################################################
    '##########      Schließen Form    ######################################################
    '########################################################################################
    Private Sub ShowBuffer_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Positionsdaten des Formulars

        Dim DR_WindowPos As DataRow()
        ' Updates this form's geometry row or adds one; Rows.Add passes the values in the order
        ' Name, Height, Width, X, Y.
        DR_WindowPos = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        If DR_WindowPos.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            DR_WindowPos(0).Item("Height") = Me.Size.Height
            DR_WindowPos(0).Item("Width") = Me.Size.Width
            DR_WindowPos(0).Item("X") = Me.Location.X
            DR_WindowPos(0).Item("Y") = Me.Location.Y
        End If

    End Sub
    '########################################################################################
    '##########      Aufruf BufferWatchwindow    ############################################
    '########################################################################################
    '----------------------------------------------------------------------------------------
    Private Sub tvBuffers_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tvBuffers.MouseDown
        Dim NodeClicked As TreeNode

        ' A Treenode has been clicked.  Which one?
        NodeClicked = tvBuffers.GetNodeAt(e.X, e.Y)

        ' Check for a right click.  This will allow different handling           

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The node is selected first, which raises AfterSelect and reloads the grid, and then
            ' the tree menu opens at the click point. A click on empty space selects Nothing,
            ' reading its Parent throws, and the Catch ignores it, so no menu opens.
            Try
                ' Select the node
                tvBuffers.SelectedNode = NodeClicked

                If tvBuffers.SelectedNode.Parent Is Nothing Then
                    xRscSelected = True
                    cmsTreeView.Show(tvBuffers, New Point(e.X, e.Y))
                    strResourceID = tvBuffers.SelectedNode.Name
                    ' A resource node gives BufNo 0; a buffer node gives its own number and its
                    ' parent's resource ID.
                    strBufNo = 0
                Else
                    xRscSelected = True

                    cmsTreeView.Show(tvBuffers, New Point(e.X, e.Y))
                    strResourceID = tvBuffers.SelectedNode.Parent.Name
                    strBufNo = tvBuffers.SelectedNode.Name
                End If

            Catch ex As Exception

            End Try

        End If

        ' We are done.  tvBuffers will handle the select
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub ToWatchWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToWatchWindowToolStripMenuItem.Click

        ' Each click opens a new BufferWatchWindow as an MDI child of Main, for the IDs stored at
        ' the last right click on the tree.
        Dim WatchWindow As New BufferWatchWindow(strResourceID, strBufNo)
        WatchWindow.TopLevel = False
        WatchWindow.MdiParent = Main
        WatchWindow.BringToFront()
        WatchWindow.Show()

    End Sub


End Class
