''' <summary>
''' Builds a new customer order in a form and writes it out. On load, the form reads the customer
''' list from tblCustomer and fetches a part image list. Each added position comes from a
''' NewCustomerPos dialog and is fetched as tables through OrderManagement. Those rows are merged
''' into dsOrder, shown as a position tree and a bill of materials, and timed from the planned
''' start. Writing takes the current order number from dtConfigONo, advances it and saves it to
''' Config.xml, then resets the form. Window size and location are restored from dtWindowsPos on
''' load and stored back there on close.
''' </summary>
Public Class SetNewCustomerOrder

#Region "Deklarationen"

    ''' <summary>
    ''' Holds every position added so far; initData and DelAll replace it with an empty instance,
    ''' and the write buttons pass it to WriteOrders.
    ''' </summary>
    Private dsOrder As dsNewOrder
    Private myOrderManagement As New OrderManagement
    Private dtCustomer As DataTable
    ''' <summary>
    ''' Filled by calcStartTimes in each initData call and passed to getPossibleStarttime each time
    ''' a position is added.
    ''' </summary>
    Private PosStartTimes As DataTable
    ''' <summary>
    ''' OPos of the root node last right-clicked; set in tvOrder_MouseDown and read by the Delete
    ''' menu item.
    ''' </summary>
    Private TreeViewPos As Integer

#End Region

#Region "Form Load und Close"

    Private Sub SetNewCustomerOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The three action buttons stay disabled until addPosition adds a position.
        bttDelAll.Enabled = False
        bttCreateActiveOrder.Enabled = False
        bttCreateOrder.Enabled = False

        ' Looks up saved geometry by form name; with no matching row the designer size and
        ' location remain.
        Dim dr() As DataRow = dtWindowsPos.Select("Name='" & Me.Name & "'")
        If dr.Count > 0 Then
            Me.Height = CInt(dr(0)("Height"))
            Me.Width = CInt(dr(0)("Width"))
            Me.Location = New Point(CInt(dr(0)("X")), CInt(dr(0)("Y")))
        End If

        dtPlanedStart.CustomFormat = DateTimeFormat

        'Grunddaten holen
        txtONo.DataBindings.Clear()
        ' Never mode means the box only displays the next order number; edits are not written back
        ' to bsConfigONo.
        txtONo.DataBindings.Add("Text", bsConfigONo, "NextONo", False, DataSourceUpdateMode.Never)


        Dim myDBComm As New DbCommand

        myDBComm.Open()
        'Kundendaten holen
        dtCustomer = myDBComm.SqlCommand("SELECT tblCustomer.CNo, tblCustomer.FirstName, tblCustomer.LastName, tblCustomer.Address, tblCustomer.Phone, tblCustomer.[E-Mail], tblCustomer.Company, [CNo] & ' | ' & [Company] AS DisplayedName, [FirstName] & ' ' & [LastName] AS Name FROM tblCustomer;")
        myDBComm.Close()

        Dim bsCustomers As New BindingSource
        bsCustomers.DataSource = dtCustomer
        ' The combo box and the name text box share bsCustomers, so picking a customer moves the
        ' displayed name with it.
        cbCNo.DataSource = bsCustomers
        cbCNo.ValueMember = "CNo"
        cbCNo.DisplayMember = "DisplayedName"

        txtCustomerName.DataBindings.Clear()
        txtCustomerName.DataBindings.Add("Text", bsCustomers, "Name")


        ' InitOrderManagement runs before the image list is requested; tree nodes and list items
        ' pick their picture by PNo as image key.
        myOrderManagement.InitOrderManagement()
        Dim imgList As ImageList = myOrderManagement.GetPicturelistPNo()
        imgList.ImageSize = New Size(32, 32)
        tvOrder.ImageList = imgList
        Me.lvBillOfMaterials.SmallImageList = imgList

        Call initData()

    End Sub

    Private Sub initData()
        dsOrder = New dsNewOrder
        ' Start times are recalculated for every fresh order.
        PosStartTimes = myOrderManagement.calcStartTimes

        dtPlanedStart.Text = Now()
        tvOrder.Nodes.Clear()
        lvBillOfMaterials.Items.Clear()

        bttDelAll.Enabled = False
        bttCreateActiveOrder.Enabled = False
        bttCreateOrder.Enabled = False

    End Sub

#End Region

#Region "Kunde"

    Private Sub bttNewCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttNewCustomer.Click

        Dim myAddCustomer As New AddCustomer
        myAddCustomer.ShowDialog()
        ' Nothing is written unless the dialog reports Ok.
        If myAddCustomer.Ok Then

            ' In die Datenbank den Kunden schreiben
            Dim myDBComm As New DbCommand
            myDBComm.Open()
            ' Single quotes in text fields are doubled to keep them inside the SQL string
            ' literals; CNo is inserted unquoted as a number.
            myDBComm.SqlCommand("INSERT INTO tblCustomer ( CNo, FirstName, LastName, Address, Phone, [E-Mail], Company ) VALUES (" & myAddCustomer.CNo & ", '" & Replace(myAddCustomer.FirstName, "'", "''") & "', '" & Replace(myAddCustomer.LastName, "'", "''") & "', '" & Replace(myAddCustomer.Address, "'", "''") & "', '" & Replace(myAddCustomer.Phone, "'", "''") & "', '" & Replace(myAddCustomer.E_Mail, "'", "''") & "', '" & Replace(myAddCustomer.Company, "'", "''") & "' )")
            myDBComm.Close()

            'Kundenliste aktualisieren
            dtCustomer.Rows.Add(myAddCustomer.CNo, myAddCustomer.FirstName, myAddCustomer.LastName, myAddCustomer.Address, myAddCustomer.Phone, myAddCustomer.E_Mail, myAddCustomer.Company, myAddCustomer.CNo & " | " & myAddCustomer.Company, myAddCustomer.FirstName & " " & myAddCustomer.LastName)
            cbCNo.SelectedValue = myAddCustomer.CNo

        End If

    End Sub

#End Region

#Region "Position"

    Private Sub bttAddPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttAddPosition.Click

        addPosition(False)
        ' The bill is rebuilt from all StepParameter rows of dsOrder, not just the new position.
        getBillOfMaterials()

    End Sub

    Private Sub addPosition(ByVal DrawOnMousePos As Boolean)

        Dim dtPNo As DataTable = myOrderManagement.GetPNosForWPType()
        ' Continues only if at least one part has WPType 2; otherwise the user is told no customer
        ' orders exist.
        If dtPNo.Select("WPType = 2").Count > 0 Then

            Dim myNewCustomerPos As New NewCustomerPos(dtPNo)
            If DrawOnMousePos = True Then
                myNewCustomerPos.StartPosition = FormStartPosition.Manual
                Dim myPosition As Point = Cursor.Position
                ' Shifts the dialog 100 pixels up and left of the cursor so the cursor lands
                ' inside it.
                myPosition.X -= 100
                myPosition.Y -= 100
                myNewCustomerPos.Location = myPosition
            Else
                myNewCustomerPos.StartPosition = FormStartPosition.WindowsDefaultLocation
            End If

            myNewCustomerPos.ShowDialog()
            ' A position is added only when both the chosen part number and the quantity are
            ' positive.
            If (myNewCustomerPos.PNo > 0 And myNewCustomerPos.Quantity > 0) Then

                ' The new position number is one more than the current root node count, e.g. the
                ' third added position gets OPos 3.
                Dim OPos As Integer = tvOrder.Nodes.Count + 1

                Dim dsGetOrder As DataSet = myOrderManagement.GetTablesForPNo(myNewCustomerPos.PNo, 0, OPos, myNewCustomerPos.Quantity, myNewCustomerPos.ChangeableParameter, 0)

                'Baumstruktur aufbauen
                genTreeView(dsGetOrder, dtPNo)

                'neue Position hinzufügen
                For Each dr As DataRow In dsGetOrder.Tables("StepParameter").Rows
                    ' ImportRow copies each row into dsOrder's matching table, keeping earlier
                    ' positions.
                    dsOrder.Tables("StepParameter").ImportRow(dr)
                Next

                For Each dr As DataRow In dsGetOrder.Tables("Step").Rows
                    dsOrder.Tables("Step").ImportRow(dr)
                Next

                For Each dr As DataRow In dsGetOrder.Tables("OrderPos").Rows
                    dsOrder.Tables("OrderPos").ImportRow(dr)
                Next


                ' The planned start is moved to a possible start time derived from the current
                ' value and PosStartTimes before times are recalculated.
                dtPlanedStart.Text = myOrderManagement.getPossibleStarttime(dtPlanedStart.Text, dtPlanedStart.Text, PosStartTimes).ToString
                'Die Zeiten berechnen
                dsOrder = myOrderManagement.CalculateTimes(dsOrder, dtPlanedStart.Text)

                bttDelAll.Enabled = True
                bttCreateActiveOrder.Enabled = True
                bttCreateOrder.Enabled = True
            End If
        Else
            MsgBox("No customer orders are defined!")
        End If

    End Sub

    Private Sub getBillOfMaterials()

        Dim dtBOM As DataTable
        dtBOM = myOrderManagement.GetBillOfMaterialsForDS(dsOrder.Tables("StepParameter"))

        lvBillOfMaterials.Items.Clear()

        For Each dr As DataRow In dtBOM.Rows

            Dim lvItem As New ListViewItem
            lvItem.Text = CStr(dr("Description"))
            lvItem.SubItems.Add(dr("Quantity"))
            lvItem.ImageKey = dr("PNo").ToString
            lvBillOfMaterials.Items.Add(lvItem)

        Next

    End Sub

    Private Sub genTreeView(ByVal dsGetOrder As DataSet, ByVal dtPNos As DataTable)

        ' Root positions have MainOPos 0; each node's key is its OPos and its image is its PNo.
        For Each dr As DataRow In dsGetOrder.Tables("OrderPos").Select("MainOPos=0", "OPos ASC")

            Dim PNo() As DataRow = dtPNos.Select("PNo = " & dr("PNo"))
            ' PNo(0) expects the part to exist in dtPNos.
            Dim OPosDescription As String = "OPos: " & dr("OPos") & " | Part: " & PNo(0)("DisplayMember")
            Dim OPos As String = dr("OPos").ToString
            tvOrder.Nodes.Add(OPos, OPosDescription, dr("PNo").ToString, dr("PNo").ToString)

        Next

        For Each tNode As TreeNode In tvOrder.Nodes

            ' Sub-positions are those whose MainOPos equals the root node's key.
            For Each dr As DataRow In dsGetOrder.Tables("OrderPos").Select("MainOPos=" & tNode.Name.ToString, "OPos ASC")

                Dim PNo() As DataRow = dtPNos.Select("PNo = " & dr("PNo"))
                ' Shows the sub-position's local number, e.g. OPos 203 under MainOPos 2 is shown
                ' as "OPos: 3".
                Dim OPosDescription As String = "OPos: " & dr("OPos") - (dr("MainOPos") * 100) & " | Part: " & PNo(0)("DisplayMember")
                Dim OPos As String = dr("OPos").ToString
                tNode.Nodes.Add(OPos, OPosDescription, dr("PNo").ToString, dr("PNo").ToString)

            Next

        Next

    End Sub

#End Region

#Region "Order schreiben"

    Private Sub bttCreateActiveOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCreateActiveOrder.Click

        ' The current number is kept for this order before the config is advanced.
        Dim currConfigNo As Integer = CInt(dtConfigONo.Rows(0)("NextONo"))

        ' Advances by Step while the result stays below maxONo and the current value is at least
        ' minONo; otherwise wraps to minONo. E.g. max 100, Step 1: 98 becomes 99, but 99 wraps
        ' because 100 is not below 100.
        If dtConfigONo.Rows(0)("NextONo") + dtConfigONo.Rows(0)("Step") < dtConfigONo.Rows(0)("maxONo") And dtConfigONo.Rows(0)("NextONo") >= dtConfigONo.Rows(0)("minONo") Then
            dtConfigONo.Rows(0)("NextONo") = dtConfigONo.Rows(0)("NextONo") + dtConfigONo.Rows(0)("Step")
        Else
            dtConfigONo.Rows(0)("NextONo") = dtConfigONo.Rows(0)("minONo")
        End If

        Dim dsConfigONo As New DataSet
        dsConfigONo.Clear()
        ' The whole file is reread and only nextONo is changed, so other config sections are
        ' written back unchanged; the path is relative to the working directory.
        dsConfigONo.ReadXml("Configuration\Config.xml")
        dsConfigONo.Tables("ConfigONo").Rows(0)("nextONo") = dtConfigONo.Rows(0)("NextONo")
        dsConfigONo.WriteXml("Configuration\Config.xml")

        ' True marks this as the active variant; the planned start is given for both dates.
        myOrderManagement.WriteOrders(dsOrder, True, currConfigNo, CDate(dtPlanedStart.Text), CDate(dtPlanedStart.Text), cbCNo.SelectedValue)

        bDBChanges = True
        ' Resets the form for the next order.
        Call initData()

    End Sub

    ''' <summary>
    ''' Same steps as bttCreateActiveOrder_Click, but WriteOrders receives False.
    ''' </summary>
    Private Sub bttCreateOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCreateOrder.Click

        Dim currConfigNo As Integer = CInt(dtConfigONo.Rows(0)("NextONo"))

        If dtConfigONo.Rows(0)("NextONo") + dtConfigONo.Rows(0)("Step") < dtConfigONo.Rows(0)("maxONo") And dtConfigONo.Rows(0)("NextONo") >= dtConfigONo.Rows(0)("minONo") Then
            dtConfigONo.Rows(0)("NextONo") = dtConfigONo.Rows(0)("NextONo") + dtConfigONo.Rows(0)("Step")
        Else
            dtConfigONo.Rows(0)("NextONo") = dtConfigONo.Rows(0)("minONo")
        End If

        Dim dsConfigONo As New DataSet
        dsConfigONo.Clear()
        dsConfigONo.ReadXml("Configuration\Config.xml")
        dsConfigONo.Tables("ConfigONo").Rows(0)("nextONo") = dtConfigONo.Rows(0)("NextONo")
        dsConfigONo.WriteXml("Configuration\Config.xml")

        myOrderManagement.WriteOrders(dsOrder, False, currConfigNo, CDate(dtPlanedStart.Text), CDate(dtPlanedStart.Text), cbCNo.SelectedValue)

        bDBChanges = True
        Call initData()

    End Sub

#End Region

#Region "Position löschen"

    Private Sub bttDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDelAll.Click

        ' After DelAll the order is empty, so nothing can be written until a new position is
        ' added.
        DelAll()
        bttDelAll.Enabled = False
        bttCreateActiveOrder.Enabled = False
        bttCreateOrder.Enabled = False

    End Sub

    Private Sub DelAll()

        dsOrder = New dsNewOrder
        tvOrder.Nodes.Clear()
        lvBillOfMaterials.Items.Clear()

    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click

        ' Opened from the context menu, so the dialog is placed near the cursor.
        addPosition(True)
        getBillOfMaterials()

    End Sub

    Private Sub delPos(ByVal Position As Integer)

        ' delPositions takes an array, so the single position is wrapped in one.
        Dim arrPositions(0) As Integer
        arrPositions(0) = Position

        myOrderManagement.delPositions(dsOrder, arrPositions)

    End Sub

    Private Sub tvOrder_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvOrder.MouseDown

        ' GetNodeAt returns Nothing on empty space; the Catch then disables Delete.
        Dim treeNode As TreeNode = Me.tvOrder.GetNodeAt(e.X, e.Y)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Try
                tvOrder.SelectedNode = treeNode
                ' Only root positions can be deleted; their node name is the OPos.
                If tvOrder.SelectedNode.Parent Is Nothing Then
                    TreeViewPos = CInt(tvOrder.SelectedNode.Name.ToString)
                    DeleteToolStripMenuItem.Enabled = True
                Else
                    DeleteToolStripMenuItem.Enabled = False
                End If
            Catch ex As Exception
                DeleteToolStripMenuItem.Enabled = False
            End Try
        End If
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click

        delPos(TreeViewPos)

        ' The tree is rebuilt from the whole of dsOrder so it matches the remaining positions.
        tvOrder.Nodes.Clear()
        Dim dtPNo As DataTable = myOrderManagement.GetPNosForWPType()
        genTreeView(dsOrder, dtPNo)

        getBillOfMaterials()

        ' When the last position is removed, the order can no longer be written.
        If tvOrder.Nodes.Count = 0 Then
            bttDelAll.Enabled = False
            bttCreateActiveOrder.Enabled = False
            bttCreateOrder.Enabled = False
        End If

    End Sub

#End Region

#Region "Order planen"

    Private Sub dtPlanedStart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtPlanedStart.ValueChanged
        ' Recalculation is skipped while the order has no positions.
        If tvOrder.Nodes.Count > 0 Then
            'Die Zeiten neu berechnen
            myOrderManagement.CalculateTimes(dsOrder, dtPlanedStart.Text)
        End If
    End Sub

#End Region

#Region "Form save Window"

    Private Sub SetNewCustomerOrder_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Stores geometry for the next load; a new row follows the column order Name, Height,
        ' Width, X, Y.
        Dim dr() As DataRow = dtWindowsPos.Select("Name='" & Me.Name & "'")
        If dr.Count = 0 Then
            'In Tabelle wurde kein Eintrag für das Fenster gefunden
            dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            dr(0)("Height") = Me.Size.Height
            dr(0)("Width") = Me.Size.Width
            dr(0)("X") = Me.Location.X
            dr(0)("Y") = Me.Location.Y
        End If

    End Sub

#End Region

End Class
