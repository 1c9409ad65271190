''' <summary>
''' A Windows form for browsing and maintaining parts. Each part is shown under its type in a tree,
''' and the form edits its work plan, bill of materials, base pallet, MRP settings and group
''' memberships. genTreeView reloads every lookup table from the database into the form fields and
''' rebuilds the tree. Selecting a part node copies its row into the editor, Edit and Add unlock the
''' fields, and Save writes tblParts and tblPNoGroup before reloading and reselecting the part.
''' PNoOld and bEdit carry state between these handlers, and Main.ActualUserRights decides which
''' buttons are enabled.
''' </summary>
Public Class ShowParts
    Dim dtParts As DataTable
    Dim dtPartsTypes As DataTable
    Dim dtWorkPlans As DataTable
    Dim dtPallets As DataTable
    Dim dtMrpType As DataTable
    Dim dtPNoGrpDef As DataTable
    Dim dtPNoGrp As DataTable

    ''' <summary>
    ''' Part number of the part currently loaded into the editor. Zero means Save inserts a new row;
    ''' any positive value makes Save update the row with this number.
    ''' </summary>
    Dim PNoOld As Integer = 0
    ''' <summary>
    ''' True only between enableEdit and disableEdit; cbType_SelectedIndexChanged resets the work
    ''' plan only while this is set.
    ''' </summary>
    Dim bEdit As Boolean = False

    ''' <summary>
    ''' Supplies the part picture list and turns step parameter rows into a bill of materials; it is
    ''' initialised once when the form loads.
    ''' </summary>
    Dim myOrderManagement As New OrderManagement

    'Form einblenden
    Private Sub ShowParts_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Must run before GetPicturelistPNo and before any bill of materials is built.
        myOrderManagement.InitOrderManagement()
        '------ Bild in der ListView Bill of Materials  ---------
        Dim imlPNo = myOrderManagement.GetPicturelistPNo
        ' The list view shows each bill of materials line with the picture whose key is that
        ' line's part number.
        imlPNo.ImageSize = New Size(32, 32)
        lvBillOfMaterials.SmallImageList = imlPNo
        '----------------------------------------------------------
        ConfigUser() 'User Konfigurieren
        ' Fills dtPartsTypes and dtWorkPlans, so it must run before the two combo boxes below are
        ' bound to them; before this call both fields are Nothing.
        genTreeView()
        cbType.DataSource = dtPartsTypes
        cbType.ValueMember = "Type"
        cbType.DisplayMember = "Description"
        cbWorkPlan.DataSource = dtWorkPlans
        cbWorkPlan.ValueMember = "WPNo"
        cbWorkPlan.DisplayMember = "DisplayMember"
    End Sub

    'User Konfigurieren
    Private Sub ConfigUser()
        ' Read or no access locks all three buttons. Write or admin only enables Add here, because
        ' Edit and Delete need a selected part, which tvParts_AfterSelect handles. Other rights
        ' leave the designer state.
        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttDelPart.Enabled = False
                bttAddPart.Enabled = False
                bttEdit.Enabled = False
            Case UserRights.Schreiben, UserRights.Admin
                bttAddPart.Enabled = True
            Case Else
        End Select
    End Sub

    'Version - Treeview - Template 1.0
    Private Sub genTreeView()
        Dim myDBCommand As New DbCommand 'Neue Instanz für die Datenbearbeitung 
        myDBCommand.Open()
        ' Part numbers of zero or below are never listed or shown in the tree.
        dtParts = myDBCommand.SqlCommand("SELECT * FROM tblParts WHERE PNo > 0 ORDER BY PNo")
        dtPartsTypes = myDBCommand.SqlCommand("SELECT * FROM tblPartsType ORDER BY Type")
        ' Only work plans of types 0 to 3 are offered. The computed DisplayMember column joins
        ' number and short name, giving for example "12 | Short".
        dtWorkPlans = myDBCommand.SqlCommand("SELECT * ,(WPNo & ' | ' & Short) AS DisplayMember FROM tblWorkPlanDef WHERE Type >= 0 and Type <= 3 ORDER BY WPNo")
        ' Parts of type 0 or 11 are the choices for a part's base pallet.
        dtPallets = myDBCommand.SqlCommand("SELECT * FROM tblParts WHERE Type = 0 OR Type = 11")
        dtMrpType = myDBCommand.SqlCommand("SELECT tblMrpType.* FROM tblMrpType;")
        ' Group definitions with ID 0 or less get no checkbox row in dgvGroups.
        dtPNoGrpDef = myDBCommand.SqlCommand("SELECT * FROM tblPNoGroupDef WHERE ID > 0")
        dtPNoGrp = myDBCommand.SqlCommand("SELECT * FROM tblPNoGroup")
        myDBCommand.Close()
        ' Each reload makes new tables, so the boxes that show them are pointed at them again.
        cbBasePallet.DataSource = (dtPallets)
        cbBasePallet.ValueMember = "PNo"
        cbBasePallet.DisplayMember = "Description"
        cbDispositionType.DataSource = (dtMrpType)
        cbDispositionType.ValueMember = "ID"
        cbDispositionType.DisplayMember = "Description"

        'löschen des TreeView um ein doppeltes aufbauen zu verhindern
        tvParts.Nodes.Clear()

        'Eigenschaften die aufgespielt wurden als Knoten einfügen
        Dim describtion As String 'Key
        Dim name As String 'Entry
        ' Each part type becomes a top-level node. The node's Name (its key) holds the Type value,
        ' so a part node's parent name is the part's type.
        For Each dr As DataRow In dtPartsTypes.Rows
            describtion = dr.Item("Description")
            name = dr.Item("Type")
            tvParts.Nodes.Add(name, describtion, 0, 0)
        Next
        For Each tNode As TreeNode In tvParts.Nodes
            ' The node key becomes the filter, so the node named "3" selects "Type =3". A part
            ' whose type has no row in tblPartsType gets no node at all.
            For Each dr As DataRow In dtParts.Select("Type =" + tNode.Name, "PNo ASC")
                ' Node text shows number and description, for example "1210 | Cover"; the node
                ' Name holds only the number, which AfterSelect and Save match against.
                describtion = dr.Item("PNo") & " | " & dr.Item("Description")
                name = dr.Item("PNo")
                tNode.Nodes.Add(name, describtion, 0, 0)
            Next
        Next
    End Sub

    'TreeView 
    Private Sub tvParts_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvParts.AfterSelect
        lvBillOfMaterials.Items.Clear()
        ' Only child nodes stand for parts. A type node has no parent and takes the Else branch,
        ' which clears the editor.
        If tvParts.SelectedNode.Parent IsNot Nothing Then 'Es wird geprüft ob es sich um eine Leere Node handelt
            ' The row always exists because the tree was built from this same dtParts table, so
            ' dr(0) can be used directly.
            Dim dr As DataRow() = dtParts.Select("PNo =" + tvParts.SelectedNode.Name)
            txtDescription.Text = dr(0).Item("Description")
            txtPNo.Text = dr(0).Item("PNo")
            cbType.SelectedValue = dr(0).Item("Type")
            cbWorkPlan.SelectedValue = dr(0).Item("WPNo")
            ' The work plan the box already shows raises no SelectedIndexChanged, so its list is refilled here.
            getBillOfMaterials()
            cbBasePallet.SelectedValue = dr(0).Item("BasePallet")
            cbDispositionType.SelectedValue = dr(0).Item("MrpType")
            txtMinLotSize.Text = dr(0).Item("LotSize")
            txtSafetyStock.Text = dr(0).Item("SafetyStock")
            ' If the Picture field holds no usable string, the assignment throws and the editor
            ' falls back to an empty path and no image.
            Try
                txtPicture.Text = dr(0).Item("Picture")
                pbPart.ImageLocation = dr(0).Item("Picture")
            Catch ex As Exception
                txtPicture.Text = ""
                pbPart.ImageLocation = Nothing
            End Try
            ' Remembers which row a later Save must update.
            PNoOld = dr(0).Item("PNo")
            ' One grid row per group definition, with cells Id, Description and a membership
            ' checkbox. The box is ticked when tblPNoGroup links that Id to this part.
            ' bttSave_Click reads cells 0 and 2.
            dgvGroups.Rows.Clear()
            For Each drDef As DataRow In dtPNoGrpDef.Rows
                If dtPNoGrp.Select("Id = " & drDef("Id") & " and PNo =" & txtPNo.Text).Count > 0 Then
                    dgvGroups.Rows.Add(drDef("Id"), drDef("Description"), True)
                Else
                    dgvGroups.Rows.Add(drDef("Id"), drDef("Description"), False)
                End If
            Next

            ' With a part selected, write and admin users may edit, add and delete; others may do
            ' none of these.
            Select Case Main.ActualUserRights
                Case UserRights.Kein_Zugriff, UserRights.Lesen
                    bttDelPart.Enabled = False
                    bttAddPart.Enabled = False
                    bttEdit.Enabled = False
                Case UserRights.Schreiben, UserRights.Admin
                    bttDelPart.Enabled = True
                    bttAddPart.Enabled = True
                    bttEdit.Enabled = True
                Case Else
            End Select
        Else
            ' A type node shows no part, so the fields are blanked and only Add stays available to
            ' writers.
            txtDescription.Text = ""
            txtPNo.Text = ""
            cbType.SelectedValue = 0
            cbWorkPlan.SelectedValue = 0
            bttEdit.Enabled = False
            pbPart.ImageLocation = Nothing
            cbBasePallet.SelectedValue = 0
            Select Case Main.ActualUserRights
                Case UserRights.Kein_Zugriff, UserRights.Lesen
                    bttDelPart.Enabled = False
                    bttAddPart.Enabled = False
                    bttEdit.Enabled = False
                Case UserRights.Schreiben, UserRights.Admin
                    bttDelPart.Enabled = False
                    bttAddPart.Enabled = True
                    bttEdit.Enabled = False
                Case Else
            End Select
        End If
        ' Any new selection leaves edit mode, so unsaved changes on the previous part are
        ' discarded from view. It also locks fields that EnableFunctions may have enabled while
        ' the type box changed above.
        disableEdit()
    End Sub

    Private Sub bttEdit_Click(sender As System.Object, e As System.EventArgs) Handles bttEdit.Click
        ' enableEdit unlocks every field, and EnableFunctions then relocks the ones that do not
        ' apply to the selected type.
        enableEdit()
        EnableFunctions()
    End Sub

    ''' <summary>
    ''' txtPNo stays locked here, so an existing part's number cannot be changed and Save's UPDATE
    ''' keeps the same key. Only bttAddPart_Click unlocks it.
    ''' </summary>
    Private Sub enableEdit()
        txtDescription.Enabled = True
        txtPicture.Enabled = True
        txtPicture.Visible = True
        lPicture.Visible = True
        cbType.Enabled = True
        bttPicture.Visible = True
        bttPicture.Enabled = True
        bttSave.Enabled = True
        cbBasePallet.Enabled = True
        cbWorkPlan.Enabled = True
        cbDispositionType.Enabled = True
        txtMinLotSize.Enabled = True
        txtSafetyStock.Enabled = True
        dgvGroups.Enabled = True
        bEdit = True
    End Sub

    ''' <summary>
    ''' Locks every editing control, including the part number box, and leaves edit mode.
    ''' </summary>
    Private Sub disableEdit()
        txtDescription.Enabled = False
        txtPicture.Enabled = False
        txtPicture.Visible = False
        lPicture.Visible = False
        cbType.Enabled = False
        bttPicture.Visible = False
        bttPicture.Enabled = False
        bttSave.Enabled = False
        txtPNo.Enabled = False
        cbBasePallet.Enabled = False
        cbWorkPlan.Enabled = False
        cbDispositionType.Enabled = False
        txtMinLotSize.Enabled = False
        txtSafetyStock.Enabled = False
        dgvGroups.Enabled = False
        bEdit = False
    End Sub

    Private Sub bttPicture_Click(sender As System.Object, e As System.EventArgs) Handles bttPicture.Click
        ' The dialog opens in the Pictures folder beside the application.
        OpenFileDialogPicture.InitialDirectory = Application.StartupPath + "\Pictures"
        If OpenFileDialogPicture.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Dim filepath As String = OpenFileDialogPicture.FileName
        ' A non-empty path compares greater than the empty string.
        If filepath > "" Then
            ' A file inside the program folder is stored relative to it. For example, "<program
            ' folder>\Pictures\a.png" becomes "Pictures\a.png"; files elsewhere keep their full
            ' path.
            Dim actPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\"
            If filepath.Contains(actPath) Then
                filepath = filepath.Replace(actPath, "")
            End If
            ' Setting the text raises txtPicture_TextChanged, which loads the preview.
            txtPicture.Text = filepath
        End If
    End Sub

    Private Sub bttSave_Click(sender As System.Object, e As System.EventArgs) Handles bttSave.Click
        Dim partNumber As Integer
        Dim safetyStock As Integer
        Dim lotSize As Integer
        ' All three numbers are checked before any database work, so bad input leaves the database
        ' untouched.
        If Not Integer.TryParse(txtPNo.Text, partNumber) OrElse Not Integer.TryParse(txtSafetyStock.Text, safetyStock) OrElse Not Integer.TryParse(txtMinLotSize.Text, lotSize) Then
            MessageBox.Show("Part number, safety stock level and minimum lot size must be whole numbers!" & vbNewLine & "Please change.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim myDBCommand As New DbCommand 'Neue Instanz für die Datenbearbeitung 
        myDBCommand.Open()
        Dim workplanNumber As Integer = 0

        'WorkPlanNumber setzen
        If cbType.SelectedValue = 3 Then
            workplanNumber = cbWorkPlan.SelectedValue
        End If

        'Hochkommas in Texten für SQL maskieren
        Dim descriptionSql As String = txtDescription.Text.Replace("'", "''")
        Dim pictureSql As String = txtPicture.Text.Replace("'", "''")

        'Update vorhanden Eintrag in der tblParts
        If PNoOld > 0 Then
            myDBCommand.SqlCommand("UPDATE tblParts SET PNo =" & partNumber & ", Description ='" & descriptionSql & "', Type =" & cbType.SelectedValue & ", WPNo = " & workplanNumber & " , Picture ='" & pictureSql & "', BasePallet =" & cbBasePallet.SelectedValue & ", MrpType = " & cbDispositionType.SelectedValue & ", SafetyStock = " & safetyStock & ", LotSize = " & lotSize & "  WHERE PNo =" & PNoOld)
        Else
            'neuen Eintrag in der tblParts vornehmen
            Dim dtTmp As DataTable = myDBCommand.SqlCommand("SELECT * FROM tblParts WHERE PNo =" & partNumber)
            If dtTmp.Rows.Count = 0 Then
                myDBCommand.SqlCommand("INSERT INTO tblParts(PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES(" & partNumber & ", " & cbType.SelectedValue & ", '" & descriptionSql & "', '" & pictureSql & "', " & workplanNumber & ", " & cbBasePallet.SelectedValue & ", " & cbDispositionType.SelectedValue & ", " & safetyStock & ", " & lotSize & ")")
            Else
                'wenn der key in der tblParts schon existiert kann kein neuer einrag vorgenommen werden
                MessageBox.Show("The product number is not Unique!" & vbNewLine & "Please change.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The connection is closed before leaving, because the normal close further down
                ' is skipped.
                myDBCommand.Close()
                Exit Sub
            End If
        End If

        ' Group membership is replaced, not merged: all links of the part are removed, then one
        ' row is inserted per ticked checkbox in cell 2, using the group Id from cell 0.
        myDBCommand.SqlCommand("DELETE * FROM tblPNoGroup WHERE PNo=" & partNumber)
        'Durchlauf für die Checkboxen in den Gruppendefinition
        For Each grpRow As DataGridViewRow In dgvGroups.Rows
            'Eintrag der Gruppe
            If grpRow.Cells(2).Value = True Then
                Dim GrpId = grpRow.Cells(0).Value
                myDBCommand.SqlCommand("INSERT INTO tblPNoGroup(Id, PNo) VALUES(" & GrpId & ", " & partNumber & ")")
            End If
        Next

        myDBCommand.Close()

        ' Rebuilding the tree drops the selection and picks up the saved row.
        genTreeView() 'TreeView reinladen

        'Nach erfolgreichem speichern den Knoten wieder anwählen
        For Each tNode As TreeNode In tvParts.Nodes
            If tNode.Name = cbType.SelectedValue Then
                For Each tNodeSub As TreeNode In tNode.Nodes
                    If tNodeSub.Name = txtPNo.Text Then
                        tNode.Expand()
                        tvParts.SelectedNode = tNodeSub
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub cbType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbType.SelectedIndexChanged
        ' Shows or locks the type-dependent fields each time the type changes, including changes
        ' made by code while the form fills.
        EnableFunctions() 'Aktivieren der buttons
        Try
            ' Outside edit mode a type change only comes from showing a part, so that part's
            ' stored work plan is left alone.
            If bEdit = True Then 'Prüfung ob sich der ablaufplan ändert
                If cbType.SelectedValue <> 3 Then 'Typ von Halbfertigprodukt oder Fertigprodukt auf etwas anderes
                    ' A part that is not type 3 has no work plan, so the box falls back to its
                    ' first entry.
                    cbWorkPlan.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Type decides the controls: type 3 may change work plan, disposition type, safety stock and
    ''' lot size; types 9, 10 and 11 hide the base pallet and lock all of these; type 1 and all
    ''' other types show the base pallet but lock the rest. Exceptions raised during the check are
    ''' ignored.
    ''' </summary>
    Private Sub EnableFunctions()
        'Button enable/disable
        Try
            If cbType.SelectedValue = 3 Then 'Type = Halbfertigprodukt/Fertigprodukt
                cbWorkPlan.Enabled = True 'Able to change the workplan (It includes the assign of the BOM and begin of the order)
                cbBasePallet.Visible = True
                lBasePallet.Visible = True
                cbDispositionType.Enabled = True
                txtSafetyStock.Enabled = True
                txtMinLotSize.Enabled = True
            ElseIf cbType.SelectedValue = 11 Or cbType.SelectedValue = 9 Or cbType.SelectedValue = 10 Then 'Type = Carrier/ Box /SecondaryPallet
                cbBasePallet.Visible = False
                lBasePallet.Visible = False
                cbDispositionType.Enabled = False
                txtSafetyStock.Enabled = False
                txtMinLotSize.Enabled = False
                cbWorkPlan.Enabled = False
            ElseIf cbType.SelectedValue = 1 Then 'Type = Rohmaterial
                cbBasePallet.Visible = True
                lBasePallet.Visible = True
                cbDispositionType.Enabled = False
                txtSafetyStock.Enabled = False
                txtMinLotSize.Enabled = False
                cbWorkPlan.Enabled = False
            Else 'All other types
                cbBasePallet.Visible = True
                lBasePallet.Visible = True
                cbDispositionType.Enabled = False
                txtSafetyStock.Enabled = False
                txtMinLotSize.Enabled = False
                cbWorkPlan.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub bttAddPart_Click(sender As System.Object, e As System.EventArgs) Handles bttAddPart.Click
        ' A new part starts in no group, without MRP and with zero stock values, not with those of
        ' the part shown before.
        For Each grpRow As DataGridViewRow In dgvGroups.Rows
            ' Clears every group checkbox so Save inserts no group links unless the user ticks
            ' some.
            grpRow.Cells(2).Value = False
        Next
        cbDispositionType.SelectedValue = 0
        txtSafetyStock.Text = "0"
        txtMinLotSize.Text = "0"
        ' A type node gives the type, a part node gives its parent's type, and anything else falls
        ' back to the first type (Mono's tree selects no node of its own).
        If tvParts.SelectedNode IsNot Nothing AndAlso tvParts.SelectedNode.Name <> "" Then
            If tvParts.SelectedNode.Parent Is Nothing Then
                'wenn note nicht vorhanden ist
                enableEdit()
                PNoOld = 0
                pbPart.ImageLocation = Nothing
                txtDescription.Text = ""
                txtPicture.Text = "Pictures/Default/NoPicture.png"
                txtPNo.Text = ""
                txtPNo.Enabled = True
                ' A type node's Name is the type value itself.
                cbType.SelectedValue = CInt(tvParts.SelectedNode.Name)
                Try
                    ' Selecting work plan 0 may fail if no such entry exists; that case is
                    ' ignored.
                    cbWorkPlan.SelectedValue = 0
                Catch ex As Exception
                End Try
            Else
                'wenn der Options knoten (Subnode) vorhanden ist
                enableEdit()
                PNoOld = 0
                pbPart.ImageLocation = Nothing
                txtDescription.Text = ""
                txtPicture.Text = "Pictures/Default/NoPicture.png"
                txtPNo.Text = ""
                txtPNo.Enabled = True
                ' A part node takes the type of its parent node.
                cbType.SelectedValue = CInt(tvParts.SelectedNode.Parent.Name)
                Try
                    cbWorkPlan.SelectedValue = 0
                Catch ex As Exception
                End Try
            End If
        Else
            enableEdit()
            PNoOld = 0
            pbPart.ImageLocation = Nothing
            txtDescription.Text = ""
            txtPicture.Text = "Pictures/Default/NoPicture.png"
            txtPNo.Text = ""
            txtPNo.Enabled = True
            ' With no usable node, the first type in the list is used.
            cbType.SelectedIndex = 0
            Try
                cbWorkPlan.SelectedValue = 0
            Catch ex As Exception
            End Try
        End If
        ' Runs after the type is set so the enabled fields match the new part's type.
        EnableFunctions()
    End Sub

    Private Sub bttDelPart_Click(sender As System.Object, e As System.EventArgs) Handles bttDelPart.Click
        ' Only OK deletes; Cancel leaves the method before the tree is rebuilt.
        Dim DR As DialogResult = MessageBox.Show("Are you sure that you want to delete the Part '" & txtDescription.Text & "'", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        If DR = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        If DR = Windows.Forms.DialogResult.OK Then
            ' The displayed number is converted to the part number used as key for every delete
            ' below.
            Dim PNo As Integer = txtPNo.Text
            Dim myDBCommand As New DbCommand 'Neue Instanz für die Datenbearbeitung 
            myDBCommand.Open()
            ' Removes the part itself together with its group links, automatic orders and any box,
            ' carrier or pallet rows stored under the same number.
            myDBCommand.SqlCommand("DELETE * FROM tblParts WHERE PNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblPNoGroup WHERE PNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblAutomaticOrder WHERE PNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblBox WHERE BoxPNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblBoxDef WHERE BoxPNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblBoxPos WHERE BoxPNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblCarrier WHERE CarrierTypeID=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblCarrierDef WHERE CarrierTypeID=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblPallet WHERE PalletPNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblPalletDef WHERE PalletPNo=" & PNo)
            myDBCommand.SqlCommand("DELETE * FROM tblPalletPos WHERE PalletPNo=" & PNo)
            myDBCommand.Close()
        End If

        'Ausgeklappte Nodes sichern
        Dim List As New ArrayList

        If tvParts.Nodes.Count > 0 Then 'Wenn der Node kein Eintrag enthält wird er auch nicht gespeichert
            For Each node As TreeNode In tvParts.Nodes
                If node.IsExpanded Then 'Wenn der Node ausgeklappt ist wird sie gespeichert
                    List.Add(node.Name.ToString)
                End If
            Next
        End If

        ' Rebuilding drops the deleted part from the tree and collapses every node.
        genTreeView() 'TreeView reinladen

        'Ausgeklappte Nodes wieder ausklappen
        If tvParts.Nodes.Count > 0 Then 'Wenn der Node kein Eintrag enthält wird er nicht ausgeklappt
            For Each node As TreeNode In tvParts.Nodes 'Es werden alle Nodes aufgelistet um zu prüfen ob sie in der gespeicherten Liste vorhanden sind
                ' Each rebuilt type node is compared with every saved name, and the nodes that
                ' match are expanded again.
                For i As Integer = 0 To List.Count - 1
                    If node.Name = List(i) Then
                        node.Expand()
                    End If
                Next
            Next
        End If

        ' genTreeView created new type and work plan tables, so the combo boxes are bound to them
        ' again.
        cbType.DataSource = dtPartsTypes
        cbType.ValueMember = "Type"
        cbType.DisplayMember = "Description"
        cbWorkPlan.DataSource = dtWorkPlans
        cbWorkPlan.ValueMember = "WPNo"
        cbWorkPlan.DisplayMember = "DisplayMember"
        'First Part is Selected
        tvParts.SelectedNode = tvParts.Nodes(0)
        tvParts.Select()
    End Sub

    Private Sub txtPNo_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPNo.KeyDown
        ' Only digit keys, backspace, the keypad decimal key and NumLock reach the box; every
        ' other key press is suppressed. A decimal point that gets in is still rejected by the
        ' whole-number check in Save.
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9, Keys.Back, Keys.Decimal, Keys.NumLock
                'Do nothing
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub txtPicture_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPicture.TextChanged
        ' The preview follows whatever path is typed or chosen for the picture.
        pbPart.ImageLocation = txtPicture.Text
    End Sub

    Private Sub cbWorkPlan_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbWorkPlan.SelectedIndexChanged
        ' Refreshes the bill of materials for each work plan chosen in the box.
        getBillOfMaterials()
    End Sub

    ''' <summary>
    ''' Reads the step parameters of the selected work plan and lets OrderManagement turn them into
    ''' bill of materials rows. Each row becomes one list entry showing description and quantity,
    ''' with a picture keyed by part number. If reading the work plan value or any later step fails,
    ''' the error is swallowed and the list keeps what it showed before.
    ''' </summary>
    Private Sub getBillOfMaterials()
        Try
            Dim myDBCommand As New DbCommand 'Neue Instanz für die Datenbearbeitung 
            Dim workplanNumber As Integer = CInt(cbWorkPlan.SelectedValue.ToString)
            myDBCommand.Open()
            Dim dtBOM As DataTable = myDBCommand.SqlCommand("SELECT tblStepParameterDef.* FROM tblStepParameterDef WHERE (((tblStepParameterDef.WPNo)=" & workplanNumber & "));")
            myDBCommand.Close()
            'get BOM for DataBase DataTable
            Dim BOM = myOrderManagement.GetBillOfMaterialsForDS(dtBOM)
            'ListView Leeren
            lvBillOfMaterials.Items.Clear()
            'Pro Eintrag im BOM wird ein Eintrag in die ListView hinzugefügt
            For Each row As DataRow In BOM.Rows
                'Neuer Eintrag
                Dim lvNewItem As New ListViewItem
                lvNewItem.Text = row.Item("Description")
                lvNewItem.SubItems.Add(row.Item("Quantity"))
                ' The key matches the part number keys of the picture list assigned when the form
                ' loads.
                lvNewItem.ImageKey = row.Item("PNo").ToString
                lvBillOfMaterials.Items.Add(lvNewItem)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
