''' <summary>
''' Shows the production resources stored in the database as a tree and lets the user view, create,
''' edit and delete a resource together with its buffers, operations and topology links. genTreeview
''' loads the resource, operation, buffer, topology-type and topology tables into form fields and
''' rebuilds the tree. Selecting a node runs LoadData, which fills the edit controls from those
''' cached tables plus a few per-buffer queries. Buffer and operation edits live only in the list
''' views and in dtBufferNew until bttSave_Click writes them, while bttDelResource_Click and
''' bttDeleteBuffer_Click write to the database at once. The ResourceID field holds the key the
''' resource had when editing began, so the ID box itself can be changed. forbidEdit and allowEdit
''' switch the controls between viewing and editing.
''' </summary>
Public Class ShowResources

    Dim dtResource As DataTable
    Dim dtOperation As DataTable
    Dim dtBuffer As DataTable
    ''' <summary>
    ''' Working copy of the tblBufferPos rows (BufNo, BufPos, Type, Zone, PNoGroup) for the resource
    ''' on screen. LoadData reloads it from the database, SetupBuffer returns a replacement for it,
    ''' and bttSave_Click writes all of its rows back under the saved resource ID.
    ''' </summary>
    Dim dtBufferNew As New DataTable
    Dim dtTopology As New DataTable
    Dim dtTopologyType As New DataTable
    Dim dtResourceTopology As DataTable
    ''' <summary>
    ''' Key of the resource row being edited, taken before the user can change the ID box.
    ''' bttEdit_Click copies it from txtResourceId and bttAddResource_Click sets it to 0.
    ''' bttSave_Click and bttDeleteBuffer_Click use it in their WHERE clauses.
    ''' </summary>
    Dim ResourceID As Integer
    ''' <summary>
    ''' Resource cell value, row and column of the last clicked topology grid cell, set in
    ''' dgvTopologie_CellClick.
    ''' </summary>
    Dim oldValue As String
    Dim actRowindex As Integer
    Dim actColumnIndex As Integer


    ''' <summary>
    ''' Binds the PLC type combo to tblPlcType, with the numeric Type as value and Description as
    ''' display text, then starts in view mode with a fresh tree.
    ''' </summary>
    Private Sub Ressources_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim dbCommand As New DbCommand
        dbCommand.Open()
        Dim dtPlcType As DataTable = dbCommand.SqlCommand("SELECT * FROM tblPlcType")
        dbCommand.Close()
        cbPlcType.DataSource = dtPlcType
        cbPlcType.DisplayMember = "Description"
        cbPlcType.ValueMember = "Type"
        forbidEdit()
        genTreeview()

        ' On load, write and admin rights only enable adding. Delete and edit become available in
        ' tvRescource_AfterSelect, once a resource is selected.
        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttAddResource.Enabled = False
                bttDelResource.Enabled = False
                bttEdit.Enabled = False

            Case UserRights.Schreiben, UserRights.Admin
                bttAddResource.Enabled = True


        End Select

    End Sub

    ''' <summary>
    ''' Makes text usable inside a quoted SQL literal by doubling each single quote, so O'Neil
    ''' becomes O''Neil. Nothing gives an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    Private Sub genTreeview()
        Dim dbCommand As New DbCommand
        dbCommand.Open()
        ' Only IDs above 0 become tree nodes, sorted by ID.
        dtResource = dbCommand.SqlCommand("SELECT * FROM tblResource  WHERE ResourceID > 0 ORDER BY ResourceID")
        dtOperation = dbCommand.SqlCommand("SELECT tblResourceOperation.*, tblOperation.* FROM tblResourceOperation INNER JOIN tblOperation ON tblResourceOperation.OpNo = tblOperation.OpNo;")
        dtBuffer = dbCommand.SqlCommand("SELECT tblBuffer.ResourceId, tblBuffer.BufNo, tblBuffer.Description, tblBufferType.Description AS Type, tblBuffer.BeltNo FROM tblBufferType INNER JOIN tblBuffer ON tblBufferType.Type = tblBuffer.Type;")
        dtTopologyType = dbCommand.SqlCommand("SELECT * FROM tblTopologyType  WHERE ID >= 0 ORDER BY ID")
        ' ResourceTarget is built as "TargetId | target name | P" plus the target position, for
        ' example "3 | Press | P2". The topology grid shows this text, and bttSave_Click splits it
        ' on " | " and removes the "P" to get the numbers back.
        dtTopology = dbCommand.SqlCommand("SELECT [tblTopology].[TargetId] & ' | ' & [tblResource].[ResourceName] & ' | P' & [tblTopology].[TargetPositionId] AS ResourceTarget, tblTopology.* FROM (tblTopology INNER JOIN tblResource ON tblTopology.TargetId = tblResource.ResourceID) INNER JOIN tblResource AS tblResource_1 ON tblTopology.SourceId = tblResource_1.ResourceID ORDER BY tblTopology.SourceId, tblTopology.SourcePositionId, tblTopology.ShuntId;")
        ' One text per distinct source resource and source position, in the same "ID | name | Pn"
        ' form.
        dtResourceTopology = dbCommand.SqlCommand("SELECT distinct [ResourceID] & ' | ' & [ResourceName] & ' | P' & [SourcePositionId] AS Resource FROM tblTopology INNER JOIN tblResource AS tblResource_1 ON tblTopology.SourceId = tblResource_1.ResourceID;")
        dbCommand.Close()

        ' The combo must be unbound before Items.Clear, because a bound ComboBox does not allow
        ' its Items to be changed directly. Rebinding raises SelectedIndexChanged, which rebuilds
        ' the topology grid rows.
        cbTopology.DataSource = Nothing
        cbTopology.Items.Clear()
        cbTopology.DataSource = dtTopologyType
        cbTopology.DisplayMember = "TopologyName"
        cbTopology.ValueMember = "ID"

        tvRescource.Nodes.Clear()
        Dim NodeText As String
        Dim NodeName As String
        ' Each root node's key is the plain ResourceID text. AfterSelect, bttSave_Click and
        ' bttDeleteBuffer_Click find or read resources by this key.
        For Each dr As DataRow In dtResource.Rows
            NodeText = dr("ResourceID") & " | " & dr("ResourceName")
            NodeName = dr("ResourceID")
            tvRescource.Nodes.Add(NodeName, NodeText, 1, 1)
        Next
        ' Child keys are "Buffer;<BufNo>" and "Operation;<OpNo>", which tvRescource_AfterSelect
        ' splits on ";" to tell the kinds apart. The image indexes 3 and 2 set the icons.
        For Each treenode As TreeNode In tvRescource.Nodes
            For Each dr As DataRow In dtBuffer.Select("ResourceId =" & treenode.Name, "BufNo ASC")
                NodeText = dr("BufNo") & " | " & dr("Description")
                NodeName = "Buffer" & ";" & dr("BufNo")
                treenode.Nodes.Add(NodeName, NodeText, 3, 3)
            Next
            For Each dr As DataRow In dtOperation.Select("ResourceID =" & treenode.Name, "OpNo ASC")
                NodeText = dr("OpNo") & " | " & dr("Description")
                NodeName = "Operation" & ";" & dr("OpNo")
                treenode.Nodes.Add(NodeName, NodeText, 2, 2)
            Next
        Next
    End Sub

    ''' <summary>
    ''' A root node loads its own resource. For a child node the parent's key is the resource, and
    ''' the part after ";" is passed as OpNo for an operation or as BufNo for a buffer.
    ''' </summary>
    Private Sub tvRescource_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvRescource.AfterSelect
        If tvRescource.SelectedNode.Parent Is Nothing Then
            LoadData(tvRescource.SelectedNode.Name)
        Else
            Dim ParentText() As String = tvRescource.SelectedNode.Name.Split(";")
            Select Case ParentText(0)
                Case "Buffer"
                    LoadData(tvRescource.SelectedNode.Parent.Name, , ParentText(1))
                Case "Operation"
                    LoadData(tvRescource.SelectedNode.Parent.Name, ParentText(1))
            End Select
        End If

        ' Write and admin rights get delete and edit only here, after a node has been selected.
        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttAddResource.Enabled = False
                bttDelResource.Enabled = False
                bttEdit.Enabled = False

            Case UserRights.Schreiben, UserRights.Admin
                bttAddResource.Enabled = True
                bttDelResource.Enabled = True
                bttEdit.Enabled = True
        End Select

    End Sub

    ''' <summary>
    ''' View state: every input and editing button is disabled, and HideSelection hides the list
    ''' selections when the lists lose focus.
    ''' </summary>
    Private Sub forbidEdit()

        bttAddBuffer.Enabled = False
        bttDeleteBuffer.Enabled = False
        bttDeleteOperation.Enabled = False
        bttAddOperation.Enabled = False
        bttSave.Enabled = False
        txtIPAddress.Enabled = False
        txtResourceDescription.Enabled = False
        txtResourceId.Enabled = False
        txtResourceName.Enabled = False
        chkParallel.Enabled = False
        lPicture.Visible = False
        txtPicture.Visible = False
        txtPicture.Enabled = False
        bttPicture.Visible = False
        bttPicture.Enabled = False
        lvBuffers.HideSelection = True
        lvOperations.HideSelection = True
        bttEditOperation.Enabled = False
        bttEditBuffer.Enabled = False
        cbPlcType.Enabled = False
        txtWebPage.Enabled = False
        chkBrowser.Enabled = False
        cbTopology.Enabled = False
        dgvTopologie.ReadOnly = True
        dgvTopologie.Enabled = False
    End Sub

    ''' <summary>
    ''' The edit and delete buttons of each list are enabled only when that list has rows. Handlers
    ''' that change a list call this again afterwards so the buttons follow the row count.
    ''' </summary>
    Private Sub allowEdit()
        bttAddBuffer.Enabled = True
        If lvBuffers.Items.Count > 0 Then
            bttDeleteBuffer.Enabled = True
            bttEditBuffer.Enabled = True
        Else
            bttDeleteBuffer.Enabled = False
            bttEditBuffer.Enabled = False
        End If

        If lvOperations.Items.Count > 0 Then
            bttDeleteOperation.Enabled = True
            bttEditOperation.Enabled = True
        Else
            bttDeleteOperation.Enabled = False
            bttEditOperation.Enabled = False
        End If
        bttAddOperation.Enabled = True
        bttSave.Enabled = True
        txtIPAddress.Enabled = True
        txtResourceDescription.Enabled = True
        txtResourceId.Enabled = True
        txtResourceName.Enabled = True
        chkParallel.Enabled = True
        bttPicture.Visible = True
        bttPicture.Enabled = True
        lvBuffers.HideSelection = False
        lvOperations.HideSelection = False
        cbPlcType.Enabled = True
        txtWebPage.Enabled = True
        chkBrowser.Enabled = True
        cbTopology.Enabled = True
        dgvTopologie.ReadOnly = False
        dgvTopologie.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills all edit controls for one resource from the cached tables filled by genTreeview. The
    ''' ID must exist in dtResource, otherwise dataRowResource(0) throws. A BufNo above 0 preselects
    ''' that buffer's row.
    ''' </summary>
    Private Sub LoadData(ByVal ResourceID As Integer, Optional ByVal OpNo As Integer = 0, Optional ByVal BufNo As Integer = 0)

        forbidEdit()
        Dim dataRowResource() As DataRow = dtResource.Select("ResourceID =" & ResourceID)
        Dim dataRowOperation() As DataRow = dtOperation.Select("ResourceID =" & ResourceID)
        Dim dataRowBuffer() As DataRow = dtBuffer.Select("ResourceID =" & ResourceID)
        lvBuffers.Items.Clear()
        lvOperations.Items.Clear()

        txtIPAddress.Text = dataRowResource(0)("IP")
        txtResourceDescription.Text = dataRowResource(0)("Description")
        txtResourceId.Text = dataRowResource(0)("ResourceID")
        txtResourceName.Text = dataRowResource(0)("ResourceName")
        ' ParallelProcessing and DefaultBrowser are converted straight to Boolean. WebPage goes
        ' through ToString, so a database null shows as empty text.
        chkParallel.Checked = dataRowResource(0)("ParallelProcessing")
        cbPlcType.SelectedValue = dataRowResource(0)("PlcType")
        txtWebPage.Text = dataRowResource(0)("WebPage").ToString
        chkBrowser.Checked = dataRowResource(0)("DefaultBrowser")
        ' If the combo already holds this resource's topology type, setting SelectedValue would
        ' not raise SelectedIndexChanged, so the existing grid rows get their targets here.
        ' Otherwise setting SelectedValue in the Else branch fires
        ' cbTopology_SelectedIndexChanged, which rebuilds the rows and fills them.
        If cbTopology.SelectedValue = dataRowResource(0)("TopologyType") Then
            Try
                Dim mycell As DataGridViewRow
                For Each mycell In dgvTopologie.Rows
                    ' Finds the link by source ID, source position (cell 0) and shunt (cell 1) and
                    ' takes the first match's ResourceTarget. If a row has no stored link, (0)
                    ' throws and the Catch ends the loop, so that row and all later rows stay
                    ' unfilled.
                    Dim Resource As String = dtTopology.Select("SourceId = " & txtResourceId.Text & " AND SourcePositionId = " & mycell.Cells(0).Value & " AND ShuntId = " & mycell.Cells(1).Value)(0)("ResourceTarget")
                    mycell.Cells(2).Value = Resource
                Next
            Catch ex As Exception
            End Try

        Else
            cbTopology.SelectedValue = dataRowResource(0)("TopologyType")
        End If
        txtPicture.Text = dataRowResource(0)("Picture")
        Try
            pbResource.ImageLocation = dataRowResource(0)("Picture")
        Catch ex As Exception

        End Try


        ' A single connection serves both per-buffer queries and the buffer-position reload.
        Dim dbCommand As New DbCommand

        dbCommand.Open()

        For Each drb As DataRow In dataRowBuffer
            ' Counts the tblBufferPos rows of this resource and buffer. When there are none the
            ' query returns no row and the count stays 0.
            Dim dtbuffposOLD As DataTable = dbCommand.SqlCommand("SELECT Count(tblBufferPos.ResourceId) AS Positions FROM tblBufferPos GROUP BY tblBufferPos.ResourceId, tblBufferPos.BufNo HAVING (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=" & drb("BufNo") & "));")
            Dim iPositions As Integer = 0
            If dtbuffposOLD.Rows.Count > 0 Then iPositions = dtbuffposOLD.Rows(0)("Positions")
            Dim strZones As String = "all"
            ' Lists the part descriptions whose PNo group is used as a zone by any position of
            ' this buffer, joined as "Gear; Shaft; ". If no position has such a zone, "all" is
            ' shown.
            Dim dtPart As DataTable = dbCommand.SqlCommand("SELECT tblPNoGroup.PNo, tblParts.Description FROM tblParts INNER JOIN (tblBufferPos INNER JOIN tblPNoGroup ON tblBufferPos.Zone = tblPNoGroup.Id) ON tblParts.PNo = tblPNoGroup.PNo GROUP BY tblPNoGroup.PNo, tblBufferPos.ResourceId, tblBufferPos.BufNo, tblParts.Description HAVING (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=" & drb("BufNo") & "));")
            If dtPart.Rows.Count > 0 Then
                strZones = ""
                For Each dr As DataRow In dtPart.Rows
                    strZones &= dr("Description") & "; "
                Next
            End If
            ' The column order is BufNo, description, position count, type text, parts and belt
            ' number. bttSave_Click and bttEditBuffer_Click read the columns by these indexes.
            With lvBuffers.Items.Add(drb("BufNo"))
                .SubItems.Add(drb("Description"))
                .SubItems.Add(iPositions)
                .SubItems.Add(drb("Type"))
                .SubItems.Add(strZones)
                .SubItems.Add(drb("BeltNo"))
            End With
        Next
        ' Reloading here drops any unsaved position edits made while another resource was shown.
        dtBufferNew = dbCommand.SqlCommand("SELECT BufNo, BufPos, Type, Zone, PNoGroup FROM tblBufferPos WHERE ResourceId=" & ResourceID)

        dbCommand.Close()
        ' Assumes the buffers are numbered 1 to n in list order, so BufNo 3 selects list index 2.
        If BufNo > 0 Then lvBuffers.Items(BufNo - 1).Selected = True

        ' Column 3 (OffsetTime) is only shown for resources with parallel processing. A width of 0
        ' hides it, and chkParallel_CheckedChanged applies the same rule.
        If dataRowResource(0)("ParallelProcessing") Then
            lvOperations.Columns(3).Width = 85
        Else
            lvOperations.Columns(3).Width = 0
        End If

        ' The column order is OpNo, description, working time, offset time, electric energy and
        ' compressed air. bttSave_Click and bttEditOperation_Click read SubItems 2 to 5 by these
        ' positions.
        For Each drO As DataRow In dataRowOperation
            With lvOperations.Items.Add(drO("OpNo"))
                .SubItems.Add(drO("Description"))
                .SubItems.Add(drO("WorkingTime"))
                .SubItems.Add(drO("OffsetTime"))
                .SubItems.Add(drO("ElectricEnergy"))
                .SubItems.Add(drO("CompressedAir"))
            End With
        Next
        Try
            If lvOperations.Items.Count > 0 Then lvOperations.Items(0).Selected = True
        Catch ex As Exception

        End Try
        Try
            If lvBuffers.Items.Count > 0 Then lvBuffers.Items(0).Selected = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the current ID as the row key before the ID box becomes editable, so a changed ID is
    ''' saved onto the original row.
    ''' </summary>
    Private Sub bttEdit_Click(sender As System.Object, e As System.EventArgs) Handles bttEdit.Click
        allowEdit()
        ResourceID = txtResourceId.Text
    End Sub

    Private Sub bttPicture_Click(sender As System.Object, e As System.EventArgs) Handles bttPicture.Click
        Dim strAktPicture As String
        ' The file dialog starts in the Pictures folder under the program's start directory.
        OpenFileDialogPicture.InitialDirectory = Application.StartupPath & "\Pictures"
        If OpenFileDialogPicture.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        strAktPicture = OpenFileDialogPicture.FileName

        ' If the chosen file lies under the executable's folder, that folder prefix is removed to
        ' keep a relative path. For example, "<exe folder>\Pictures\a.png" becomes
        ' "Pictures\a.png".
        If strAktPicture > "" Then
            Dim pathbin As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\"
            If strAktPicture.Contains(pathbin) Then strAktPicture = strAktPicture.Replace(pathbin, "")
            txtPicture.Text = strAktPicture
        End If
    End Sub

    ''' <summary>
    ''' The preview follows the text, so picking a file, typing a path, or Clear setting the default
    ''' picture all update pbResource.
    ''' </summary>
    Private Sub txtPicture_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPicture.TextChanged
        pbResource.ImageLocation = txtPicture.Text
    End Sub

    ''' <summary>
    ''' Saves the form to the database. If a row with the key ResourceID exists, it is updated;
    ''' otherwise a new one is inserted. In both cases the child rows (buffers, positions,
    ''' operations, topology) are deleted under the old key and reinserted under the ID in the box.
    ''' Afterwards the tree is rebuilt and the resource is reselected.
    ''' </summary>
    Private Sub bttSave_Click(sender As System.Object, e As System.EventArgs) Handles bttSave.Click
        Dim res As Integer
        Dim dbCommand As New DbCommand
        dbCommand.Open()

        ' A key of 0 means a new resource or an edit that was not started with bttEdit, so the
        ' box's ID is used as the key. CInt on the next line throws if the box is empty or not
        ' numeric.
        If ResourceID = 0 Then ResourceID = txtResourceId.Text
        Dim iResourceId As Integer = CInt(txtResourceId.Text)
        ' The UPDATE writes the new ID but matches the old key, so renumbering a resource keeps
        ' its row.
        If dbCommand.SqlCommand("SELECT * FROM tblResource WHERE ResourceID = " & ResourceID).Rows.Count > 0 Then
            'Prüfen ob da Buffernummern verändert wurden.
            dbCommand.SqlCommand("UPDATE tblResource SET ResourceID =" & iResourceId & ", ResourceName = '" & SqlText(txtResourceName.Text) & "', Description = '" & SqlText(txtResourceDescription.Text) & "',PlcType=" & cbPlcType.SelectedValue & " ,IP = '" & SqlText(txtIPAddress.Text) & "', Picture = '" & SqlText(txtPicture.Text) & "' , ParallelProcessing = " & chkParallel.Checked & ", WebPage='" & SqlText(txtWebPage.Text) & "', DefaultBrowser=" & chkBrowser.Checked & ", TopologyType=" & cbTopology.SelectedValue & " WHERE ResourceID =" & ResourceID & ";")
            res = MessageBox.Show("Have you changed the buffer configuration?", "Buffers", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' Answering No leaves tblBuffer and tblBufferPos untouched. Yes replaces them from the
            ' buffer list and dtBufferNew.
            If res = DialogResult.No Then
            Else
                dbCommand.SqlCommand("DELETE * FROM tblBuffer WHERE ResourceID=" & ResourceID)
                For Each Item As ListViewItem In lvBuffers.Items
                    ' The numeric buffer type is looked up from the text in column 3. Rows(0)
                    ' requires a tblBufferType row with exactly that description.
                    Dim strType As DataTable = dbCommand.SqlCommand("SELECT Type FROM tblBufferType WHERE Description = '" & SqlText(Item.SubItems(3).Text) & "'")
                    dbCommand.SqlCommand("INSERT INTO tblBuffer(ResourceID, BufNo, Description, Type, BeltNo) VALUES(" & iResourceId & ", " & CInt(Item.Text) & ", '" & SqlText(Item.SubItems(1).Text) & "', " & strType.Rows(0)("Type") & ", " & CInt(Item.SubItems(5).Text) & ")")
                Next
                dbCommand.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceID=" & ResourceID)
                For Each dr As DataRow In dtBufferNew.Rows
                    dbCommand.SqlCommand("INSERT INTO tblBufferPos(ResourceID, BufNo, BufPos, Type, Zone, PNoGroup) VALUES(" & iResourceId & ", " & dr("BufNo") & ", " & dr("BufPos") & ", " & dr("Type") & ", " & dr("Zone") & ", " & dr("PNoGroup") & ")")
                Next
                MessageBox.Show("The buffers are cleared now. Please check the buffers for this Resource.", "Buffers", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' Operations are always replaced, one row per list item. Every numeric column must
            ' hold an integer for CInt.
            dbCommand.SqlCommand("DELETE * FROM tblResourceOperation WHERE ResourceID=" & ResourceID)
            For Each Item As ListViewItem In lvOperations.Items
                dbCommand.SqlCommand("INSERT INTO tblResourceOperation(ResourceID, OpNo, WorkingTime, OffsetTime, ElectricEnergy, CompressedAir) VALUES(" & iResourceId & ", " & CInt(Item.Text) & ", " & CInt(Item.SubItems(2).Text) & ", " & CInt(Item.SubItems(3).Text) & ", " & CInt(Item.SubItems(4).Text) & ", " & CInt(Item.SubItems(5).Text) & ")")
            Next
            'Save Topology
            dbCommand.SqlCommand("DELETE * FROM tblTopology WHERE SourceID=" & ResourceID)
            ' Each grid row becomes one tblTopology row. Cell 0 is stored as SourcePositionId and
            ' cell 1 as ShuntId. The first and third parts of the cell 2 text, such as "3" and
            ' "P2" becoming 2, go into TargetId and TargetPositionId.
            For Each mycell As DataGridViewRow In dgvTopologie.Rows

                Dim iSourceResource As Integer
                Dim iSourcePos As Integer
                Dim iShunt As Integer
                Dim iTargetPos As Integer


                ' The Try covers a single row, so a row that cannot be parsed shows its error and
                ' the remaining rows are still saved.
                Try
                    ' An empty target cell is saved with target 0 and position 0, which is the
                    ' same form bttDelResource_Click leaves behind for removed targets.
                    If mycell.Cells(2).Value IsNot Nothing Then
                        Dim aEachString() As String = Split(mycell.Cells(2).Value.ToString, " | ")
                        iSourceResource = aEachString(0)
                        iSourcePos = Replace(aEachString(2), "P", "")
                    Else
                        iSourceResource = 0
                        iSourcePos = 0
                    End If

                    iTargetPos = mycell.Cells(0).Value
                    iShunt = mycell.Cells(1).Value
                    dbCommand.SqlCommand("INSERT INTO tblTopology(SourceId, TargetId, SourcePositionId, ShuntId, TargetPositionId) VALUES(" & iResourceId & ", " & iSourceResource & ", " & iTargetPos & ", " & iShunt & ", " & iSourcePos & ")")
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
        Else
            'Insert Command
            dbCommand.SqlCommand("INSERT INTO tblResource(ResourceID, ResourceName, Description, PlcType, IP, Picture, ParallelProcessing, WebPage, DefaultBrowser, TopologyType) VALUES(" & iResourceId & ", '" & SqlText(txtResourceName.Text) & "', '" & SqlText(txtResourceDescription.Text) & "', " & cbPlcType.SelectedValue & ", '" & SqlText(txtIPAddress.Text) & "', '" & SqlText(txtPicture.Text) & "', " & chkParallel.Checked & ", '" & SqlText(txtWebPage.Text) & "', " & chkBrowser.Checked & ", " & cbTopology.SelectedValue & ")")
            dbCommand.SqlCommand("DELETE * FROM tblBuffer WHERE ResourceID=" & ResourceID)
            For Each Item As ListViewItem In lvBuffers.Items
                Dim strType As DataTable = dbCommand.SqlCommand("SELECT Type FROM tblBufferType WHERE Description = '" & SqlText(Item.SubItems(3).Text) & "'")
                dbCommand.SqlCommand("INSERT INTO tblBuffer(ResourceID, BufNo, Description, Type, BeltNo) VALUES(" & iResourceId & ", " & CInt(Item.Text) & ", '" & SqlText(Item.SubItems(1).Text) & "', " & strType.Rows(0)("Type") & ", " & CInt(Item.SubItems(5).Text) & ")")
            Next

            dbCommand.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceID=" & ResourceID)
            For Each dr As DataRow In dtBufferNew.Rows
                dbCommand.SqlCommand("INSERT INTO tblBufferPos(ResourceID, BufNo, BufPos, Type, Zone, PNoGroup) VALUES(" & iResourceId & ", " & dr("BufNo") & ", " & dr("BufPos") & ", " & dr("Type") & ", " & dr("Zone") & ", " & dr("PNoGroup") & ")")
            Next


            For Each Item As ListViewItem In lvOperations.Items
                dbCommand.SqlCommand("INSERT INTO tblResourceOperation(ResourceID, OpNo, WorkingTime, OffsetTime, ElectricEnergy, CompressedAir) VALUES(" & iResourceId & ", " & CInt(Item.Text) & ", " & CInt(Item.SubItems(2).Text) & ", " & CInt(Item.SubItems(3).Text) & ", " & CInt(Item.SubItems(4).Text) & ", " & CInt(Item.SubItems(5).Text) & ")")
            Next

            'Save Topology
            dbCommand.SqlCommand("DELETE * FROM tblTopology WHERE SourceID=" & ResourceID)
            For Each mycell As DataGridViewRow In dgvTopologie.Rows

                Dim iSourceResource As Integer
                Dim iSourcePos As Integer
                Dim iShunt As Integer
                Dim iTargetPos As Integer


                Try
                    ' This branch has no check for an empty cell. Reading Value.ToString of an
                    ' empty cell throws, the message is shown, and that row is not saved.
                    Dim aEachString() As String = Split(mycell.Cells(2).Value.ToString, " | ")
                    iSourceResource = aEachString(0)
                    iSourcePos = Replace(aEachString(2), "P", "")
                    iTargetPos = mycell.Cells(0).Value
                    iShunt = mycell.Cells(1).Value
                    dbCommand.SqlCommand("INSERT INTO tblTopology(SourceId, TargetId, SourcePositionId, ShuntId, TargetPositionId) VALUES(" & iResourceId & ", " & iSourceResource & ", " & iTargetPos & ", " & iShunt & ", " & iSourcePos & ")")
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            ' A new resource also gets a status row in Main's raw machine state table, with its ID
            ' followed by eight zeros.
            Main.dtMachineStatesRaw.Rows.Add(txtResourceId.Text, 0, 0, 0, 0, 0, 0, 0, 0)

            Dim picGrey As Image
            ' These default picture paths are relative, so they are resolved against the current
            ' working directory.
            picGrey = Image.FromFile("Pictures" & "/Default/grey.png")

            Dim picRed As Image
            picRed = Image.FromFile("Pictures" & "/Default/red.png")

            Dim picLand As Image
            ' If the resource picture cannot be loaded, the default empty picture is used instead.
            Try
                picLand = Image.FromFile(txtPicture.Text)
            Catch ex As Exception
                picLand = Image.FromFile("Pictures" & "/Default/Empty.png")
            End Try

            Dim t As New Tools
            Dim picMachineKanban As Image
            ' The picture is resized with Tools.PicResizeByHeight using 40 before it is added to
            ' Main's machine state table.
            picMachineKanban = t.PicResizeByHeight(picLand, 40)

            ' Column order for Main.dtMachineStates: thumbnail, ID, name, red image, seven grey
            ' images, IP address, and red image again.
            Main.dtMachineStates.Rows.Add(picMachineKanban, txtResourceId.Text, txtResourceName.Text, picRed, picGrey, picGrey, picGrey, picGrey, picGrey, picGrey, picGrey, txtIPAddress.Text, picRed)
        End If
        dbCommand.Close()
        ' Returns to view mode, rebuilds the tree from the database, and reselects the saved
        ' resource. The selection fires AfterSelect, which reloads the form through LoadData.
        forbidEdit()


        genTreeview()
        For Each TreeNode As TreeNode In tvRescource.Nodes
            If TreeNode.Name = txtResourceId.Text Then
                tvRescource.SelectedNode = TreeNode
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts a new resource. The 0 key makes bttSave_Click take its ID from the box and insert the
    ''' row.
    ''' </summary>
    Private Sub bttAddResource_Click(sender As System.Object, e As System.EventArgs) Handles bttAddResource.Click
        tvRescource.SelectedNode = Nothing
        Clear()
        ResourceID = 0
    End Sub

    ''' <summary>
    ''' Empties the form for a new resource and enters edit mode. It also clears the cached buffer,
    ''' position, topology and operation rows, which stay empty until genTreeview reloads them after
    ''' a save or delete.
    ''' </summary>
    Private Sub Clear()
        txtIPAddress.Text = ""
        txtPicture.Text = "Pictures/Default/NoPicture.png"
        txtResourceDescription.Text = ""
        txtResourceId.Text = ""
        txtResourceName.Text = ""
        lvBuffers.Items.Clear()
        lvOperations.Items.Clear()
        ' Selects topology type 0, if the type table has one (the type query keeps IDs of 0 and
        ' up). This rebuilds the grid through cbTopology_SelectedIndexChanged.
        cbTopology.SelectedValue = 0
        dtBuffer.Rows.Clear()
        dtBufferNew.Rows.Clear()
        dtTopology.Rows.Clear()
        dtOperation.Rows.Clear()
        ' Both lists are now empty, so allowEdit leaves the buffer and operation edit and delete
        ' buttons disabled.
        allowEdit()
    End Sub

    ''' <summary>
    ''' The OpNo of every listed operation is passed to SetupResOp together with the parallel flag.
    ''' A returned OpNo above 0 means an operation was chosen, and it is appended to the list only;
    ''' the database is written on save.
    ''' </summary>
    Private Sub bttAddOperation_Click(sender As System.Object, e As System.EventArgs) Handles bttAddOperation.Click
        Dim strOperations As New ArrayList
        Dim intOpAnz As Integer = 0
        For Each item As ListViewItem In lvOperations.Items
            strOperations.Add(item.Text)
            intOpAnz += 1
        Next

        Dim frmOperation As New SetupResOp(0, 0, 0, chkParallel.Checked, strOperations, 0, 0)
        frmOperation.ShowDialog()
        If frmOperation.OpNo > 0 Then
            With lvOperations.Items.Add(frmOperation.OpNo)
                .SubItems.Add(frmOperation.Description)
                .SubItems.Add(frmOperation.WorkingTime)
                .SubItems.Add(frmOperation.OffsetTime)
                .SubItems.Add(frmOperation.ElectricEnergy)
                .SubItems.Add(frmOperation.CompressedAir)
            End With
        End If

        allowEdit()
    End Sub

    ''' <summary>
    ''' Removes only the list row; the database changes on save. With nothing selected,
    ''' SelectedItems(0) throws.
    ''' </summary>
    Private Sub bttDeleteOperation_Click(sender As System.Object, e As System.EventArgs) Handles bttDeleteOperation.Click
        lvOperations.SelectedItems(0).Remove()
    End Sub

    ''' <summary>
    ''' After OK, the resource and its operations, buffers, positions and outgoing topology links
    ''' are deleted right away, and links that point to it are reset to target 0 and position 0.
    ''' With a child node selected, the parent node holds the resource ID.
    ''' </summary>
    Private Sub bttDelResource_Click(sender As System.Object, e As System.EventArgs) Handles bttDelResource.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete the Resource '" & txtResourceName.Text & "'", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If result = DialogResult.Cancel Then

        ElseIf result = DialogResult.OK Then
            Dim intResource As Integer
            If tvRescource.SelectedNode.Parent Is Nothing Then
                intResource = tvRescource.SelectedNode.Name
            Else
                intResource = tvRescource.SelectedNode.Parent.Name
            End If
            Dim dbCommand As New DbCommand
            dbCommand.Open()
            dbCommand.SqlCommand("DELETE * FROM tblResourceOperation WHERE ResourceID=" & intResource)
            dbCommand.SqlCommand("DELETE * FROM tblBuffer WHERE ResourceID=" & intResource)
            dbCommand.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceID=" & intResource)
            dbCommand.SqlCommand("DELETE * FROM tblResource WHERE ResourceID=" & intResource)
            dbCommand.SqlCommand("DELETE * FROM tblTopology WHERE SourceId=" & intResource)
            'also delete Targets in Topology = 0
            dbCommand.SqlCommand("UPDATE tblTopology SET TargetId = 0, TargetPositionId = 0  WHERE TargetId=" & intResource)


            dbCommand.Close()

            ' The matching rows in Main's machine state tables are deleted by their ID column.
            Dim myDataRowsMachineState() As DataRow = Main.dtMachineStates.Select("ID=" & intResource)

            For Each item1 As DataRow In myDataRowsMachineState
                item1.Delete()
            Next

            Dim myDataRowsMachineStateRaw() As DataRow = Main.dtMachineStatesRaw.Select("ID=" & intResource)

            For Each item1 As DataRow In myDataRowsMachineStateRaw
                item1.Delete()
            Next

            ' Rebuilds the tree. If resources remain, the first one is selected, which loads it
            ' through AfterSelect. Otherwise every control is blanked by hand.
            genTreeview()
            If tvRescource.Nodes.Count > 0 Then
                tvRescource.SelectedNode = tvRescource.Nodes(0)
                tvRescource.Select()
            Else
                txtIPAddress.Text = ""
                txtResourceDescription.Text = ""
                txtResourceId.Text = ""
                txtResourceName.Text = ""
                chkParallel.Checked = False
                cbPlcType.SelectedIndex = 0
                txtWebPage.Text = ""
                chkBrowser.Checked = False
                pbResource.Image = Nothing
                dgvTopologie.Rows.Clear()
                lvBuffers.Items.Clear()
                lvOperations.Items.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens SetupResOp with the selected row's OpNo, working time, offset time, energy and air
    ''' values. If it returns an OpNo above 0, that row is overwritten in place. With no row
    ''' selected the Catch ends the handler silently.
    ''' </summary>
    Private Sub bttEditOperation_Click(sender As System.Object, e As System.EventArgs) Handles bttEditOperation.Click
        Try

            Dim strOperations As New ArrayList
            Dim intOpAnz As Integer = 0
            For Each item As ListViewItem In lvOperations.Items
                strOperations.Add(item.Text)
                intOpAnz += 1
            Next

            Dim frmOperation As New SetupResOp(CInt((lvOperations.SelectedItems(0).Text)), CInt(lvOperations.SelectedItems(0).SubItems(2).Text), _
                                               CInt(lvOperations.SelectedItems(0).SubItems(3).Text), chkParallel.Checked, strOperations, CInt(lvOperations.SelectedItems(0).SubItems(4).Text), CInt(lvOperations.SelectedItems(0).SubItems(5).Text))
            frmOperation.ShowDialog()

            If frmOperation.OpNo > 0 Then
                Dim index As Integer = lvOperations.SelectedItems(0).Index

                lvOperations.Items(index).SubItems(0).Text = frmOperation.OpNo
                lvOperations.Items(index).SubItems(1).Text = frmOperation.Description
                lvOperations.Items(index).SubItems(2).Text = frmOperation.WorkingTime
                lvOperations.Items(index).SubItems(3).Text = frmOperation.OffsetTime
                lvOperations.Items(index).SubItems(4).Text = frmOperation.ElectricEnergy
                lvOperations.Items(index).SubItems(5).Text = frmOperation.CompressedAir
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The new buffer number is the row count plus one, so with 2 buffers it is 3. SetupBuffer gets
    ''' dtBufferNew and, when a BufferNo above 0 comes back, its BufPos table replaces dtBufferNew.
    ''' </summary>
    Private Sub bttAddBuffer_Click(sender As System.Object, e As System.EventArgs) Handles bttAddBuffer.Click
        Dim strPossibleParts As String
        Dim intBufferType As Integer = 1
        Dim intBufNo As Integer = lvBuffers.Items.Count + 1
        Dim frmBuffer As New SetupBuffer(intBufNo, "", intBufferType, dtBufferNew, 0)
        frmBuffer.ShowDialog()
        Dim dbCommand As New DbCommand
        dbCommand.Open()
        If frmBuffer.BufferNo > 0 Then
            dtBufferNew = frmBuffer.BufPos
            strPossibleParts = ""
            ' Collects the part descriptions for every zone above 0 on this buffer's positions.
            ' Duplicates are skipped with a substring test on the text built so far, so a
            ' description contained in one already listed is also skipped. If no parts are found,
            ' "all" is shown.
            For Each dr As DataRow In dtBufferNew.Select("BufNo =" & frmBuffer.BufferNo)
                If dr("Zone") > 0 Then
                    Dim dt As DataTable = dbCommand.SqlCommand("SELECT tblParts.Description FROM tblPNoGroup INNER JOIN tblParts ON tblPNoGroup.PNo = tblParts.PNo WHERE tblPNoGroup.Id=" & dr("Zone"))
                    For Each dr0 As DataRow In dt.Rows
                        If Not strPossibleParts.Contains(dr0("Description")) Then strPossibleParts &= dr0("Description") & "; "
                    Next
                End If
            Next
            If strPossibleParts = "" Then strPossibleParts = "all"
            Dim strBufTyp As String = "storage"
            ' Type numbers map to the texts shown in column 3. These texts must match
            ' tblBufferType descriptions, because bttSave_Click looks up the type by them, and
            ' bttEditBuffer_Click maps them back to numbers. Any other number keeps "storage".
            Select Case frmBuffer.BufferType
                Case 1
                    strBufTyp = "storage"
                Case 2
                    strBufTyp = "fifo"
                Case 3
                    strBufTyp = "stack"
                    'AGV
                Case 10
                    strBufTyp = "to AGV"
                Case 11
                    strBufTyp = "from AGV"
                Case 12
                    strBufTyp = "from to AGV"
            End Select
            ' The position count is the number of dtBufferNew rows with this buffer number.
            Dim intPos As Integer = dtBufferNew.Select("BufNo=" & frmBuffer.BufferNo).Length
            With lvBuffers.Items.Add(frmBuffer.BufferNo)
                .SubItems.Add(frmBuffer.Description)
                .SubItems.Add(intPos)
                .SubItems.Add(strBufTyp)
                .SubItems.Add(strPossibleParts)
                .SubItems.Add(frmBuffer.BeltNo)
            End With
        End If
        dbCommand.Close()
        allowEdit()
    End Sub

    ''' <summary>
    ''' Turns the type text of the selected row back into its number, opens SetupBuffer with the
    ''' row's values and dtBufferNew, then rewrites that row in place in the same way
    ''' bttAddBuffer_Click builds a new one. Unknown type text falls back to 1.
    ''' </summary>
    Private Sub bttEditBuffer_Click(sender As System.Object, e As System.EventArgs) Handles bttEditBuffer.Click
        Dim intBufferType As Integer = 1
        If lvBuffers.SelectedItems.Count > 0 Then
            Select Case lvBuffers.SelectedItems(0).SubItems(3).Text
                Case "storage"
                    intBufferType = 1
                Case "fifo"
                    intBufferType = 2
                Case "stack"
                    intBufferType = 3
                Case "to AGV"
                    intBufferType = 10
                Case "from AGV"
                    intBufferType = 11
                Case "from to AGV"
                    intBufferType = 12
            End Select
            Dim strDescription As String = lvBuffers.SelectedItems(0).SubItems(1).Text

            Dim frmBuffer As New SetupBuffer(lvBuffers.SelectedItems(0).Text, strDescription, intBufferType, dtBufferNew, lvBuffers.SelectedItems(0).SubItems(5).Text)
            frmBuffer.ShowDialog()

            Dim dbCommand As New DbCommand
            dbCommand.Open()
            If frmBuffer.BufferNo > 0 Then
                dtBufferNew = frmBuffer.BufPos
                Dim strPossibleParts As String = ""
                For Each dr As DataRow In dtBufferNew.Select("BufNo =" & frmBuffer.BufferNo)
                    If dr("Zone") > 0 Then
                        Dim dt As DataTable = dbCommand.SqlCommand("SELECT tblParts.Description FROM tblPNoGroup INNER JOIN tblParts ON tblPNoGroup.PNo = tblParts.PNo WHERE tblPNoGroup.Id=" & dr("Zone"))
                        For Each dr0 As DataRow In dt.Rows
                            If Not strPossibleParts.Contains(dr0("Description")) Then strPossibleParts &= dr0("Description") & "; "
                        Next
                    End If
                Next
                If strPossibleParts = "" Then strPossibleParts = "all"
                Dim strBufTyp As String = "storage"
                Select Case frmBuffer.BufferType
                    Case 1
                        strBufTyp = "storage"
                    Case 2
                        strBufTyp = "fifo"
                    Case 3
                        strBufTyp = "stack"
                    Case 10
                        strBufTyp = "to AGV"
                    Case 11
                        strBufTyp = "from AGV"
                    Case 12
                        strBufTyp = "from to AGV"
                End Select
                Dim intPos As Integer = dtBufferNew.Select("BufNo=" & frmBuffer.BufferNo).Length
                Dim index As Integer = lvBuffers.SelectedItems(0).Index
                lvBuffers.Items(index).SubItems(0).Text = frmBuffer.BufferNo
                lvBuffers.Items(index).SubItems(1).Text = frmBuffer.Description
                lvBuffers.Items(index).SubItems(2).Text = intPos
                lvBuffers.Items(index).SubItems(3).Text = strBufTyp
                lvBuffers.Items(index).SubItems(4).Text = strPossibleParts
                lvBuffers.Items(index).SubItems(5).Text = frmBuffer.BeltNo

            End If
            dbCommand.Close()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected buffer and its positions in the database immediately, keyed by the
    ''' ResourceID field. It then rebuilds the tree and reselects the resource shown in the ID box,
    ''' so LoadData refreshes the lists. With no row selected, the Catch ends the handler.
    ''' </summary>
    Private Sub bttDeleteBuffer_Click(sender As System.Object, e As System.EventArgs) Handles bttDeleteBuffer.Click
        Try
            If lvBuffers.Items.Count > 0 Then
                Dim dbCommand As New DbCommand
                Dim BufNo As Integer = lvBuffers.SelectedItems(0).Text
                dbCommand.Open()
                dbCommand.SqlCommand("DELETE tblBuffer.* FROM tblBuffer WHERE (((tblBuffer.ResourceId)=" & ResourceID & ") AND ((tblBuffer.BufNo)=" & BufNo & "));")
                dbCommand.SqlCommand("DELETE tblBufferPos.* FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=" & BufNo & "));")
                dbCommand.Close()

                forbidEdit()
                genTreeview()
                For Each TreeNode As TreeNode In tvRescource.Nodes
                    If TreeNode.Name = txtResourceId.Text Then
                        tvRescource.SelectedNode = TreeNode
                    End If
                Next
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub chkParallel_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkParallel.CheckedChanged
        If chkParallel.Checked = True Then
            lvOperations.Columns(3).Width = 85
        Else
            lvOperations.Columns(3).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Lets through only the top-row digits (key codes 48 to 57), the keypad digits, Backspace,
    ''' Decimal and NumLock. Every other key is suppressed.
    ''' </summary>
    Private Sub txtResourceId_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtResourceId.KeyDown
        Select Case e.KeyCode
            Case 48 To 57, Keys.Back, Keys.Decimal, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock

            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToolStripMenuItem.Click

    End Sub

    Private Sub tvRescource_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tvRescource.MouseDown
        Dim treeViewItem As TreeNode
        treeViewItem = tvRescource.GetNodeAt(e.X, e.Y)
        If e.Button = MouseButtons.Right Then

        End If
    End Sub

    ''' <summary>
    ''' Shows the picture of the selected topology type and creates one grid row per source position
    ''' and shunt pair. For example, type 3 gives (1,1), (2,1) and (2,2), and any other type leaves
    ''' the grid empty.
    ''' </summary>
    Private Sub cbTopology_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbTopology.SelectedIndexChanged
        Try
            Dim iTopology As Integer = cbTopology.SelectedValue
            Dim dataRowTopology() As DataRow = dtTopologyType.Select("ID = " & iTopology)
            pbTopology.ImageLocation = dataRowTopology(0)("Picture")

            dgvTopologie.Rows.Clear()
            Select Case iTopology
                Case 1
                    dgvTopologie.Rows.Add(1, 1)
                Case 2
                    dgvTopologie.Rows.Add(1, 1)
                    dgvTopologie.Rows.Add(2, 1)
                Case 3
                    dgvTopologie.Rows.Add(1, 1)
                    dgvTopologie.Rows.Add(2, 1)
                    dgvTopologie.Rows.Add(2, 2)
                Case 4
                    dgvTopologie.Rows.Add(1, 1)
                    dgvTopologie.Rows.Add(1, 2)
                    dgvTopologie.Rows.Add(1, 3)
                    dgvTopologie.Rows.Add(1, 4)
                    dgvTopologie.Rows.Add(1, 5)
                    dgvTopologie.Rows.Add(1, 6)
                Case 5
                    dgvTopologie.Rows.Add(1, 1)
                    dgvTopologie.Rows.Add(1, 2)
                Case 6
                    dgvTopologie.Rows.Add(1, 1)
                    dgvTopologie.Rows.Add(1, 2)
                    dgvTopologie.Rows.Add(1, 3)
            End Select
            'add Resource info
            Dim mycell As DataGridViewRow
            ' Fills each row's target from dtTopology, as LoadData does. With an empty ID box the
            ' filter text is invalid and the Catch leaves the targets blank. A row without a
            ' stored link also stops the loop.
            For Each mycell In dgvTopologie.Rows
                Dim Resource As String = dtTopology.Select("SourceId = " & txtResourceId.Text & " AND SourcePositionId = " & mycell.Cells(0).Value & " AND ShuntId = " & mycell.Cells(1).Value)(0)("ResourceTarget")
                mycell.Cells(2).Value = Resource
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that PNoChoosen_GlobalKeyEvent receives its RscTopChoosen event.
    ''' </summary>
    Private WithEvents newgetPart As getTopologie

    ''' <summary>
    ''' A click on any cell opens a getTopologie window at the mouse position, with the row's
    ''' current Resource value and its row index. A header click has row index -1, which throws and
    ''' is caught.
    ''' </summary>
    Private Sub dgvTopologie_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTopologie.CellClick
        Try
            oldValue = dgvTopologie.Rows(e.RowIndex).Cells("Resource").Value
            actColumnIndex = e.ColumnIndex
            actRowindex = e.RowIndex
            newgetPart = New getTopologie(oldValue, e.RowIndex)
            Dim MyPoint As Point = Cursor.Position
            newgetPart.Location = MyPoint
            newgetPart.Show()

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes the value chosen in getTopologie into the Resource cell of the row the window was
    ''' opened for, where bttSave_Click later reads it.
    ''' </summary>
    Private Sub PNoChoosen_GlobalKeyEvent(ByVal Value As String, ByVal RowIndex As Integer) Handles newgetPart.RscTopChoosen
        If Value >= "" Then
            dgvTopologie.Rows(RowIndex).Cells("Resource").Value = Value
        End If

    End Sub


End Class
