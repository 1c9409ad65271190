''' <summary>
''' Shows stored operations and their parameters, and lets users with sufficient rights create, edit
''' and delete them in the database. genTreeview caches three tables and builds two root nodes whose
''' Name is an operation Type, with each operation hung under the root of its Type. Selecting an
''' operation fills the text boxes and lvParameter from the cached tables. Edit or Add Operation
''' unlock the controls and set oldOpNo, which bttSave_Click uses to choose between UPDATE and
''' INSERT. Parameter changes stay in lvParameter until Save rewrites every parameter row of the
''' operation, rebuilds the tree and reselects the saved node.
''' </summary>
Public Class ShowOperations
    ''' <summary>
    ''' In-memory copies filled by genTreeview; the selection and edit handlers read from them
    ''' instead of querying again, so they reflect the database only as of the last rebuild.
    ''' </summary>
    Private dtOperation As DataTable
    Private dtParameter As DataTable
    Private dtParameterType As DataTable
    ''' <summary>
    ''' 0 means Save inserts a new operation; a positive value is the OpNo before editing and is
    ''' used in the WHERE clauses, so a changed txtOpNo can renumber an existing operation.
    ''' </summary>
    Private oldOpNo As Integer = 0
    Private actualParameterType As Integer = 0

    ''' <summary>
    ''' Controls start locked; rights only decide which toolbar buttons are usable before anything
    ''' is selected.
    ''' </summary>
    Private Sub Operations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        genTreeview()
        forbidEdit()

        'user privileges
        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttAddOperation.Enabled = False
                bttDelOperation.Enabled = False
                bttEdit.Enabled = False
            ' Only Add is enabled here; Delete and Edit for writers are enabled later in
            ' tvOperations_AfterSelect, once an operation under the resource root is selected.
            Case UserRights.Schreiben, UserRights.Admin
                bttAddOperation.Enabled = True
        End Select
    End Sub
    Private Sub genTreeview()
        'Erstellen des Trewviews
        Dim db As New DbCommand
        db.Open()
        dtOperation = db.SqlCommand("SELECT OpNo, Description, Type, Short FROM tblOperation")
        dtParameter = db.SqlCommand("SELECT OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, QuerryChooseParameter, ValueType FROM tblOperationParameter; ")
        dtParameterType = db.SqlCommand("SELECT * FROM tblParameterTypes")
        db.Close()
        ' Rebuilding from scratch drops the previous selection and expansion, which bttSave_Click
        ' restores afterwards.
        tvOperations.Nodes.Clear()
        'Operations which a resources can do
        Dim nodeText, key As String
        nodeText = "operations for resources"
        key = "1"
        ' The key doubles as the Type filter below, so this root collects rows with Type 1, the
        ' only Type that Save writes.
        tvOperations.Nodes.Add(key, nodeText, 1, 1)
        'Internal operations
        nodeText = "internal operations"
        key = "5"
        tvOperations.Nodes.Add(key, nodeText, 1, 1)
        Dim rows As Array
        For Each parentNode As TreeNode In tvOperations.Nodes
            ' The root's Name becomes the filter value, e.g. "Type =5" for the internal root; rows
            ' of any other Type get no node.
            rows = dtOperation.Select("Type =" & parentNode.Name, "OpNo ASC")  'Array With selected fields
            Dim Row As DataRow
            For Each Row In rows
                Dim p As String = Row.Item("OpNo") & " | " & Row.Item("Short")
                ' The node key is the OpNo, which tvOperations_AfterSelect and
                ' bttDelOperation_Click convert back to an integer.
                key = Row.Item("OpNo")
                parentNode.Nodes.Add(key, p, 3, 3)
            Next
        Next
    End Sub
    Private Sub tvOperations_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvOperations.AfterSelect
        'Sobald etwas ausgewählt wird, editieren sperren
        forbidEdit()
        'Alle Parameter löschen
        lvParameter.Items.Clear()

        ' Root nodes have no parent; only operation nodes load details.
        If tvOperations.SelectedNode.Parent IsNot Nothing Then
            Dim OpNo As Integer
            'Daten aus den Databeles extrahieren
            OpNo = tvOperations.SelectedNode.Name
            ' OpNoDetail(0) relies on the node having come from dtOperation, so a matching row
            ' exists.
            Dim OpNoDetail As DataRow() = dtOperation.Select("OpNo=" & OpNo)  'Array With selected fields
            Dim OpNoAddInfos As DataRow() = dtParameter.Select("OpNo=" & OpNo, "ParameterNo ASC")
            txtDescription.Text = OpNoDetail(0).Item("Description")
            txtOpNo.Text = OpNo
            txtShort.Text = OpNoDetail(0).Item("Short")
            'Parameters eintragen
            For Each Row As DataRow In OpNoAddInfos
                'ParameterType                
                Dim ParameterTypeArray As DataRow() = dtParameterType.Select("Type=" & Row.Item("ParameterType"))
                actualParameterType = Row.Item("ParameterType")
                'Liste aufbauen
                With lvParameter.Items.Add(Row.Item("ParameterNo"))
                    .SubItems.Add(Row.Item("Description"))
                    .SubItems.Add(Row.Item("LowLimit"))
                    .SubItems.Add(Row.Item("HighLimit"))
                    .SubItems.Add(ParameterTypeArray(0).Item("Description"))
                    .SubItems.Add(Row.Item("Parameter"))
                    .SubItems.Add(Row.Item("QuerryChooseParameter").ToString)
                    .SubItems.Add(Row.Item("ValueType").ToString)
                End With
            Next
            'Buttons für Edit anpassen
            If (tvOperations.SelectedNode.Parent.Name = 1 And Main.ActualUserRights >= UserRights.Schreiben) Then
                Select Case Main.ActualUserRights
                    Case UserRights.Kein_Zugriff, UserRights.Lesen
                        bttAddOperation.Enabled = False
                        bttDelOperation.Enabled = False
                        bttEdit.Enabled = False
                    Case UserRights.Schreiben, UserRights.Admin
                        bttAddOperation.Enabled = True
                        bttDelOperation.Enabled = True
                        bttEdit.Enabled = True
                End Select

            Else
                bttEdit.Enabled = False
            End If
        Else
            ' A root is selected, so the detail boxes are emptied; the list was already cleared
            ' above.
            bttEdit.Enabled = False
            txtOpNo.Text = ""
            txtShort.Text = ""
            txtDescription.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Edit reuses the values already shown and only unlocks the controls.
    ''' </summary>
    Private Sub bttEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttEdit.Click
        allowEdit()
        ''Die alte RessID merken um die Datanbank anzupassen
        oldOpNo = CInt(txtOpNo.Text)
        ''Den ersten Parameter auswählen

        Try
            ' The Try absorbs the out-of-range error when the operation has no parameters.
            lvParameter.Items(0).Selected = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The counterpart of forbidEdit; the parameter buttons and lvParameter are usable only between
    ''' Edit or Add Operation and Save.
    ''' </summary>
    Private Sub allowEdit()
        'Buttons für Edit freigeben
        bttAddParameter.Enabled = True
        bttDeleteParameter.Enabled = True
        bttEditParameter.Enabled = True
        bttSave.Enabled = True

        'Textboxen freigeben
        txtDescription.Enabled = True
        txtOpNo.Enabled = True
        txtShort.Enabled = True
        lvParameter.Enabled = True

    End Sub
    ''' <summary>
    ''' Called on load, on every tree selection and after saving, so any unsaved list changes are
    ''' hidden behind a locked view until the next reload.
    ''' </summary>
    Private Sub forbidEdit()
        'Buttons sperren
        bttAddParameter.Enabled = False
        bttDeleteParameter.Enabled = False
        bttEditParameter.Enabled = False
        bttSave.Enabled = False

        'Textboxen sperren
        txtDescription.Enabled = False
        txtOpNo.Enabled = False
        txtShort.Enabled = False

        lvParameter.Enabled = False

    End Sub
    Private Sub bttEditParameter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttEditParameter.Click
        Try
            ' The list holds only the type description, so it is mapped back to its Type number
            ' through dtParameterType.
            Dim parameterTypeText As String = lvParameter.SelectedItems(0).SubItems(4).Text
            Dim ParameterTypeArray As DataRow() = dtParameterType.Select("Description='" & parameterTypeText & "'")
            actualParameterType = ParameterTypeArray(0).Item("Type")
            'Temporäres Objekt erstellen
            Dim tObj As New SetupParameter(oldOpNo, lvParameter.SelectedItems(0).Text, lvParameter.SelectedItems(0).SubItems(3).Text, lvParameter.SelectedItems(0).SubItems(2).Text, actualParameterType, lvParameter.SelectedItems(0).SubItems(1).Text, lvParameter.SelectedItems(0).SubItems(5).Text, lvParameter.SelectedItems(0).SubItems(6).Text, lvParameter.SelectedItems(0).SubItems(7).Text)
            ' The dialog runs modally; its properties are read afterwards to learn the result.
            tObj.ShowDialog()
            'Index bereitstellen für die items in der lvParameter. Nötig für die Aenderungen in der Bearbeitung von item
            If tObj.OpNo > 0 Then 'Es wurde mit OK bestätigt
                ' The type text is looked up again, since the dialog may have changed the Type.
                Dim ParameterTypeArray2 As DataRow() = dtParameterType.Select("Type=" & tObj.ParameterType)
                ' Captured before the cells change so every write targets the same row.
                Dim index As Integer = lvParameter.SelectedItems(0).Index
                'Bearbeiten der item mit den Eintragungen aus der temporären tObj
                lvParameter.Items(index).SubItems.Item(0).Text = tObj.ParameterNo
                lvParameter.Items(index).SubItems.Item(1).Text = tObj.Description
                lvParameter.Items(index).SubItems.Item(2).Text = tObj.LowLimit
                lvParameter.Items(index).SubItems.Item(3).Text = tObj.HighLimit
                lvParameter.Items(index).SubItems.Item(4).Text = ParameterTypeArray2(0).Item("Description")
                lvParameter.Items(index).SubItems.Item(5).Text = tObj.Value
                lvParameter.Items(index).SubItems.Item(6).Text = tObj.SqlParameterString
                lvParameter.Items(index).SubItems.Item(7).Text = tObj.ValueType
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub bttAddParameter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttAddParameter.Click
        'Neues SetupParameter-Objekt erstellen und parameters übergeben, OpNo muss der actuelle Übergeben werden
        'Temporäres Objekt erstellen

        Dim count As Integer
        ' The next ParameterNo follows the list length, e.g. three parameters give 4.
        count = lvParameter.Items.Count + 1
        ' Defaults for a new parameter: limits 0 and 0, ParameterType 2, empty description and
        ' query text, value 0, ValueType 1.
        Dim tObj As New SetupParameter(txtOpNo.Text, count, 0, 0, 2, "", 0, "", 1)
        tObj.ShowDialog()
        'Index bereitstellen für die items in der lvParameter. Nötig für die Aenderungen in der Bearbeitung von items
        If tObj.OpNo > 0 Then 'Es wurde mit OK bestätigt
            Dim ParameterTypeArray As DataRow() = dtParameterType.Select("Type=" & tObj.ParameterType)
            'Bearbeiten der item mit den Eintragungen aus der temporären tObj
            With lvParameter.Items.Add(tObj.ParameterNo)
                .SubItems.Add(tObj.Description)
                .SubItems.Add(tObj.LowLimit)
                .SubItems.Add(tObj.HighLimit)
                .SubItems.Add(ParameterTypeArray(0).Item("Description"))
                .SubItems.Add(tObj.Value)
                .SubItems.Add(tObj.SqlParameterString)
                .SubItems.Add(tObj.ValueType)
            End With
            ' Selects the new last row so it can be edited or deleted at once.
            lvParameter.Items(lvParameter.Items.Count - 1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Parameters are removed only from the list; the database changes when Save rewrites all rows.
    ''' </summary>
    Private Sub bttDeleteParameter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDeleteParameter.Click
        'Parameter löschen
        lvParameter.SelectedItems(0).Remove()
        'ParameterNos neu setzen
        For Each node As ListViewItem In lvParameter.Items
            ' Renumbers from the row index, so deleting row 2 of 1,2,3 leaves 1,2 and ParameterNo
            ' stays contiguous.
            node.Text = node.Index + 1
        Next
    End Sub
    ''' <summary>
    ''' Accepts invariant-culture numbers such as "2.5", "-3" or "1e3" and returns the trimmed text,
    ''' e.g. " 2.5 " gives "2.5", so it can be pasted into SQL as a literal; Nothing, "1,5", NaN and
    ''' infinity throw FormatException.
    ''' </summary>
    Private Shared Function NumericLiteral(ByVal text As String) As String
        Dim value As Double
        If text Is Nothing OrElse Not Double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, value) OrElse Double.IsNaN(value) OrElse Double.IsInfinity(value) Then
            Throw New FormatException("Invalid number: " & text)
        End If
        Return text.Trim()
    End Function
    Private Sub bttSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttSave.Click
        ' This is validated before the connection opens, so a non-numeric OpNo or parameter field
        ' aborts before anything is written or deleted.
        Dim opNoText As String = NumericLiteral(txtOpNo.Text)
        ' Columns 0, 2, 3, 5 and 7 are written unquoted below; the text columns 1 and 6 are quoted
        ' with doubled apostrophes instead.
        For Each item As ListViewItem In lvParameter.Items
            For Each i As Integer In {0, 2, 3, 5, 7}
                NumericLiteral(item.SubItems(i).Text)
            Next
        Next
        Dim db As New DbCommand
        db.Open()
        'Operation eintragen in Datenbank
        If oldOpNo > 0 Then
            ' Type is always written as 1, so a saved operation ends up under the resource root;
            ' apostrophes are doubled to stay inside the SQL string.
            db.SqlCommand("UPDATE tblOperation SET OpNo =" & opNoText & ", Description = '" & Replace(txtDescription.Text, "'", "''") & "', Type=" & 1 & ", [Short] = '" & Replace(txtShort.Text, "'", "''") & "' WHERE OpNo= " & oldOpNo & ";")
            'Zusätzliche Infos löschen
            db.SqlCommand("DELETE * FROM tblOperationParameter WHERE OpNo=" & oldOpNo)
            'neu einfügen
            For Each item As ListViewItem In lvParameter.Items
                ' Finds the Type number for the type text shown in column 4; ParameterTypeArray(0)
                ' needs a matching row.
                Dim ParameterTypeArray As DataRow() = dtParameterType.Select("Description ='" & item.SubItems.Item(4).Text & " ' ")
                Dim QuerryChooseParameter As String = Replace(item.SubItems.Item(6).Text, "'", "''")
                ' DataType is always written as 2, whatever the loaded row held.
                db.SqlCommand("INSERT INTO tblOperationParameter(OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, QuerryChooseParameter, ValueType) " &
                "VALUES(" & opNoText & ", " &
                NumericLiteral(item.Text) & ", " &
                "'" & Replace(item.SubItems.Item(1).Text, "'", "''") & "'," &
                "2 , " &
                NumericLiteral(item.SubItems.Item(2).Text) & ", " &
                NumericLiteral(item.SubItems.Item(3).Text) & ", " &
                 ParameterTypeArray(0).Item("Type") & ", " &
                NumericLiteral(item.SubItems.Item(5).Text) &
                ", '" &
                QuerryChooseParameter &
                "', " & NumericLiteral(item.SubItems(7).Text) &
                ")")
            Next
        Else
            ' New operations likewise get Type 1 and appear under the resource root after the
            ' rebuild.
            db.SqlCommand("INSERT INTO tblOperation(OpNo, Description, Type , [Short]) " &
            "VALUES(" & opNoText & ", " &
            "'" & Replace(txtDescription.Text, "'", "''") & "', " &
            1 & ", " &
            "'" & Replace(txtShort.Text, "'", "''") & "') ;")
            'Zusätzliche Infos löschen
            db.SqlCommand("DELETE * FROM tblOperationParameter WHERE OpNo=" & oldOpNo)
            'neu einfügen
            For Each item As ListViewItem In lvParameter.Items
                Dim ParameterTypeArray As DataRow() = dtParameterType.Select("Description ='" & item.SubItems.Item(4).Text & " ' ")
                Dim QuerryChooseParameter As String = Replace(item.SubItems.Item(6).Text, "'", "''")
                db.SqlCommand("INSERT INTO tblOperationParameter(OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, QuerryChooseParameter, ValueType) " &
                "VALUES(" & opNoText & ", " &
                NumericLiteral(item.Text) & ", " &
                "'" & Replace(item.SubItems.Item(1).Text, "'", "''") & "'," &
                "2 , " &
                NumericLiteral(item.SubItems.Item(2).Text) & ", " &
                NumericLiteral(item.SubItems.Item(3).Text) & ", " &
                 ParameterTypeArray(0).Item("Type") & ", " &
                NumericLiteral(item.SubItems.Item(5).Text) &
                 ", '" &
                QuerryChooseParameter &
                "', " & NumericLiteral(item.SubItems(7).Text) &
                ")")
            Next
        End If

        'Checken, ob die Operation in der tblResourceOperation aufgelistet ist, wenn nein, eine dummy einfügen damit alle Operations ausgelesen werden können!
        Dim ResOpTable As DataTable
        ' Looks for a row with ResourceID 0 for this OpNo.
        ResOpTable = db.SqlCommand("SELECT tblResourceOperation.ResourceID, tblResourceOperation.OpNo, tblResourceOperation.WorkingTime, tblResourceOperation.OffsetTime FROM tblResourceOperation WHERE (((tblResourceOperation.ResourceID)=0) AND ((tblResourceOperation.OpNo)=" & opNoText & "));")

        ' The insert only runs when that row is missing, so saving the same operation again adds
        ' no second row.
        If ResOpTable.Rows.Count = 0 Then
            db.SqlCommand("INSERT INTO tblResourceOperation( ResourceID, OpNo, WorkingTime, OffsetTime) VALUES(0, " & opNoText & ", 0, 0 )")
        End If
        db.Close()
        ' Locks the controls before the rebuild, matching the state after any tree selection.
        forbidEdit()
        genTreeview()
        'resource treenode expanden
        For Each parentNode As TreeNode In tvOperations.Nodes
            If parentNode.Name = "1" Then 'hier werden nur die resource nodes durchgegangen
                For Each treenode2 As TreeNode In parentNode.Nodes
                    ' Node keys are compared as text, so this matches only when txtOpNo holds
                    ' exactly the stored OpNo; setting SelectedNode raises AfterSelect, which
                    ' reloads the details and buttons.
                    If treenode2.Name = txtOpNo.Text Then
                        'auswählen des treenodes
                        parentNode.Expand()
                        tvOperations.SelectedNode = treenode2
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Prepares a blank form; the operation exists only once Save inserts it.
    ''' </summary>
    Private Sub bttAddOperation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttAddOperation.Click
        allowEdit()
        'OpNo auf 0 setzen, so wird das Speichern als neu erkannt
        oldOpNo = 0
        'Node löschen, oldoperation auf 0...
        tvOperations.SelectedNode = Nothing
        txtDescription.Text = ""
        txtOpNo.Text = ""
        txtShort.Text = ""
        lvParameter.Items.Clear()
    End Sub
    Private Sub bttDelOperation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDelOperation.Click
        ' Roots have no parent and are never deleted.
        If tvOperations.SelectedNode IsNot Nothing AndAlso tvOperations.SelectedNode.Parent IsNot Nothing Then
            Dim OpNo As Integer = tvOperations.SelectedNode.Name
            ' Button2 makes "No" the default, so pressing Enter does not delete.
            If MessageBox.Show("Do you realy want to delete Operation Number " & OpNo & "? " & vbCrLf & "Be sure that you have checked all connected resources and workplans!", "Delete Operation", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                Dim db As New DbCommand
                db.Open()
                ' Both the operation and its parameter rows are removed by the same OpNo.
                db.SqlCommand("DELETE * FROM tblOperation WHERE OpNo=" & OpNo)
                db.SqlCommand("DELETE * FROM tblOperationParameter WHERE OpNo=" & OpNo)
                db.SqlCommand("SELECT * FROM tblResourceOperation WHERE OpNo =" & OpNo)
                db.Close()
                'TreeView neu erzeugen
                genTreeview()
                'Ersten verfügbaren Eintrag auswählen
                If tvOperations.Nodes(0).Nodes.Count > 0 Then 'Falls noch Operationsknoten in Anlagenknoten sind
                    ' Prefers the first operation under the resource root (Nodes(0)) when any
                    ' remain.
                    tvOperations.SelectedNode = tvOperations.Nodes(0).Nodes(0)
                    tvOperations.Select()
                Else
                    ' Otherwise falls back to the first internal operation.
                    tvOperations.SelectedNode = tvOperations.Nodes(1).Nodes(0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Filters keys while typing; bttSave_Click still checks the final text with NumericLiteral.
    ''' </summary>
    Private Sub txtOpNo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOpNo.KeyDown
        'Nur nummerische Eingabe zulassen
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, _
                      Keys.NumPad0 To Keys.NumPad9, _
                      Keys.Back, Keys.NumLock, Keys.Decimal
            Case Else 'Eingabe nicht zulassen
                ' SuppressKeyPress drops the character so it never reaches the text box.
                e.SuppressKeyPress = True
        End Select
    End Sub
End Class
