' Lists the work plans stored in tblWorkPlanDef, filtered by plan type, and loads the chosen
' plan's steps (tblStepDef) and step parameters (tblStepParameterDef) into DataTables that the
' grids, text boxes and combo boxes reach through BindingSources. Selecting a list entry first
' fills the lookup combos (operations, resources, parameter types, parts) and then calls
' loadWorkplanData, so the bound SelectedValue properties find matching items. Editing works on
' the in-memory tables only. bttSave_Click checks them, deletes the rows of the plan number held
' in OldWPNo when it is above zero, and then inserts the header, every step row and every
' parameter row again. OldWPNo, bEdit, dtParameterOld and the step and parameter tables are shared
' by the handlers. EnableEdit must run before any code that reads dtParameterOld.
Imports System.Data.OleDb
Imports System.Data.Odbc
Public Class ShowWorkplans

    ''' <summary>
    ''' All plans with WPNo above 0, ordered by WPNo; used to fill the list, and its last row gives
    ''' the next free plan number when adding or copying.
    ''' </summary>
    Private dtWorkPlans As DataTable
    ''' <summary>
    ''' Header row of the plan shown; loadWorkplanData reads Rows(0), so the selected number must
    ''' exist in tblWorkPlanDef.
    ''' </summary>
    Private dtActWp As DataTable
    ''' <summary>
    ''' Steps of the plan being shown or edited; edits go into these rows, and bttSave_Click writes
    ''' them back row by row.
    ''' </summary>
    Private dtActWpSteps As DataTable
    ''' <summary>
    ''' Parameters of every step of the plan in one table; bsActWpStepsParameter.Filter narrows the
    ''' grid to the current step and operation, while saving writes all rows.
    ''' </summary>
    Private dtActWpStepsParameter As DataTable
    ''' <summary>
    ''' Replaced by a new instance on each plan load; text boxes and combos are bound to its current
    ''' row (Position), so moving in dgvSteps refreshes them.
    ''' </summary>
    Private bsActWpSteps As New BindingSource
    Private bsActWpStepsParameter As New BindingSource
    Private bsActWp As New BindingSource
    ''' <summary>
    ''' Holds every resource/operation pair; cbOperation_SelectedIndexChanged filters it by OpNo so
    ''' cbResource offers only resources assigned to the chosen operation.
    ''' </summary>
    Private bsResources As New BindingSource
    ''' <summary>
    ''' Number of the plan whose rows bttSave_Click deletes before inserting; 0 means nothing is
    ''' deleted (new or copied plan). bttEdit_Click sets it, add and copy reset it, and a partly
    ''' failed save sets it to the saved number.
    ''' </summary>
    Private OldWPNo As Integer = 0
    ''' <summary>
    ''' Snapshot of the whole tblOperationParameter taken in EnableEdit; a ParameterType of 1 found
    ''' here for a parameter locks its value controls.
    ''' </summary>
    Private dtParameterOld As DataTable
    ''' <summary>
    ''' True between EnableEdit and DisbleEdit; guards the use of dtParameterOld and the renumbering
    ''' in txtStepNo_TextChanged.
    ''' </summary>
    Private bEdit As Boolean = False
    ''' <summary>
    ''' Set while parameter rows are being deleted, so dgvParameter_SelectionChanged ignores the
    ''' selection events those deletions raise.
    ''' </summary>
    Private delParameter As Boolean = False
    ''' <summary>
    ''' Menu toggle: False lists only operations that have a resource or are of Type 5, True lists
    ''' every operation.
    ''' </summary>
    Private showAllOp As Boolean = False
    ''' <summary>
    ''' Step number last seen by txtStepNo_TextChanged; parameter rows still carrying this number
    ''' are moved when the user types a new one.
    ''' </summary>
    Private oldStepNo As Integer

    ''' <summary>
    ''' Opens the connection, fills dtWorkPlans and the type filter combo, then the list; called
    ''' again after saving and deleting to reload everything.
    ''' </summary>
    Private Sub ShowWorkplans_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dtWorkPlanType As DataTable
        'es wird Verbindung zur Datenbank erstellt 
        Dim DbCmd As New DbCommand
        DbCmd.Open()

        ' Filled before cbWorkPlanType gets its data source, because LoadLvWorkplans reads it.
        dtWorkPlans = DbCmd.SqlCommand("SELECT * FROM tblWorkPlanDef WHERE WPNo > 0 ORDER BY WPNo")
       
        dtWorkPlanType = DbCmd.SqlCommand("SELECT * FROM tblWorkPlanType")
        ' This filter list holds every plan type with no Type > 0 condition; a selected value of 0
        ' or below makes LoadLvWorkplans show all typed plans.
        cbWorkPlanType.DataSource = dtWorkPlanType
        cbWorkPlanType.DisplayMember = "Description"
        cbWorkPlanType.ValueMember = "Type"

        LoadLvWorkplans()
        DbCmd.Close()

        ' For Schreiben and Admin only adding is enabled here; Delete and Edit become enabled once
        ' a plan is selected in lvWorkplan_SelectedIndexChanged.
        Select Case ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttAddWorkplan.Enabled = False
                bttDelWorkplan.Enabled = False
                bttEdit.Enabled = False
            Case UserRights.Schreiben, UserRights.Admin
                bttAddWorkplan.Enabled = True
        End Select


    End Sub

    ''' <summary>
    ''' Rebuilds lvWorkplan from dtWorkPlans for the selected type and selects the first entry,
    ''' which fires lvWorkplan_SelectedIndexChanged and loads that plan.
    ''' </summary>
    Private Sub LoadLvWorkplans()
        Try
            ' Example: type 3 selected gives the filter "Type = 3"; a value of 0 or below takes
            ' the Else branch and lists all plans whose Type is not 0.
            If cbWorkPlanType.SelectedValue > 0 Then
                Dim WpRows As DataRow() = dtWorkPlans.Select("Type = " & cbWorkPlanType.SelectedValue, "WPNo ASC")
                lvWorkplan.Items.Clear()
                ' Items(i) matches the row just added because the list was cleared first; column
                ' one is WPNo, the sub-item is the description.
                For i As Integer = 0 To WpRows.Length - 1
                    lvWorkplan.Items.Add(WpRows(i).Item("WPNo"))
                    lvWorkplan.Items(i).SubItems.Add(WpRows(i).Item("Description"))
                Next
            Else
                Dim WpRows As DataRow() = dtWorkPlans.Select("Type <> 0", "WPNo ASC")
                lvWorkplan.Items.Clear()
                For i As Integer = 0 To WpRows.Length - 1
                    lvWorkplan.Items.Add(WpRows(i).Item("WPNo"))
                    lvWorkplan.Items(i).SubItems.Add(WpRows(i).Item("Description"))
                Next
            End If

            ' With no matching plans Items(0) throws; the empty Catch then leaves the list empty
            ' with nothing selected.
            lvWorkplan.Items(0).Selected = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the input fields, puts each combo on its first entry and unbinds both grids; used
    ''' after a plan is deleted. An exception, for example from an empty combo, ends the reset at
    ''' that point without a message.
    ''' </summary>
    Private Sub ClearWindow()
        Try
            txtDescription.Text = ""
            txtErrorStep.Text = ""
            txtNextStep.Text = ""
            txtStepNo.Text = ""
            txtTransportTime.Text = ""
            txtValue.Text = ""
            txtWpDescription.Text = ""
            txtWPNo.Text = ""
            txtWpShort.Text = ""

            cbOperation.SelectedIndex = 0
            cbPNo.SelectedIndex = 0
            cbResource.SelectedIndex = 0
            cbType.SelectedIndex = 0
            cbValue.SelectedIndex = 0
            cbWorkPlanType.SelectedIndex = 0
            cbWpType.SelectedIndex = 0

            ' Clearing DataSource empties the grids so rows of the deleted plan are no longer
            ' shown.
            dgvSteps.DataBindings.Clear()
            dgvSteps.DataSource = Nothing

            dgvParameter.DataBindings.Clear()
            dgvParameter.DataSource = Nothing
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Changing the type filter rebuilds the list, which again selects and loads its first plan.
    ''' </summary>
    Private Sub cbWorkPlanType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbWorkPlanType.SelectedIndexChanged
        LoadLvWorkplans()
    End Sub

    ''' <summary>
    ''' Reads header, steps and parameters of plan WPNo into new tables and binds the controls to
    ''' them. The caller must first have filled cbOperation, cbResource, cbType and cbPNo, since
    ''' SelectedValue bindings and cbPNo.SelectedValue are matched against those lists.
    ''' </summary>
    Private Sub loadWorkplanData(ByVal WPNo As Integer)


        Dim dtWorkPlanType As DataTable

        Dim DbCmd As New DbCommand
        DbCmd.Open()

        ' Only types above 0 may be assigned to a plan, unlike the filter combo.
        dtWorkPlanType = DbCmd.SqlCommand("SELECT * FROM tblWorkPlanType WHERE Type > 0 ")

        ' New BindingSources drop the bindings, position and filter left over from the previous
        ' plan.
        bsActWpSteps = Nothing
        bsActWpStepsParameter = Nothing
        bsActWpSteps = New BindingSource
        bsActWpStepsParameter = New BindingSource

        dtActWp = DbCmd.SqlCommand("SELECT WPNo, Description, Type, Short, PictureNo, PNo FROM tblWorkPlanDef WHERE WPNo=" & WPNo)
        ' The INNER JOINs return only steps whose OpNo exists in tblOperation and whose ResourceID
        ' exists in tblResource. The Operation and Resource columns are the display strings "OpNo
        ' | Short" and "ResourceID | ResourceName".
        dtActWpSteps = DbCmd.SqlCommand("SELECT tblStepDef.StepNo, tblStepDef.OpNo & ' | ' & tblOperation.Short as Operation, tblStepDef.ResourceID & ' | ' & tblResource.ResourceName AS Resource, tblStepDef.NextStepNo, tblStepDef.ErrorStepNo, tblStepDef.Description, tblStepDef.FirstStep, tblStepDef.NewPNo, tblStepDef.OpNoType, tblStepDef.ResourceID as ResourceID, tblStepDef.OpNo, tblStepDef.ErrorStep , tblStepDef.TransportTime as TransportTime, tblStepDef.SqlWrite FROM tblOperation INNER JOIN (tblResource INNER JOIN tblStepDef ON tblResource.ResourceID = tblStepDef.ResourceID) ON tblOperation.OpNo = tblStepDef.OpNo WHERE tblStepDef.WPNo=" & WPNo & " ORDER BY StepNo")
        ' Joins each step parameter with tblOperationParameter on the step's own OpNo, so it
        ' brings the description, the operation-level type (ParameterTypeOld) and the
        ' LowLimit/HighLimit used by txtValue_Leave.
        dtActWpStepsParameter = DbCmd.SqlCommand("SELECT tblStepParameterDef.ParameterNo, tblOperationParameter.Description, tblStepParameterDef.Parameter, tblStepParameterDef.ParameterType, tblStepParameterDef.QueryChooseParameter, tblStepDef.OpNo, tblStepParameterDef.WPNo, tblStepParameterDef.StepNo, tblOperationParameter.ParameterType AS ParameterTypeOld, tblOperationParameter.LowLimit, tblOperationParameter.HighLimit FROM (tblStepDef INNER JOIN tblStepParameterDef ON (tblStepDef.StepNo = tblStepParameterDef.StepNo) AND (tblStepDef.WPNo = tblStepParameterDef.WPNo)) INNER JOIN tblOperationParameter ON (tblOperationParameter.ParameterNo = tblStepParameterDef.ParameterNo) AND (tblStepDef.OpNo = tblOperationParameter.OpNo) WHERE tblStepParameterDef.WPNo=" & WPNo & " ORDER BY tblStepDef.StepNo, tblStepParameterDef.ParameterNo")
        DbCmd.Close()

        'Hier werden die DB-Tabellen an die Datenquellen übergeben, in der DGV aktualisiert werden
        bsActWpSteps.DataSource = dtActWpSteps
        bsActWpStepsParameter.DataSource = dtActWpStepsParameter

        'Die Parameter-Tabelle wird mit der Datenquelle verbunden
        dgvParameter.DataSource = bsActWpStepsParameter
        'Die Spalten der Datatable werdn zum anzeigen eingestellt und umbenannt
        dgvParameter.Columns(0).HeaderText = "No."
        dgvParameter.Columns(1).HeaderText = "Description"
        dgvParameter.Columns(2).HeaderText = "Value"
        dgvParameter.Columns(3).Visible = False
        dgvParameter.Columns(4).Visible = False
        dgvParameter.Columns(5).Visible = False
        dgvParameter.Columns(6).Visible = False
        dgvParameter.Columns(7).Visible = False
        dgvParameter.Columns(8).Visible = False
        dgvParameter.Columns(9).Visible = False
        dgvParameter.Columns(10).Visible = False

        'Die Schrittabelle wird mit der Datenquelle verbunden
        dgvSteps.DataSource = bsActWpSteps
        'Die Spalten werden zum anzeigen ausgewählt und umbenannt
        dgvSteps.Columns(0).HeaderText = "No."
        dgvSteps.Columns(1).HeaderText = "Operation"
        dgvSteps.Columns(2).HeaderText = "Resource"
        dgvSteps.Columns(3).HeaderText = "Next"
        dgvSteps.Columns(4).HeaderText = "Error"
        dgvSteps.Columns(5).HeaderText = "Description"
        dgvSteps.Columns(6).Visible = False
        dgvSteps.Columns(7).Visible = False
        dgvSteps.Columns(8).Visible = False
        dgvSteps.Columns(9).Visible = False
        dgvSteps.Columns(10).Visible = False
        dgvSteps.Columns(11).Visible = False

        'die Daten für die Arbeitsplandaten werden bereitgestellt
        txtWPNo.Text = WPNo
        txtWpDescription.Text = dtActWp.Rows(0).Item("Description")
        txtWpShort.Text = dtActWp.Rows(0).Item("Short")
        cbWpType.DataSource = dtWorkPlanType
        cbWpType.DisplayMember = "Description"
        cbWpType.ValueMember = "Type"
        ' Set after DataSource, DisplayMember and ValueMember so the plan's type is matched
        ' against the loaded list.
        cbWpType.SelectedValue = dtActWp.Rows(0).Item("Type")
        cbPNo.SelectedValue = dtActWp.Rows(0).Item("PNo")

        'Die Werte in den Textboxen werden mit xer Datenquelle verbunden
        txtDescription.DataBindings.Clear()
        txtDescription.DataBindings.Add("Text", bsActWpSteps, "Description")
        txtStepNo.DataBindings.Clear()
        txtStepNo.DataBindings.Add("Text", bsActWpSteps, "StepNo")
        txtNextStep.DataBindings.Clear()
        txtNextStep.DataBindings.Add("Text", bsActWpSteps, "NextStepNo")
        txtErrorStep.DataBindings.Clear()
        txtErrorStep.DataBindings.Add("Text", bsActWpSteps, "ErrorStepNo")
        txtTransportTime.DataBindings.Clear()
        txtTransportTime.DataBindings.Add("Text", bsActWpSteps, "TransportTime")
        chkFirstStep.DataBindings.Clear()
        chkFirstStep.DataBindings.Add("Checked", bsActWpSteps, "FirstStep")
        chkErrorStep.DataBindings.Clear()
        chkErrorStep.DataBindings.Add("Checked", bsActWpSteps, "ErrorStep")


        'Die ComboBoxen werden an die Datenquelle gebunden
        cbOperation.DataBindings.Clear()
        ' SelectedValue carries OpNo into the step row, and Text carries the "OpNo | Short" string
        ' that dgvSteps displays.
        cbOperation.DataBindings.Add("SelectedValue", bsActWpSteps, "OpNo")
        cbOperation.DataBindings.Add("Text", bsActWpSteps, "Operation")
        cbResource.DataBindings.Clear()
        cbResource.DataBindings.Add("SelectedValue", bsActWpSteps, "ResourceID")
        cbResource.DataBindings.Add("Text", bsActWpSteps, "Resource")

        ' The parameter value and type fields follow the current row of the filtered parameter
        ' view.
        txtValue.DataBindings.Clear()
        txtValue.DataBindings.Add("Text", bsActWpStepsParameter, "Parameter")
        cbType.DataBindings.Clear()
        cbType.DataBindings.Add("SelectedValue", bsActWpStepsParameter, "ParameterType")

    End Sub

    ''' <summary>
    ''' Fills the lookup combos and loads the selected plan in read-only mode, then sets the buttons
    ''' by user rights.
    ''' </summary>
    Private Sub lvWorkplan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvWorkplan.SelectedIndexChanged

        ' Any edit in progress is dropped from the controls when another plan is chosen; unsaved
        ' changes to the old tables are lost on the reload.
        DisbleEdit()
        'erstes Ausgewähltes Element bestimmen
        Dim SelItem As Integer
        Dim SelString As String = Nothing

        ' The event also fires when the selection is cleared; SelectedItems(0) then throws,
        ' SelString stays Nothing and nothing is loaded.
        Try
            SelItem = lvWorkplan.SelectedItems(0).Index
            SelString = SelItem.ToString
        Catch ex As Exception

        End Try


        If SelString IsNot Nothing Then

            'Datenbankverbindung herstellen
            Dim DbCmd As New DbCommand
            DbCmd.Open()

            'Tabelle für Operationen laden
            Dim dt As DataTable

            ' The filtered query keeps operations with at least one resource assignment with
            ' ResourceID > 0, or of Type 5; DISTINCT removes the repeats the LEFT JOIN makes for
            ' operations with several resources.
            If showAllOp = False Then
                dt = DbCmd.SqlCommand("SELECT DISTINCT tblOperation.OpNo, [tblOperation].[OpNo] & ' | ' & [tblOperation].[Short] AS DisplayMember FROM tblOperation LEFT JOIN tblResourceOperation ON tblOperation.OpNo = tblResourceOperation.OpNo WHERE (((tblResourceOperation.ResourceID)>0)) OR (((tblOperation.Type)=5)) ORDER BY tblOperation.OpNo;")
            Else
                dt = DbCmd.SqlCommand("SELECT OpNo, OpNo & ' | ' & Short as DisplayMember FROM tblOperation ORDER BY OpNo")
            End If

            'Tabelle für Operationen laden
            cbOperation.DataBindings.Clear()
            cbOperation.DataSource = dt
            cbOperation.ValueMember = "OpNo"
            cbOperation.DisplayMember = "DisplayMember"

            'Resourcen für den speziellen POpNo laden
            Dim dt2 As DataTable = DbCmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.[ResourceID] & ' | ' & [ResourceName] AS DisplayMember, tblResourceOperation.OpNo FROM tblResource INNER JOIN tblResourceOperation ON tblResource.ResourceID = tblResourceOperation.ResourceID;")

            'Tabelle für Resourcen laden
            bsResources.DataSource = dt2

            cbResource.DataBindings.Clear()
            cbResource.DataSource = bsResources

            cbResource.ValueMember = "ResourceID"
            cbResource.DisplayMember = "DisplayMember"

            'Tabelle für Parametertypen laden
            Dim dt3 As DataTable = DbCmd.SqlCommand("SELECT * FROM tblParameterTypes")

            cbType.DataBindings.Clear()
            cbType.DataSource = dt3
            cbType.ValueMember = "Type"
            cbType.DisplayMember = "Description"

            'Tabelle mit Produkten
            Dim dtPNo As DataTable = DbCmd.SqlCommand("SELECT *, PNo & ' | ' & Description AS Displaymember FROM tblParts WHERE Type <20 or Type = 99 ORDER BY PNo")
            cbPNo.DataBindings.Clear()
            cbPNo.DataSource = dtPNo
            cbPNo.ValueMember = "PNo"
            cbPNo.DisplayMember = "Displaymember"

            DbCmd.Close()

            'daten im Workplan-Bereich anzeigen
            loadWorkplanData(lvWorkplan.SelectedItems(0).Text)

            ' Lesen and Kein_Zugriff disable all plan buttons; Schreiben and Admin may add, delete
            ' and edit.
            Select Case ActualUserRights
                Case UserRights.Kein_Zugriff, UserRights.Lesen
                    bttAddWorkplan.Enabled = False
                    bttDelWorkplan.Enabled = False
                    bttEdit.Enabled = False
                Case UserRights.Schreiben, UserRights.Admin
                    bttAddWorkplan.Enabled = True
                    bttDelWorkplan.Enabled = True
                    bttEdit.Enabled = True
            End Select


        End If

    End Sub

    ''' <summary>
    ''' Runs when the operation of the current step changes, including changes caused by moving the
    ''' binding. It narrows the resources to the new operation, writes the chosen resource into the
    ''' step row, and, when the step has no parameters for this operation, replaces them with the
    ''' operation's default parameters.
    ''' </summary>
    Private Sub cbOperation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOperation.SelectedIndexChanged
        'teste, ob Step bereits Parameter hat
        If txtStepNo.Text <> "" And cbOperation.SelectedValue IsNot Nothing Then
            ' Example: OpNo 30 gives the filter "OpNo=30", leaving only resources assigned to
            ' operation 30, sorted by ResourceID.
            bsResources.Filter = "OpNo=" & cbOperation.SelectedValue
            bsResources.Sort = "ResourceID ASC"

            ' cbResource is bound to the step row again after the filter change, so its selection
            ' and text keep writing to ResourceID and Resource.
            cbResource.DataBindings.Clear()
            cbResource.DataBindings.Add("SelectedValue", bsActWpSteps, "ResourceID")
            cbResource.DataBindings.Add("Text", bsActWpSteps, "Resource")

            ' With more than one matching resource the selection ends on the second entry of the
            ' sorted list; with one it takes the first.
            If cbResource.Items.Count > 1 Then
                cbResource.SelectedIndex = 0
                cbResource.SelectedIndex = 1

                ' The resource is written straight into the current step row, so the grid and the
                ' later save use it without waiting for the binding to push it.
                bsActWpSteps(bsActWpSteps.Position)("ResourceID") = cbResource.SelectedValue
                bsActWpSteps(bsActWpSteps.Position)("Resource") = cbResource.Text

            Else
                cbResource.SelectedIndex = 0
                bsActWpSteps(bsActWpSteps.Position)("ResourceID") = cbResource.SelectedValue
                bsActWpSteps(bsActWpSteps.Position)("Resource") = cbResource.Text
            End If


            ' This local array, named like the grid, holds the parameter rows of this step for
            ' this operation. Example: step 20 and operation 30 give "StepNo =20 AND OpNo =30"; no
            ' hit means the step's parameters belong to another operation or do not exist yet.
            Dim dgvParameter As DataRow() = dtActWpStepsParameter.Select("StepNo =" & txtStepNo.Text & " AND OpNo =" & cbOperation.SelectedValue)


            If dgvParameter.Count = 0 Then

                'dgvParameter löschen
                Dim DbCmd As New DbCommand
                DbCmd.Open()

                ' Every parameter row of the step is deleted whatever its operation; rows loaded
                ' from the database are only marked Deleted and are skipped by the save loop.
                Dim delParameter As DataRow() = dtActWpStepsParameter.Select("StepNo =" & txtStepNo.Text)

                ' Suppresses dgvParameter_SelectionChanged while rows vanish from the filtered
                ' grid.
                Me.delParameter = True

                For Each row As DataRow In delParameter
                    row.Delete()
                Next
                Me.delParameter = False

                'Verbidnung zur DB aufbauen und Tabellen erstellen
                Dim dtParameter As DataTable = DbCmd.SqlCommand("SELECT tblOperationParameter.ParameterNo, tblOperationParameter.Description, tblOperationParameter.Parameter, tblOperationParameter.ParameterType, tblOperationParameter.QuerryChooseParameter, tblOperationParameter.OpNo FROM tblOperationParameter WHERE (((tblOperationParameter.OpNo)=" & cbOperation.SelectedValue & ")) ORDER BY tblOperationParameter.OpNo;")
                For Each parameterrows As DataRow In dtParameter.Rows
                    dtActWpStepsParameter.Rows.Add(parameterrows.Item("ParameterNo"), parameterrows.Item("Description"), parameterrows.Item("Parameter"), parameterrows.Item("ParameterType"), parameterrows.Item("QuerryChooseParameter"), parameterrows.Item("OpNo"), txtWPNo.Text, txtStepNo.Text, parameterrows.Item("ParameterType"))
                Next

                ' The operation's description becomes the step description, both in the text box
                ' and in the current row; Rows(0) requires the OpNo to exist in tblOperation.
                Dim dtOpDesciption As DataTable = DbCmd.SqlCommand("SELECT tblOperation.Description FROM tblOperation WHERE tblOperation.OpNo=" & cbOperation.SelectedValue)

                'beschreibung setzen
                txtDescription.Text = dtOpDesciption.Rows(0).Item("Description")

                ' Writing into the current row is attempted and any failure is ignored, leaving
                ' only the text box changed.
                Try
                    bsActWpSteps(bsActWpSteps.Position)("Description") = dtOpDesciption.Rows(0).Item("Description")
                Catch ex As Exception

                End Try

                DbCmd.Close()
            End If


            ' Shows only parameters of this step and operation whose operation-level type is 2,
            ' for example "StepNo =20 AND OpNo =30 AND ParameterTypeOld = 2". Hidden rows stay in
            ' the table and are still saved.
            bsActWpStepsParameter.Filter = "StepNo =" & txtStepNo.Text & " AND OpNo =" & cbOperation.SelectedValue & " AND ParameterTypeOld = 2"
            bsActWpStepsParameter.Sort = "ParameterNo"

        End If

    End Sub

    ''' <summary>
    ''' Prepares the value editor for the selected parameter: a combo filled from the parameter's
    ''' own SQL query when one is stored, otherwise the numeric text box. In edit mode, parameters
    ''' whose operation-level type is 1 get locked controls.
    ''' </summary>
    Private Sub dgvParameter_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvParameter.SelectionChanged

        ' Skipped while cbOperation_SelectedIndexChanged deletes parameter rows and while the form
        ' is disposing.
        If Not delParameter AndAlso Not Disposing Then


            ' An empty filtered grid disables all value controls in the Else branch below.
            If dgvParameter.RowCount > 0 Then

                cbType.Enabled = True
                cbValue.Enabled = True
                bttEditSelection.Enabled = True
                txtValue.Enabled = True

                'Sql-Query aus Parametertabelle extrahieren

                Dim SqlQuery As String = ""

                ' Position is -1 when the view has no current row; SqlQuery then stays empty and
                ' the text box is used.
                If bsActWpStepsParameter.Position <> -1 Then
                    SqlQuery = bsActWpStepsParameter(bsActWpStepsParameter.Position)("QueryChooseParameter").ToString
                End If

                'wenn Query nicht leer ist wird eine Datatable erstellt und die 
                If SqlQuery <> "" Then

                    Dim DbCmd As New DbCommand
                    DbCmd.Open()

                    'Query ausführen udn in tabelle speichern
                    Try
                        ' The query is run only if its text names both a DisplayMember and a
                        ' ValueMember column, since the combo binds to those names. If either is
                        ' missing, the query is not run, yet the combo is still shown below.
                        If SqlQuery.Contains("DisplayMember") = True And SqlQuery.Contains("ValueMember") = True Then

                            Dim Parameterdt As DataTable = DbCmd.SqlCommand(SqlQuery)

                            'Wert zur Combobox senden
                            cbValue.DataSource = Parameterdt
                            cbValue.DisplayMember = "DisplayMember"
                            cbValue.ValueMember = "ValueMember"

                            cbValue.DataBindings.Clear()
                            ' Choosing an entry writes its ValueMember into the Parameter column
                            ' of the current parameter row.
                            cbValue.DataBindings.Add("SelectedValue", bsActWpStepsParameter, "Parameter")

                        End If

                    Catch ex As Exception
                        ' A failing query only shows a message; the connection is still closed and
                        ' the combo is still shown.
                        MsgBox("Error in SQL-Command, please change")
                    End Try

                    DbCmd.Close()

                    ' A stored query always switches the value editor to the combo, whether or not
                    ' it returned data.
                    cbValue.Visible = True
                    txtValue.Visible = False

                    cbValue.Focus()

                Else

                    ' Without a stored query the value is typed, limited by txtValue_KeyDown to
                    ' digit keys and clamped in txtValue_Leave.
                    cbValue.Visible = False
                    txtValue.Visible = True

                    txtValue.Focus()
                End If

                ' dtParameterOld exists only after EnableEdit, so the type check runs only in edit
                ' mode.
                If bsActWpStepsParameter.Position <> -1 Then
                    If bEdit Then

                        Dim OpNo As Integer = cbOperation.SelectedValue
                        Dim ParameterNo As Integer = bsActWpStepsParameter(bsActWpStepsParameter.Position)("ParameterNo").ToString

                        ' Type 1 in tblOperationParameter locks the value; any other type unlocks
                        ' it.
                        If dtParameterOld.Select("OpNo =" & OpNo & " AND ParameterNo =" & ParameterNo)(0)("ParameterType") = 1 Then

                            cbType.Enabled = False
                            cbValue.Enabled = False
                            bttEditSelection.Enabled = False
                            txtValue.Enabled = False

                        Else
                            cbType.Enabled = True
                            cbValue.Enabled = True
                            bttEditSelection.Enabled = True
                            txtValue.Enabled = True
                        End If

                    End If
                End If

            Else

                cbType.Enabled = False
                cbValue.Enabled = False
                bttEditSelection.Enabled = False
                txtValue.Enabled = False

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens SetupParameterSelection with the current parameter's query and stores whatever
    ''' SqlString it returns in the row, without checking how the dialog was closed.
    ''' </summary>
    Private Sub bttEditSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttEditSelection.Click

        Dim newSelection As New SetupParameterSelection(bsActWpStepsParameter(bsActWpStepsParameter.Position)("QueryChooseParameter").ToString)
        newSelection.ShowDialog()

        ' An empty result clears the query, and the value editor then falls back to the text box.
        Dim SqlQuery As String = newSelection.SqlString

        'query in Tabelle speichern
        bsActWpStepsParameter(bsActWpStepsParameter.Position)("QueryChooseParameter") = SqlQuery

        ' A non-empty query is run at once to refill cbValue; unlike dgvParameter_SelectionChanged
        ' there is no check for the DisplayMember/ValueMember names here.
        If SqlQuery <> "" Then

            Dim DbCmd As New DbCommand
            DbCmd.Open()

            Try
                Dim Parameterdt As DataTable = DbCmd.SqlCommand(SqlQuery)

                'Wert zur Combobox senden
                cbValue.DataSource = Parameterdt
                cbValue.DisplayMember = "DisplayMember"
                cbValue.ValueMember = "ValueMember"
            Catch ex As Exception
                MsgBox("Error in SQL-Command, please change")
            End Try

            cbValue.Visible = True
            txtValue.Visible = False
            DbCmd.Close()
        Else
            ' Without a query the value is typed in txtValue.
            cbValue.Visible = False
            txtValue.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the plan, then replaces it in the database: old rows of OldWPNo are deleted, the
    ''' header is inserted, and all step and parameter rows follow. Each check that fails exits
    ''' before the connection is opened, so the database is not touched by a rejected plan.
    ''' </summary>
    Private Sub bttSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttSave.Click

        Dim DbCmd As New DbCommand

        ' EndEdit pushes values still pending in bound controls into the rows before the checks
        ' read the tables.
        bsActWpSteps.EndEdit()
        bsActWp.EndEdit()
        bsActWpStepsParameter.EndEdit()

        ' Description, short name and plan type are required; each missing one stops the save with
        ' its own message.
        If txtWpDescription.Text = "" Then
            MessageBox.Show("Please enter a work plan description.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        If txtWpShort.Text = "" Then
            MessageBox.Show("Please enter a name for the work plan.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'ohne Typ schlägt das Einfügen des Arbeitsplans fehl, nachdem der alte gelöscht ist
        If cbWpType.SelectedValue Is Nothing Then
            MessageBox.Show("Please choose a work plan type.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        'Test ob auch nur ein Starterezpt vorhanden
        Dim queryFirstStep As DataRow() = dtActWpSteps.Select("FirstStep = True")

        'Wird nur ein erster Schritt gefunden ist alles gut!
        If queryFirstStep.Count > 1 Then
            MessageBox.Show("This workplan has more than one first step! Please change.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        ElseIf queryFirstStep.Count = 0 Then
            MessageBox.Show("This workplan has no first step! Please change.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        'testen ob alle nextSteps und alle ErrorSteps auch existieren
        For Each x As DataRow In dtActWpSteps.Rows
            Try
                If x("NextStepNo") > 0 Then
                    Dim querynext As DataRow() = dtActWpSteps.Select("StepNo = " & x("NextStepNo"))
                    If querynext.Count = 0 Then
                        MessageBox.Show("This workplan has no step with number " & x("NextStepNo") & " ! Please change.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
                If x("ErrorStepNo") > 0 Then
                    Dim queryerror As DataRow() = dtActWpSteps.Select("StepNo = " & x("ErrorStepNo"))
                    If queryerror.Count = 0 Then
                        MessageBox.Show("This workplan has no step with number " & x("ErrorStepNo") & " ! Please change.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception

            End Try
        Next

        'test auf vorhandenen letzten Schritt
        Dim queryLastStep As DataRow() = dtActWpSteps.Select("NextStepNo = 0 AND ErrorStep = False")
        If queryLastStep.Count = 0 Then

            If MessageBox.Show("This workplan has no regular last step! Is this correct?", "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.No Then
            Else
                Exit Sub
            End If

        End If

        ' The connection is opened only after all checks have passed.
        DbCmd.Open()

        'alten arbeitsteil löschen
        If OldWPNo > 0 Then
            Dim OldWp As DataTable = DbCmd.SqlCommand("DELETE * FROM tblWorkPlanDef WHERE WPNo=" & OldWPNo)
            Dim OldSteps As DataTable = DbCmd.SqlCommand("DELETE * FROM tblStepDef WHERE WPNo=" & OldWPNo)
            Dim OldStepsparameter As DataTable = DbCmd.SqlCommand("DELETE * FROM tblStepParameterDef WHERE WPNo=" & OldWPNo)
        End If

        'Workplanteil zuerst speichern

        Dim WPNo As Integer = txtWPNo.Text
        Dim WPPartNo As Integer = 0
        ' PNo stays 0 when no part is selected or the value cannot be converted.
        Try
            If cbPNo.SelectedValue IsNot Nothing Then
                WPPartNo = cbPNo.SelectedValue
            End If
        Catch ex As Exception
        End Try
        'ist die Nummer schon vergeben, wird nichts geschrieben
        If DbCmd.SqlCommand("INSERT INTO tblWorkPlanDef(WPNo, Description, Type, [Short], PictureNo, PNo) VALUES(" & txtWPNo.Text & ", '" & Replace(txtWpDescription.Text, "'", "''") & "', " & cbWpType.SelectedValue & ", '" & Replace(txtWpShort.Text, "'", "''") & "', " & 2 & ", " & WPPartNo & ")") Is Nothing Then
            DbCmd.Close()
            MessageBox.Show("The work plan could not be saved under number " & WPNo & ".", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'Steps speicher
        Dim NotSaved As String = ""
        ' Each step row is inserted with OpNoType set from NewPartToCreate (1) instead of the
        ' row's own OpNoType. Each insert that returns Nothing adds text such as ", step 20" to
        ' NotSaved, and the loop continues.
        For Each stepsrow As DataRow In dtActWpSteps.Rows
            Dim NewPartToCreate As Integer = 1 '0 nur Test gemacht (später False), 1 der zweite Teil von Test gemacht (später False), 2 Teil zur Montage erstmalig zu montieren( später true) , (neu 3 produkt wird repariert und später muss es reinmontiert werden)
            Try
                If DbCmd.SqlCommand("INSERT INTO tblStepDef(WPNo, StepNo,Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep, SqlWrite) VALUES(" & txtWPNo.Text & ", " & stepsrow.Item("StepNo") & ", '" & Replace(stepsrow.Item("Description").ToString, "'", "''") & "', " & stepsrow.Item("OpNo") & ", " & stepsrow.Item("NextStepNo") & ", " & stepsrow.Item("FirstStep") & ", " & stepsrow.Item("ErrorStepNo") & ", " & stepsrow.Item("NewPNo") & ", " & NewPartToCreate & ", " & stepsrow.Item("ResourceID") & ", " & stepsrow.Item("TransportTime") & ", " & stepsrow.Item("ErrorStep") & ", '" & Replace(stepsrow.Item("SqlWrite").ToString, "'", "''") & "')") Is Nothing Then NotSaved &= ", step " & stepsrow.Item("StepNo")
            Catch ex As Exception
                ' A step deleted in the grid stays in Rows as a deleted row; reading it throws, so it is skipped.
            End Try
        Next

        'parameter speichern
        For Each Parameterrow As DataRow In dtActWpStepsParameter.Rows

            ' The query text stays empty when the column is null, because assigning DBNull to a
            ' String throws and the Catch leaves the initial value.
            Dim QueryString As String = ""

            Try
                ' Single quotes in the stored query are doubled by the next line so the text fits
                ' inside the quoted SQL literal.
                QueryString = Parameterrow.Item("QueryChooseParameter")
                'wenn hochkoma enthalten, dopeln um in der DB spechern zu können
                QueryString = Replace(Parameterrow.Item("QueryChooseParameter"), "'", "''")
            Catch ex As Exception

            End Try

            Try
                ' Parameter and ParameterType go into the SQL without quotes, so they must hold
                ' numeric text; failed inserts add ", parameter N of step M" to NotSaved.
                If DbCmd.SqlCommand("INSERT INTO tblStepParameterDef(WPNo, StepNo, ParameterNo, Parameter, ParameterType, QueryChooseParameter) VALUES(" & txtWPNo.Text & ", " & Parameterrow.Item("StepNo") & ", " & Parameterrow.Item("ParameterNo") & ", " & Parameterrow.Item("Parameter") & ", " & Parameterrow.Item("ParameterType") & ", '" & QueryString & "')") Is Nothing Then NotSaved &= ", parameter " & Parameterrow.Item("ParameterNo") & " of step " & Parameterrow.Item("StepNo")
            Catch ex As Exception
                ' A deleted parameter row throws here as well and is skipped.
            End Try

        Next

        DbCmd.Close()

        'was nicht gespeichert wurde, wird gemeldet; der Plan bleibt zum Ändern und erneuten Speichern offen
        If NotSaved <> "" Then
            ' The next save deletes the rows already written under this number before inserting
            ' them again.
            OldWPNo = WPNo
            ' Mid(…, 3) drops the leading ", ". Example: ", step 20, parameter 1 of step 30" is
            ' shown as "step 20, parameter 1 of step 30".
            MessageBox.Show("Not saved: " & Mid(NotSaved, 3) & ". Please change the work plan and save it again.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' After a complete save the form leaves edit mode, reloads all lists and selects the saved
        ' plan, which loads it again from the database.
        DisbleEdit()

        'Alles neu laden
        ShowWorkplans_Load(Me, New EventArgs)

        'und auf den korrekten positionieren
        For Each row As ListViewItem In lvWorkplan.Items
            ' The item text is compared with the Integer WPNo through VB's implicit conversion;
            ' selecting it fires lvWorkplan_SelectedIndexChanged.
            If row.Text = WPNo Then
                row.Selected = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends a step numbered 10 above the highest StepNo, pointing to a next step 20 above it,
    ''' with the placeholder operation and resource 0.
    ''' </summary>
    Private Sub bttAddStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttAddStep.Click

        'finden des größten Schrittes
        Dim maxRows() As DataRow = dtActWpSteps.Select("StepNo <>0", "StepNo DESC")
        Dim newrow As Integer
        If maxRows.Count > 0 Then
            'neue Nummer addieren

            Dim newStepNo As Integer = maxRows(0).Item("StepNo") + 10
            Dim newNextstep As Integer = maxRows(0).Item("StepNo") + 20

            ' The values are given in the column order of the step query loaded for this plan.
            dtActWpSteps.Rows.Add(newStepNo, "0 | nothing", "0 | no resource", newNextstep, 0, "nothing", False, 0, 0, 0, 0, 0, False)


            bsActWpSteps.MoveLast()
        Else
            'einen neuen StepNo anfügen in Datenbindingsource
            Dim newStepNo As Integer = 10
            Dim newNextstep As Integer = 20

            dtActWpSteps.Rows.Add(newStepNo, "0 | nothing", "0 | no resource", newNextstep, 0, "nothing", True, 0, 0, 0, 0, 0, False)


            bsActWpSteps.MoveLast()

        End If
        ' The new row is the last grid row; selecting it and scrolling to it makes it the row the
        ' detail fields edit.
        newrow = dgvSteps.Rows.Count - 1
        dgvSteps.Rows(newrow).Selected = True
        dgvSteps.FirstDisplayedScrollingRowIndex = newrow

        ' Matches the placeholder operation 0 of the new step.
        bsResources.Filter = "OpNo=0"
        bsResources.Sort = "ResourceID ASC"

    End Sub

    ''' <summary>
    ''' Deletes the current step, including any other rows with the same StepNo, together with all
    ''' parameter rows of that StepNo. Rows from the database stay as Deleted rows, which the save
    ''' loops skip.
    ''' </summary>
    Private Sub bttDelStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDelStep.Click

        'zuerst Step auslesen
        Dim StepNo As Integer = bsActWpSteps(bsActWpSteps.Position)("StepNo")

        ' Selecting by number catches duplicate step numbers as well.
        Dim delSteps() As DataRow = dtActWpSteps.Select("StepNo=" & StepNo)
        For Each row As DataRow In delSteps
            row.Delete()
            row.EndEdit()
        Next
        ' Parameters are matched by StepNo only, whatever operation they belong to.
        Dim delStepsParamter() As DataRow = dtActWpStepsParameter.Select("StepNo=" & StepNo)
        For Each row As DataRow In delStepsParamter
            row.Delete()
            row.EndEdit()
        Next

    End Sub

    ''' <summary>
    ''' Switches the shown plan into edit mode under its current number.
    ''' </summary>
    Private Sub bttEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttEdit.Click

        ' A number of 0 or an empty box leaves OldWPNo unchanged, so the save deletes nothing.
        If txtWPNo.Text <> "0" And txtWPNo.Text <> "" Then
            OldWPNo = txtWPNo.Text
        End If

        EnableEdit()

    End Sub

    ''' <summary>
    ''' Enables the editing controls, loads the operation-parameter snapshot and sets bEdit. txtWPNo
    ''' is not enabled here; only add and copy enable it, so an edited plan keeps its number.
    ''' </summary>
    Private Sub EnableEdit()
        txtDescription.Enabled = True
        txtErrorStep.Enabled = True
        txtNextStep.Enabled = True
        txtStepNo.Enabled = True
        txtWpDescription.Enabled = True
        txtWpShort.Enabled = True
        cbOperation.Enabled = True
        cbResource.Enabled = True
        cbType.Enabled = True
        cbWpType.Enabled = True
        bttEditSelection.Enabled = True
        bttDelStep.Enabled = True
        bttAddStep.Enabled = True
        txtTransportTime.Enabled = True
        chkLastStep.Enabled = True
        chkFirstStep.Enabled = True
        chkErrorStep.Enabled = True
        bttSave.Enabled = True
        bttSqlWrite.Enabled = True

        GroupBoxParameter.Enabled = True
        GroupBoxDetails.Enabled = True

        cbPNo.Enabled = True

        ' Value controls are usable only when the filtered parameter grid shows rows.
        If dgvParameter.RowCount > 0 Then

            cbType.Enabled = True
            cbValue.Enabled = True
            bttEditSelection.Enabled = True
            txtValue.Enabled = True

        Else

            cbType.Enabled = False
            cbValue.Enabled = False
            bttEditSelection.Enabled = False
            txtValue.Enabled = False

        End If

        'Datenbank- Verbidnung
        Dim DbCmd As New DbCommand
        DbCmd.Open()

        ' Full copy of tblOperationParameter, read by the type-1 lock checks here and in
        ' dgvParameter_SelectionChanged.
        dtParameterOld = DbCmd.SqlCommand("SELECT * FROM tblOperationParameter")

        DbCmd.Close()

        bEdit = True

        ' Any failure, such as having no current parameter row, is ignored and leaves the controls
        ' enabled.
        Try
            'Parametertyp feststellen
            If OldWPNo > 0 Then
                ' OpNo and ParameterNo of the current parameter row select its entry in the
                ' snapshot.
                Dim OpNo As Integer = bsActWpStepsParameter(bsActWpStepsParameter.Position)("OpNo").ToString
                Dim ParameterNo As Integer = bsActWpStepsParameter(bsActWpStepsParameter.Position)("ParameterNo").ToString

                ' Type 1 locks the value controls of an existing plan's selected parameter right
                ' away.
                If dtParameterOld.Select("OpNo =" & OpNo & " AND ParameterNo =" & ParameterNo)(0)("ParameterType") = 1 Then

                    cbType.Enabled = False
                    cbValue.Enabled = False
                    bttEditSelection.Enabled = False
                    txtValue.Enabled = False

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Locks every editing control, including the plan number, and clears bEdit so renumbering and
    ''' type checks stop.
    ''' </summary>
    Private Sub DisbleEdit()
        txtDescription.Enabled = False
        txtErrorStep.Enabled = False
        txtNextStep.Enabled = False
        txtStepNo.Enabled = False
        txtValue.Enabled = False
        txtWpDescription.Enabled = False
        txtWpShort.Enabled = False
        cbOperation.Enabled = False
        cbResource.Enabled = False
        cbType.Enabled = False
        cbValue.Enabled = False
        cbWpType.Enabled = False
        bttEditSelection.Enabled = False
        bttDelStep.Enabled = False
        bttAddStep.Enabled = False
        txtWPNo.Enabled = False
        txtTransportTime.Enabled = False
        chkLastStep.Enabled = False
        chkErrorStep.Enabled = False
        chkFirstStep.Enabled = False
        GroupBoxDetails.Enabled = False
        bttSave.Enabled = False
        GroupBoxParameter.Enabled = False
        ' dtParameterOld is kept, but bEdit being False keeps it from being read.
        bEdit = False
        cbPNo.Enabled = False
        bttSqlWrite.Enabled = False
    End Sub

    ''' <summary>
    ''' Starts a new plan: fills the lookup combos as a selection does, builds empty tables with the
    ''' same columns as the load queries, binds the controls, proposes the next free number and adds
    ''' a first step 10. OldWPNo is 0, so saving inserts without deleting anything.
    ''' </summary>
    Private Sub bttAddWorkplan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttAddWorkplan.Click

        'Eine neue Arbeitsplantabelle ertstellen und diese Tabellen in das bind.source übergeben

        'Datenbankverbindung herstellen
        Dim DbCmd As New DbCommand
        DbCmd.Open()

        'Tabelle für Operationen laden
        Dim dtOp As DataTable

        ' Same operation lists as in lvWorkplan_SelectedIndexChanged, chosen by showAllOp.
        If showAllOp = False Then
            dtOp = DbCmd.SqlCommand("SELECT DISTINCT tblOperation.OpNo, [tblOperation].[OpNo] & ' | ' & [tblOperation].[Short] AS DisplayMember FROM tblOperation LEFT JOIN tblResourceOperation ON tblOperation.OpNo = tblResourceOperation.OpNo WHERE (((tblResourceOperation.ResourceID)>0)) OR (((tblOperation.Type)=5)) ORDER BY tblOperation.OpNo;")
        Else
            dtOp = DbCmd.SqlCommand("SELECT OpNo, OpNo & ' | ' & Short as DisplayMember FROM tblOperation ORDER BY OpNo")
        End If

        'Tabelle für Operationen laden
        cbOperation.DataBindings.Clear()
        cbOperation.DataSource = dtOp
        cbOperation.ValueMember = "OpNo"
        cbOperation.DisplayMember = "DisplayMember"

        'Resourcen für den speziellen POpNo laden
        Dim dt2 As DataTable = DbCmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.[ResourceID] & ' | ' & [ResourceName] AS DisplayMember, tblResourceOperation.OpNo FROM tblResource INNER JOIN tblResourceOperation ON tblResource.ResourceID = tblResourceOperation.ResourceID;")

        'Tabelle für Resourcen laden
        bsResources.DataSource = dt2

        cbResource.DataBindings.Clear()
        cbResource.DataSource = bsResources

        cbResource.ValueMember = "ResourceID"
        cbResource.DisplayMember = "DisplayMember"

        'Tabelle für Parametertypen laden
        Dim dt3 As DataTable = DbCmd.SqlCommand("SELECT * FROM tblParameterTypes")

        cbType.DataBindings.Clear()
        cbType.DataSource = dt3
        cbType.ValueMember = "Type"
        cbType.DisplayMember = "Description"

        ' Parts with Type below 20 or equal to 99, as in the selection handler.
        Dim dtPNo As DataTable = DbCmd.SqlCommand("SELECT *, PNo & ' | ' & Description AS Displaymember FROM tblParts WHERE Type <20 or Type = 99 ORDER BY PNo")
        cbPNo.DataBindings.Clear()
        cbPNo.DataSource = dtPNo
        cbPNo.ValueMember = "PNo"
        cbPNo.DisplayMember = "Displaymember"

        'übernehemn der Tabellen in neues Binding
        Dim dtWorkPlanType As DataTable

        'neue Bindingsource erstellen
        dtWorkPlanType = DbCmd.SqlCommand("SELECT * FROM tblWorkPlanType WHERE Type > 0")
        ' New BindingSources so nothing stays bound to the previously shown plan's tables.
        bsActWpSteps = Nothing
        bsActWpStepsParameter = Nothing
        bsActWpSteps = New BindingSource
        bsActWpStepsParameter = New BindingSource

        'Datenbindings InT in neue Bindings einbinden und die Grids editierbar machen
        dtActWp = DbCmd.SqlCommand("SELECT WPNo, Description, Type, Short, PictureNo FROM tblWorkPlanDef")

        ' Rows.Clear keeps the columns the query produced, leaving an empty table with the plan
        ' header's schema.
        dtActWp.Rows.Clear()

        ' Run without WHERE only to get the column set, then emptied; here TransportTime comes
        ' before ErrorStep in the column order.
        dtActWpSteps = DbCmd.SqlCommand("SELECT tblStepDef.StepNo, tblStepDef.OpNo & ' | ' & tblOperation.Short as Operation, tblStepDef.ResourceID & ' | ' & tblResource.ResourceName AS Resource, tblStepDef.NextStepNo, tblStepDef.ErrorStepNo, tblStepDef.Description, tblStepDef.FirstStep, tblStepDef.NewPNo, tblStepDef.OpNoType, tblStepDef.ResourceID as ResourceID, tblStepDef.OpNo, tblStepDef.TransportTime, tblStepDef.ErrorStep, tblStepDef.SqlWrite FROM tblOperation INNER JOIN (tblResource INNER JOIN tblStepDef ON tblResource.ResourceID = tblStepDef.ResourceID) ON tblOperation.OpNo = tblStepDef.OpNo ")
        dtActWpSteps.Rows.Clear()

        ' This parameter query has nine columns, without LowLimit and HighLimit, so only columns 3
        ' to 8 are hidden below.
        dtActWpStepsParameter = DbCmd.SqlCommand("SELECT tblStepParameterDef.ParameterNo, tblOperationParameter.Description, tblStepParameterDef.Parameter, tblStepParameterDef.ParameterType, tblStepParameterDef.QueryChooseParameter, tblStepDef.OpNo, tblStepParameterDef.WPNo, tblStepParameterDef.StepNo, tblOperationParameter.ParameterType AS ParameterTypeOld FROM (tblStepDef INNER JOIN tblStepParameterDef ON (tblStepDef.StepNo = tblStepParameterDef.StepNo) AND (tblStepDef.WPNo = tblStepParameterDef.WPNo)) INNER JOIN tblOperationParameter ON (tblOperationParameter.ParameterNo = tblStepParameterDef.ParameterNo) AND (tblStepDef.OpNo = tblOperationParameter.OpNo) ")
        dtActWpStepsParameter.Rows.Clear()


        DbCmd.Close()


        'Hier werden die DB-Tabellen an die Datenquellen übergeben, in der DGV aktualisiert werden
        bsActWpSteps.DataSource = dtActWpSteps
        bsActWpStepsParameter.DataSource = dtActWpStepsParameter

        'Die Parameter-Tabelle wird mit der Datenquelle verbunden
        dgvParameter.DataSource = bsActWpStepsParameter
        'Die Spalten der Datatable werdn zum anzeigen eingestellt und umbenannt
        dgvParameter.Columns(0).HeaderText = "No."
        dgvParameter.Columns(1).HeaderText = "Description"
        dgvParameter.Columns(2).HeaderText = "Value"
        ' Column indexes follow the nine-column SELECT above.
        dgvParameter.Columns(3).Visible = False
        dgvParameter.Columns(4).Visible = False
        dgvParameter.Columns(5).Visible = False
        dgvParameter.Columns(6).Visible = False
        dgvParameter.Columns(7).Visible = False
        dgvParameter.Columns(8).Visible = False


        'Die Schrittabelle wird mit der Datenquelle verbunden
        dgvSteps.DataSource = bsActWpSteps
        'Die Spalten werden zum anzeigen ausgewählt und umbenannt
        dgvSteps.Columns(0).HeaderText = "No."
        dgvSteps.Columns(1).HeaderText = "Operation"
        dgvSteps.Columns(2).HeaderText = "Resource"
        dgvSteps.Columns(3).HeaderText = "Next"
        dgvSteps.Columns(4).HeaderText = "Error"
        dgvSteps.Columns(5).HeaderText = "Description"
        dgvSteps.Columns(6).Visible = False
        dgvSteps.Columns(7).Visible = False
        dgvSteps.Columns(8).Visible = False
        dgvSteps.Columns(9).Visible = False
        dgvSteps.Columns(10).Visible = False
        dgvSteps.Columns(11).Visible = False

        'die Daten für die Arbeitsplandaten werden bereitgestellt

        'es wird überprüft ob ein arbeitsplan vorhanden  ist, wenn nicht (noch keiner angelegt), dann ist ein neuer arbeitsplan die 1
        If dtWorkPlans.Rows.Count > 0 Then
            ' dtWorkPlans is ordered by WPNo, so its last row has the highest number. Example:
            ' plans 1, 2 and 5 give 6.
            txtWPNo.Text = dtWorkPlans.Rows(dtWorkPlans.Rows.Count - 1).Item("WPNo") + 1
        Else
            ' With no plans at all the first number is 1.
            txtWPNo.Text = 1
        End If

        txtWpDescription.Text = ""
        txtWpShort.Text = ""
        cbWpType.DataSource = dtWorkPlanType
        cbWpType.DisplayMember = "Description"
        cbWpType.ValueMember = "Type"

        'Die Werte in den Textboxen werden mit xer Datenquelle verbunden
        txtDescription.DataBindings.Clear()
        txtDescription.DataBindings.Add("Text", bsActWpSteps, "Description")
        txtStepNo.DataBindings.Clear()
        txtStepNo.DataBindings.Add("Text", bsActWpSteps, "StepNo")
        txtNextStep.DataBindings.Clear()
        txtNextStep.DataBindings.Add("Text", bsActWpSteps, "NextStepNo")
        txtErrorStep.DataBindings.Clear()
        txtErrorStep.DataBindings.Add("Text", bsActWpSteps, "ErrorStepNo")
        txtTransportTime.DataBindings.Clear()
        txtTransportTime.DataBindings.Add("Text", bsActWpSteps, "TransportTime")
        chkFirstStep.DataBindings.Clear()
        chkFirstStep.DataBindings.Add("Checked", bsActWpSteps, "FirstStep")

        'Die ComboBoxen werden an die Datenquelle gebunden
        cbOperation.DataBindings.Clear()
        cbOperation.DataBindings.Add("SelectedValue", bsActWpSteps, "OpNo")
        cbOperation.DataBindings.Add("Text", bsActWpSteps, "Operation")

        cbResource.DataBindings.Clear()
        cbResource.DataBindings.Add("SelectedValue", bsActWpSteps, "ResourceID")
        cbResource.DataBindings.Add("Text", bsActWpSteps, "Resource")
        ' Starts the resource combo on its first entry.
        cbResource.SelectedIndex = 0

        'Die ComboBoxen werden an die Datenquelle gebunden
        txtValue.DataBindings.Clear()
        txtValue.DataBindings.Add("Text", bsActWpStepsParameter, "Parameter")
        cbType.DataBindings.Clear()
        cbType.DataBindings.Add("SelectedValue", bsActWpStepsParameter, "ParameterType")
        chkErrorStep.DataBindings.Clear()
        chkErrorStep.DataBindings.Add("Checked", bsActWpSteps, "ErrorStep")

        Dim newStepNo As Integer = 10
        Dim newNextstep As Integer = 20

        ' Same first step as in bttAddStep_Click for an empty plan: number 10, next 20, marked as
        ' first step.
        dtActWpSteps.Rows.Add(newStepNo, "0 | nothing", "0 | no resource", newNextstep, 0, "nothing", True, 0, 0, 0, 0, 0, False)

        bsActWpSteps.MoveLast()

        ' A new plan has no old rows to delete on save.
        OldWPNo = 0

        EnableEdit()
        ' Enabled after EnableEdit so the proposed number can be changed before saving.
        txtWPNo.Enabled = True

    End Sub

    ''' <summary>
    ''' Deletes the selected plan from tblWorkPlanDef, tblStepDef, tblStepParameterDef and
    ''' tblAutomaticOrder after confirmation, then clears and reloads the form.
    ''' </summary>
    Private Sub bttDelWorkplan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDelWorkplan.Click

        'Arbeitsplan löschen

        'Datenbankverbindung, DB-Tabellen anfertigen und alte Daten für den Arbeitsplan löschen
        Dim DbCmd As New DbCommand

        'Nummer aus lv extrahieren, weil Feld mit 0 leergelasen sein kann
        Dim delWPNo As Integer = lvWorkplan.SelectedItems(0).Text

        ' The number comes from the list item text, since the existing comment notes the form
        ' field may be empty or 0.
        Dim note As DialogResult = MessageBox.Show("Are you sure you want to delete the work plan with Number " & delWPNo & "?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

        ' Cancel leaves everything unchanged; only OK runs the deletes.
        If note = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            If note = Windows.Forms.DialogResult.OK Then
                DbCmd.Open()
                ' All four deletes use the same WPNo; their results are not checked.
                DbCmd.SqlCommand("DELETE * FROM tblWorkPlanDef WHERE WPNo=" & delWPNo)
                DbCmd.SqlCommand("DELETE * FROM tblStepDef WHERE WPNo=" & delWPNo)
                DbCmd.SqlCommand("DELETE * FROM tblStepParameterDef WHERE WPNo=" & delWPNo)
                DbCmd.SqlCommand("DELETE * FROM tblAutomaticOrder WHERE WPNo=" & delWPNo)
                DbCmd.Close()

                ClearWindow()
                ShowWorkplans_Load(Me, New EventArgs)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps parameter rows attached to a step when its number is typed, and refilters the
    ''' parameter grid to the current step and operation.
    ''' </summary>
    Private Sub txtStepNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStepNo.TextChanged

        'teste, ob Step bereits Parameter hat
        If txtStepNo.Text <> "" And cbOperation.SelectedValue IsNot Nothing Then

            ' Only text typed in the focused box in edit mode moves parameters; changes caused by
            ' navigating the binding only update oldStepNo and the filter.
            If bEdit And txtStepNo.Focused Then

                Dim dgvParameters As DataRow()

                ' Example: retyping step 20 as 25 fires per keystroke, moving parameters from 20
                ' to 2 when the 0 is erased and then from 2 to 25. Only rows of the current
                ' operation move.
                dgvParameters = dtActWpStepsParameter.Select("StepNo =" & oldStepNo & " AND OpNo =" & cbOperation.SelectedValue)

                For Each Param As DataRow In dgvParameters
                    Param("StepNo") = txtStepNo.Text
                Next

            End If
            ' Remembered for the next change so the following keystroke finds the rows just moved.
            oldStepNo = txtStepNo.Text

            ' Same filter as in cbOperation_SelectedIndexChanged, showing only parameters whose
            ' ParameterTypeOld is 2.
            bsActWpStepsParameter.Filter = "StepNo =" & txtStepNo.Text & " AND OpNo =" & cbOperation.SelectedValue & " AND ParameterTypeOld = 2"
            bsActWpStepsParameter.Sort = "ParameterNo"

        End If

    End Sub

    ''' <summary>
    ''' Marking a step as last sets its NextStepNo to 0 and locks the field; unmarking unlocks it.
    ''' </summary>
    Private Sub chkLastStep_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLastStep.CheckedChanged

        If chkLastStep.Checked Then
            ' Setting 0 fires txtNextStep_TextChanged, which finds the box already checked, so the
            ' two handlers do not loop.
            txtNextStep.Text = 0
            txtNextStep.Enabled = False
        Else
            txtNextStep.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Keeps chkLastStep in step with the next-step number: 0 checks it, any other number unchecks
    ''' it.
    ''' </summary>
    Private Sub txtNextStep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNextStep.TextChanged
        Try
            ' An empty or non-numeric text makes the comparison throw; the Catch leaves the
            ' checkbox as it was.
            If txtNextStep.Text = 0 Then
                chkLastStep.Checked = True
            Else
                chkLastStep.Checked = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Allows only digit keys (top row and keypad), Backspace, NumLock and the keypad decimal key;
    ''' every other key, arrows and Delete included, is suppressed.
    ''' </summary>
    Private Sub txtWPNo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWPNo.KeyDown

        Select Case e.KeyCode
            ' The empty Case lets these keys through unchanged.
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock, Keys.Decimal
            Case Else
                e.SuppressKeyPress() = True
        End Select

    End Sub

    ''' <summary>
    ''' Same key filter as for the plan number, keeping step numbers numeric for the Select filters
    ''' built from this text.
    ''' </summary>
    Private Sub txtStepNo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStepNo.KeyDown

        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock, Keys.Decimal
            Case Else
                e.SuppressKeyPress() = True
        End Select

    End Sub

    ''' <summary>
    ''' Same key filter for the next step number.
    ''' </summary>
    Private Sub txtNextStep_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNextStep.KeyDown

        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock, Keys.Decimal
            Case Else
                e.SuppressKeyPress() = True
        End Select

    End Sub

    ''' <summary>
    ''' Same key filter for the error step number.
    ''' </summary>
    Private Sub txtErrorStep_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtErrorStep.KeyDown

        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock, Keys.Decimal
            Case Else
                e.SuppressKeyPress() = True
        End Select

    End Sub

    ''' <summary>
    ''' Same key filter for the transport time.
    ''' </summary>
    Private Sub txtTransportTime_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTransportTime.KeyDown

        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock, Keys.Decimal
            Case Else
                e.SuppressKeyPress() = True
        End Select

    End Sub

    ''' <summary>
    ''' Same key filter for typed parameter values, which are saved as unquoted numbers.
    ''' </summary>
    Private Sub txtValue_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValue.KeyDown

        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.NumLock, Keys.Decimal
            Case Else
                e.SuppressKeyPress() = True
        End Select

    End Sub

    ''' <summary>
    ''' Clamps a typed parameter value to the limits of its operation parameter when the box loses
    ''' focus.
    ''' </summary>
    Private Sub txtValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.Leave
        Try
            ' Rows without limits, such as defaults added in cbOperation_SelectedIndexChanged,
            ' make this conversion throw, and the Catch skips all clamping.
            Dim LowLimit As Integer = bsActWpStepsParameter(bsActWpStepsParameter.Position)("LowLimit")
            Dim HighLimit As Integer = bsActWpStepsParameter(bsActWpStepsParameter.Position)("HighLimit")

            ' An empty value becomes 0 and the box keeps focus with the text selected.
            If txtValue.Text = "" Then
                txtValue.Text = 0
                txtValue.Select()
                txtValue.Focus()
                txtValue.SelectAll()

            End If

            ' The text is compared numerically through VB conversion. Example: limits 10 and 100
            ' turn "150" into "100" and "5" into "10". A HighLimit of 0 means no upper clamp, so
            ' "150" is kept.
            If txtValue.Text >= HighLimit Then
                If HighLimit <> 0 Then
                    txtValue.Text = HighLimit
                    txtValue.Select(txtValue.Text.Length, 0)
                End If
            ElseIf txtValue.Text < LowLimit Then
                ' The caret is placed after the new text.
                txtValue.Text = LowLimit
                txtValue.Select(txtValue.Text.Length, 0)
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Toggles the menu check and showAllOp, reloads the operation list, and rebinds cbOperation to
    ''' the current step.
    ''' </summary>
    Private Sub AllOperationsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AllOperationsToolStripMenuItem.Click

        ' The checkmark and showAllOp are switched together, so they always match.
        If AllOperationsToolStripMenuItem.Checked Then
            AllOperationsToolStripMenuItem.Checked = False
            showAllOp = False
        Else
            AllOperationsToolStripMenuItem.Checked = True
            showAllOp = True
        End If

        'Datenbankverbidnung erstellen und Tabellen füllen
        Dim DbCmd As New DbCommand
        DbCmd.Open()

        'Tabelle für Operationen laden
        Dim dtOp As DataTable

        If showAllOp = False Then
            dtOp = DbCmd.SqlCommand("SELECT DISTINCT tblOperation.OpNo, [tblOperation].[OpNo] & ' | ' & [tblOperation].[Short] AS DisplayMember FROM tblOperation LEFT JOIN tblResourceOperation ON tblOperation.OpNo = tblResourceOperation.OpNo WHERE (((tblResourceOperation.ResourceID)>0)) OR (((tblOperation.Type)=5)) ORDER BY tblOperation.OpNo;")
        Else
            dtOp = DbCmd.SqlCommand("SELECT OpNo, OpNo & ' | ' & Short as DisplayMember FROM tblOperation ORDER BY OpNo")
        End If

        'Tabelle für Operationen laden
        cbOperation.DataBindings.Clear()
        ' Bindings are cleared before the new list is set so the step row is not written while the
        ' list changes.
        cbOperation.DataSource = dtOp
        cbOperation.ValueMember = "OpNo"
        cbOperation.DisplayMember = "DisplayMember"

        DbCmd.Close()

        ' After rebinding, the combo selects the current step's OpNo from the new list; with the
        ' filtered list an operation missing from it cannot be shown as selected.
        cbOperation.DataBindings.Clear()
        cbOperation.DataBindings.Add("SelectedValue", bsActWpSteps, "OpNo")
        cbOperation.DataBindings.Add("Text", bsActWpSteps, "Operation")

    End Sub

    ''' <summary>
    ''' Shows the part selection only for plan types 3 and 4.
    ''' </summary>
    Private Sub cbWpType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbWpType.SelectedIndexChanged

        Try
            ' Comparison failures, for example while the data source is being set, are caught and
            ' leave visibility unchanged.
            If cbWpType.SelectedValue = 3 Or cbWpType.SelectedValue = 4 Then
                cbPNo.Visible = True
                lPNo.Visible = True
            Else
                cbPNo.Visible = False
                lPNo.Visible = False
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected plan: loads it like a selection, enables editing with a proposed new
    ''' number, and sets OldWPNo to 0 so saving inserts a new plan and keeps the source. The save
    ''' loops write every row regardless of state, so all loaded steps and parameters are inserted
    ''' under the new number.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click

        'erstes Ausgewähltes Element bestimmen
        Dim SelString As String = Nothing

        ' SelString stays Nothing when no plan is selected, and nothing happens.
        Try
            SelString = lvWorkplan.SelectedItems(0).Index.ToString()
        Catch ex As Exception

        End Try

        If SelString IsNot Nothing Then

            'Datenbankverbindung herstellen
            Dim DbCmd As New DbCommand
            DbCmd.Open()

            'Tabelle für Operationen laden
            Dim dt As DataTable
            ' Same operation, resource and parameter-type lookups as in
            ' lvWorkplan_SelectedIndexChanged; the parts list is not reloaded and keeps its
            ' previous contents.
            If showAllOp = False Then
                dt = DbCmd.SqlCommand("SELECT DISTINCT tblOperation.OpNo, [tblOperation].[OpNo] & ' | ' & [tblOperation].[Short] AS DisplayMember FROM tblOperation LEFT JOIN tblResourceOperation ON tblOperation.OpNo = tblResourceOperation.OpNo WHERE (((tblResourceOperation.ResourceID)>0)) OR (((tblOperation.Type)=5)) ORDER BY tblOperation.OpNo;")
            Else
                dt = DbCmd.SqlCommand("SELECT OpNo, OpNo & ' | ' & Short as DisplayMember FROM tblOperation ORDER BY OpNo")
            End If

            'Tabelle für Operationen laden
            cbOperation.DataBindings.Clear()
            cbOperation.DataSource = dt
            cbOperation.ValueMember = "OpNo"
            cbOperation.DisplayMember = "DisplayMember"

            'Resourcen für den speziellen POpNo laden
            Dim dt2 As DataTable = DbCmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.[ResourceID] & ' | ' & [ResourceName] AS DisplayMember, tblResourceOperation.OpNo FROM tblResource INNER JOIN tblResourceOperation ON tblResource.ResourceID = tblResourceOperation.ResourceID;")

            'Tabelle für Resourcen laden
            bsResources.DataSource = dt2

            cbResource.DataBindings.Clear()
            cbResource.DataSource = bsResources

            cbResource.ValueMember = "ResourceID"
            cbResource.DisplayMember = "DisplayMember"

            'Tabelle für Parametertypen laden
            Dim dt3 As DataTable = DbCmd.SqlCommand("SELECT * FROM tblParameterTypes")

            cbType.DataBindings.Clear()
            cbType.DataSource = dt3
            cbType.ValueMember = "Type"
            cbType.DisplayMember = "Description"

            DbCmd.Close()

            'daten im Workplan-Bereich anzeigen
            loadWorkplanData(lvWorkplan.SelectedItems(0).Text)

            ' Edit mode with the number box unlocked so the copy's number can be changed.
            EnableEdit()
            txtWPNo.Enabled = True

            ' Set after EnableEdit, since EnableEdit runs its type lock with the OldWPNo value in
            ' force at that point.
            OldWPNo = 0

            ' Proposes highest existing number + 1, the same rule as bttAddWorkplan_Click.
            If dtWorkPlans.Rows.Count > 0 Then
                txtWPNo.Text = dtWorkPlans.Rows(dtWorkPlans.Rows.Count - 1).Item("WPNo") + 1
            Else
                txtWPNo.Text = 1
            End If

        End If

    End Sub

    ''' <summary>
    ''' Edits the current step's SqlWrite text in SqlEditEndQuery and stores whatever SqlString the
    ''' dialog returns.
    ''' </summary>
    Private Sub SqlWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttSqlWrite.Click

        Dim newSelection As New SqlEditEndQuery(bsActWpSteps(bsActWpSteps.Position)("SqlWrite").ToString)
        newSelection.ShowDialog()
        Dim SqlQuery As String = newSelection.SqlString
        ' The text stays only in the step row until bttSave_Click inserts it into tblStepDef with
        ' its single quotes doubled.
        bsActWpSteps(bsActWpSteps.Position)("SqlWrite") = SqlQuery

    End Sub
End Class
