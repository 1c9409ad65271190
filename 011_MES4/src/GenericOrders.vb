' Maintains the automatic order definitions in tblAutomaticOrder through a tree of order types and
' orders, plus a form of bound combo boxes. LoadData reads the orders and every lookup table into
' module-level DataTables, binds them and rebuilds the tree. Selecting a tree node fills the
' controls from the cached rows. Edit or Add unlocks the controls, and Save writes an INSERT or
' UPDATE built from the control values, then reloads everything and reselects the order. Dependent
' lists (buffers per resource, messages per class, parts or work plans per creation type) are
' rebuilt by filtering the cached tables whenever the parent selection changes.
Imports System
Imports System.IO.Ports
Imports System.Collections
Imports System.ComponentModel
Imports System.Data

Public Class GenericOrders
    ''' <summary>
    ''' Cached copy of every order row; it fills the tree and the form, and gives the highest ID for
    ''' the next insert.
    ''' </summary>
    Dim dtAutomaticOrders As DataTable
    Dim dtAutomaticOrdersTypes As DataTable
    Dim dtParts As DataTable
    Dim dtWorkplans As DataTable
    Dim dtResourceBuffers As DataTable
    Dim dtBuffers As DataTable
    Dim dtResource As DataTable
    Dim dtMessageType As DataTable
    Dim dtMessages As DataTable
    Dim dtBufParts As DataTable
    ''' <summary>
    ''' True only between enableDisplay and the next tree selection; while it is set, a type change
    ''' toggles the buffer and message group boxes.
    ''' </summary>
    Dim bEdit As Boolean = False
    ''' <summary>
    ''' ID of the order shown in the form; 0 (set by Add) makes Save insert, otherwise Save updates
    ''' this ID and Delete removes it.
    ''' </summary>
    Dim AutoOrderID As Integer

    ''' <summary>
    ''' Both handlers are called by hand after binding so that cbMNo and cbBuf get filtered lists
    ''' for the class and resource selected once binding is done.
    ''' </summary>
    Private Sub GenericOrders_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigUser()
        LoadData()
        cbMClass_SelectedIndexChanged(Me, New EventArgs())
        cbResBuf_SelectedIndexChanged(Me, New EventArgs())
        ' Edit stays off until an order node is selected, whatever ConfigUser enabled.
        bttEdit.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs at load and after every save and delete; it re-queries all tables, replaces the cached
    ''' DataTables, rebinds every list and rebuilds the tree from scratch.
    ''' </summary>
    Private Sub LoadData()
        Dim dbcmd As New DbCommand
        dbcmd.Open()

        ' Read Automatic Orders
        dtAutomaticOrders = dbcmd.SqlCommand("SELECT * FROM tblAutomaticOrder")
        ' Read existing Automatic Orders Types
        dtAutomaticOrdersTypes = dbcmd.SqlCommand("SELECT * FROM tblAutoOrderType ORDER BY ID")
        'Read Parts
        dtParts = dbcmd.SqlCommand("SELECT *, PNo & ' | ' & Description as DisplayMember  FROM tblParts")
        'Read Workplans
        dtWorkplans = dbcmd.SqlCommand("SELECT WPNo, Description, Type, Short, WPNo & ' | ' & Short as DisplayMember FROM tblWorkPlanDef")
        'Read ResourceBuffers
        dtResourceBuffers = dbcmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceID & ' | ' & tblResource.ResourceName AS DisplayValue, Count(tblBuffer.ResourceId) AS AnzahlvonResourceId FROM tblResource INNER JOIN tblBuffer ON tblResource.ResourceID = tblBuffer.ResourceId GROUP BY tblResource.ResourceID, tblResource.ResourceName;")
        'Read Buffers
        dtBuffers = dbcmd.SqlCommand("SELECT tblBuffer.BufNo, tblBuffer.BufNo & ' | ' & tblBuffer.Description AS DisplayMember, tblBuffer.ResourceId FROM tblBuffer GROUP BY tblBuffer.BufNo, tblBuffer.Description, tblBuffer.ResourceId;")
        ' Read Resource
        dtResource = dbcmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceID & ' | ' & tblResource.ResourceName AS DisplayMember FROM tblResource GROUP BY tblResource.ResourceID, tblResource.ResourceName;")
        ' Read MessageType
        dtMessageType = dbcmd.SqlCommand("SELECT tblMClassType.MClass,  tblMClassType.MClass & ' | ' & tblMClassType.Description AS DisplayMember FROM tblMClassType;")
        ' Read Messages
        dtMessages = dbcmd.SqlCommand("SELECT tblSqlQuery.MNo, tblSqlQuery.MClass, tblSqlQuery.MNo & ' | ' & tblSqlQuery.Short as DisplayMember FROM tblSqlQuery;")
        'Read BufParts
        dtBufParts = dbcmd.SqlCommand("SELECT *, PNo & ' | ' & Description as DisplayMember  FROM tblParts")

        dbcmd.Close()

        ' Placeholder rows are added only in memory, after the connection is closed. Resource 0
        ' lets ClearDisplay select "no resource", and work plan 0 with Type 0 passes the work plan
        ' filter and is chosen when an order has neither work plan nor part.
        dtResourceBuffers.Rows.Add(0, "0 | no resource", 0)
        dtWorkplans.Rows.Add(0, "no work plan", 0, "no work plan", "0 | nowork plan")

        ' Create Combobox for Types
        cbType.DataSource = dtAutomaticOrdersTypes
        cbType.DisplayMember = "Description"
        cbType.ValueMember = "ID"

        'Set Resource Buffer Combobox
        Dim bsDtResourceBuffers As New BindingSource
        bsDtResourceBuffers.DataSource = dtResourceBuffers
        ' Sorting by ResourceID moves the placeholder resource 0, appended last, to the top of the
        ' list.
        bsDtResourceBuffers.Sort = "ResourceID"
        cbResBuf.DataSource = bsDtResourceBuffers
        cbResBuf.DisplayMember = "DisplayValue"
        cbResBuf.ValueMember = "ResourceID"


        ' Set Resource Combobox
        Dim bsDtResource As New BindingSource
        bsDtResource.DataSource = dtResource
        bsDtResource.Sort = "ResourceID"
        cbSendResource.DataSource = bsDtResource
        cbSendResource.DisplayMember = "DisplayMember"
        cbSendResource.ValueMember = "ResourceID"

        'Set MessageType
        Dim bsDtMessageType As New BindingSource
        bsDtMessageType.DataSource = dtMessageType
        bsDtMessageType.Sort = "MClass"
        cbMClass.DataSource = bsDtMessageType
        cbMClass.DisplayMember = "DisplayMember"
        cbMClass.ValueMember = "MClass"

        'Set Buffer part combobox
        Try
            cbBufPart.DataSource = dtBufParts
            cbBufPart.DisplayMember = "DisplayMember"
            cbBufPart.ValueMember = "PNo"
        Catch ex As Exception

        End Try
      
        Dim sValue As String
        Dim sName As String


        ' Type nodes are keyed by type ID and order nodes by order ID, both as strings;
        ' AfterSelect and Save read these keys back from Name.
        Try
            tvAutoOrders.Nodes.Clear()

            ' Add Types to tree
            For Each workRow As DataRow In dtAutomaticOrdersTypes.Rows
                sValue = CStr(workRow("Description"))
                sName = CStr(workRow("ID"))
                ' Image index 1 marks type nodes, and order nodes below use index 3.
                tvAutoOrders.Nodes.Add(sName, sValue, 1, 1)
            Next

            ' Add Automatic Orders below the proper type
            For Each tvNode As TreeNode In tvAutoOrders.Nodes
                ' The filter is built from the type key, e.g. type 2 gives "AutoOrderType =2", and
                ' the orders are listed by ascending ID.
                For Each workRow As DataRow In dtAutomaticOrders.Select("AutoOrderType =" & tvNode.Name, "ID ASC")
                    sValue = workRow("Description")
                    sName = workRow("ID")
                    tvNode.Nodes.Add(sName, sValue, 3, 3)
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Kein_Zugriff and Lesen lock the Add, Delete and Edit buttons; Schreiben and Admin unlock
    ''' them. Any other value leaves the buttons as they are.
    ''' </summary>
    Private Sub ConfigUser()

        Select Case Main.ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttDelOrder.Enabled = False
                bttAddOrder.Enabled = False
                bttEdit.Enabled = False

            Case UserRights.Schreiben, UserRights.Admin
                bttDelOrder.Enabled = True
                bttAddOrder.Enabled = True
                bttEdit.Enabled = True
        End Select


    End Sub

    ''' <summary>
    ''' A node without a parent is a type. It only shows the type and clears and locks the fields. A
    ''' child node loads its order and enables Edit and Delete for rights of Schreiben or higher,
    ''' based on the enum order.
    ''' </summary>
    Private Sub tvAutoOrders_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAutoOrders.AfterSelect

        If tvAutoOrders.SelectedNode.Parent Is Nothing Then
            ' bEdit is reset before cbType changes, so cbType_SelectedIndexChanged does not unlock
            ' group boxes.
            bEdit = False
            cbType.SelectedValue = CInt(tvAutoOrders.SelectedNode.Name)
            ClearDisplay()
            disableDisplay()
            Exit Sub
        Else
            bEdit = False
            cbType.SelectedValue = CInt(tvAutoOrders.SelectedNode.Parent.Name)
            SelectAutoOrder(CInt(tvAutoOrders.SelectedNode.Name))
            disableDisplay()
            bttEdit.Enabled = Main.ActualUserRights >= UserRights.Schreiben
            bttDelOrder.Enabled = Main.ActualUserRights >= UserRights.Schreiben
        End If


    End Sub
   
    ''' <summary>
    ''' drRows(0) assumes the ID exists in the cached table, which holds because the node IDs come
    ''' from that same table.
    ''' </summary>
    Private Sub SelectAutoOrder(ByVal ID As Integer)
        AutoOrderID = ID
        ' Reads the data to work with for the chosen  Order 
        Dim drRows() As DataRow
        drRows = dtAutomaticOrders.Select("ID = " & ID)

        ' Hier werden die aktuell gewählten Eigenschaften angezeigt
        txtDescription.Text = drRows(0)("Description")
        ' A work plan takes precedence over a part. If both are 0, the placeholder work plan 0 is
        ' selected. Setting the text first rebinds cbPNoWPNo, so SelectedValue is
        ' matched against the right list.
        If drRows(0)("WPNo") > 0 Then
            cbCreateType.Text = "work plan"
            cbPNoWPNo.SelectedValue = drRows(0)("WPNo")
        ElseIf drRows(0)("PNo") > 0 Then
            cbCreateType.Text = "part"
            cbPNoWPNo.SelectedValue = drRows(0)("PNo")
        Else
            cbCreateType.Text = "work plan"
            cbPNoWPNo.SelectedValue = 0
        End If
        cbSendResource.SelectedValue = drRows(0)("ResourceIdSend")
        ' MClass is set before MNo, and ResourceId before BufNo, because each parent change
        ' rebinds the child list to a filtered source; the child value must be matched against the
        ' new list.
        cbMClass.SelectedValue = drRows(0)("MClass")
        cbMNo.SelectedValue = drRows(0)("MNo")
        cbResBuf.SelectedValue = drRows(0)("ResourceId")
        cbBuf.SelectedValue = drRows(0)("BufNo")
        txtLowLimit.Text = drRows(0)("LowLimit")
        txtHighLimit.Text = drRows(0)("HighLimit")
        chkActive.Checked = drRows(0)("Active")
        cbBufPart.SelectedValue = drRows(0)("PNoChk")
        cbDispo.Checked = drRows(0)("Dispo")

    End Sub

    ''' <summary>
    ''' Only the description, limits, resources, message class and Dispo are reset. Creation type,
    ''' part or work plan, buffer, message, Active and buffer part keep their last shown values, so
    ''' Add starts from them.
    ''' </summary>
    Public Sub ClearDisplay()

        txtDescription.Text = ""
        txtDescription.Text = ""
        txtHighLimit.Text = "0"
        txtLowLimit.Text = "0"
        cbResBuf.SelectedValue = 0
        cbSendResource.SelectedValue = 0
        cbMClass.SelectedValue = 0
        cbDispo.Checked = False

    End Sub

    ''' <summary>
    ''' Each change binds cbPNoWPNo to a new BindingSource over the cached table. The work plan
    ''' filter keeps Types 2 to 9 plus Type 0, so the placeholder sorts first and Types 1 and 10 are
    ''' hidden. The part filter keeps only Type 3. Any other text leaves the binding as it was.
    ''' </summary>
    Private Sub cbCreateType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCreateType.SelectedIndexChanged
        If cbCreateType.Text = "work plan" Then
            lchoose.Text = cbCreateType.Text & ":"
            Dim bsWorkplans As New BindingSource
            bsWorkplans.DataSource = dtWorkplans
            bsWorkplans.Filter = "(Type > 1 AND Type < 10) Or Type = 0 "
            bsWorkplans.Sort = "Type"
            cbPNoWPNo.DataSource = bsWorkplans
            cbPNoWPNo.DisplayMember = "DisplayMember"
            cbPNoWPNo.ValueMember = "WPNo"
        ElseIf cbCreateType.Text = "part" Then
            lchoose.Text = cbCreateType.Text & ":"
            Dim bsParts As New BindingSource
            bsParts.DataSource = dtParts
            bsParts.Filter = "Type = 3"
            cbPNoWPNo.DataSource = bsParts
            cbPNoWPNo.DisplayMember = "DisplayMember"
            cbPNoWPNo.ValueMember = "PNo"
        End If
    End Sub


    Private Sub bttEdit_Click(sender As Object, e As EventArgs) Handles bttEdit.Click
        enableDisplay()
    End Sub

    ''' <summary>
    ''' Sets bEdit, then picks the group boxes from the order type: 1 enables buffer only, 2 enables
    ''' buffer and message, and 10 enables message only. Other types leave both boxes as they were.
    ''' </summary>
    Private Sub enableDisplay()           

        cbCreateType.Enabled = True
        cbPNoWPNo.Enabled = True
        txtDescription.Enabled = True
        cbType.Enabled = True
        chkActive.Enabled = True
        cbDispo.Enabled = True
        bEdit = True

        Select Case cbType.SelectedValue.ToString
            Case 1 'buffer order type
                gpBuffer.Enabled = True
                gpMessage.Enabled = False
            Case 2 'buffer and resource order type
                gpBuffer.Enabled = True
                gpMessage.Enabled = True
            Case 10 'only message order type
                gpBuffer.Enabled = False
                gpMessage.Enabled = True
        End Select

        bttSave.Enabled = True

    End Sub

    ''' <summary>
    ''' Locks every input plus the Save, Edit and Delete buttons; AfterSelect re-enables Edit and
    ''' Delete afterwards for order nodes.
    ''' </summary>
    Private Sub disableDisplay()

        cbCreateType.Enabled = False
        cbPNoWPNo.Enabled = False
        txtDescription.Enabled = False
        cbType.Enabled = False
        gpMessage.Enabled = False
        gpBuffer.Enabled = False
        bttEdit.Enabled = False
        bttSave.Enabled = False
        bttDelOrder.Enabled = False
        chkActive.Enabled = False
        cbDispo.Enabled = False

    End Sub

    ''' <summary>
    ''' Uses the same type-to-group-box mapping as enableDisplay, but only in edit mode, so
    ''' selections made while browsing do not unlock anything.
    ''' </summary>
    Private Sub cbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbType.SelectedIndexChanged
        If bEdit Then
            Select Case cbType.SelectedValue.ToString
                Case 1 'buffer order type
                    gpBuffer.Enabled = True
                    gpMessage.Enabled = False
                Case 2 'buffer and resource order type
                    gpBuffer.Enabled = True
                    gpMessage.Enabled = True
                Case 10 'only message order type
                    gpBuffer.Enabled = False
                    gpMessage.Enabled = True
            End Select
        End If

    End Sub
    ''' <summary>
    ''' AutoOrderID 0 marks the next Save as an insert, even though a tree node may still be
    ''' selected.
    ''' </summary>
    Private Sub bttAddOrder_Click(sender As Object, e As EventArgs) Handles bttAddOrder.Click
        ClearDisplay()
        enableDisplay()
        AutoOrderID = 0
    End Sub
    ''' <summary>
    ''' A selected resource 5 gives the filter "ResourceId = 5", so cbBuf lists only that resource's
    ''' buffers. SelectedValue is checked because it can be Nothing while the list is being bound.
    ''' </summary>
    Private Sub cbResBuf_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbResBuf.SelectedIndexChanged
        Try
            If Not cbResBuf.SelectedValue Is Nothing Then
                Dim bsBuffers As New BindingSource
                bsBuffers.DataSource = dtBuffers
                bsBuffers.Filter = "ResourceId = " & cbResBuf.SelectedValue.ToString
                cbBuf.DataSource = bsBuffers
                cbBuf.DisplayMember = "DisplayMember"
                cbBuf.ValueMember = "BufNo"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same scheme for messages: class 3 gives "MClass = 3", so cbMNo lists only messages of that
    ''' class.
    ''' </summary>
    Private Sub cbMClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMClass.SelectedIndexChanged
        Try
            If Not cbMClass.SelectedValue Is Nothing Then
                Dim bsMessages As New BindingSource
                bsMessages.DataSource = dtMessages
                bsMessages.Filter = "MClass = " & cbMClass.SelectedValue.ToString
                cbMNo.DataSource = bsMessages
                cbMNo.DisplayMember = "DisplayMember"
                cbMNo.ValueMember = "MNo"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every value is read from the controls through implicit conversion, so the limit boxes must
    ''' hold whole numbers and each bound combo box needs a selection.
    ''' </summary>
    Private Sub bttSave_Click(sender As Object, e As EventArgs) Handles bttSave.Click

        Dim ResourceID As Integer
        ResourceID = cbResBuf.SelectedValue

        Dim PNo As Integer
        PNo = 0
        Dim WPNo As Integer
        WPNo = 0
        ' Only one of WPNo and PNo gets a value and the other stays 0, which matches the
        ' precedence SelectAutoOrder uses when reading a record.
        If cbCreateType.Text = "work plan" Then
            WPNo = cbPNoWPNo.SelectedValue
        ElseIf cbCreateType.Text = "part" Then
            PNo = cbPNoWPNo.SelectedValue
        End If

        Dim LowLimit As Integer
        LowLimit = txtLowLimit.Text
        Dim HighLimit As Integer
        HighLimit = txtHighLimit.Text
        Dim MClass As Integer
        MClass = cbMClass.SelectedValue
        Dim MNo As Integer
        MNo = cbMNo.SelectedValue
        Dim BufNo As Integer
        BufNo = cbBuf.SelectedValue
        Dim Active As Boolean
        Active = chkActive.Checked
        Dim Description As String
        Description = txtDescription.Text
        ' NoONo is written as False on every insert and update.
        Dim NONO As Boolean
        NONO = False
        Dim AutoOrderType As Integer
        AutoOrderType = cbType.SelectedValue
        Dim ID As Integer
        ID = AutoOrderID
        Dim ResourceIdSend As Integer
        ResourceIdSend = cbSendResource.SelectedValue
        Dim BufPart As Integer
        BufPart = cbBufPart.SelectedValue
        Dim bDispo As Boolean
        bDispo = cbDispo.Checked

        ' Quotes in the description are doubled for the SQL text literal
        Dim sqlDescription As String
        sqlDescription = Replace(Description, "'", "''")


        ' The new ID is the highest cached ID plus one: cached IDs 1, 4 and 7 give 8, and no rows
        ' gives 1. This relies on dtAutomaticOrders being current from the last LoadData.
        If AutoOrderID = 0 Then 'insert new record
            ' Returns the highest available ID in dtAutomaticOrders 
            Dim dRows() As DataRow
            dRows = dtAutomaticOrders.Select("ID > 0", "ID DESC")

            If dRows.Count > 0 Then
                ID = dRows(0)("ID") + 1
            Else
                ID = 1
            End If

            Dim dbcmd As New DbCommand
            dbcmd.Open()

            ' The Booleans Active, NONO and bDispo go into the statement as the text True or
            ' False; only the description is quoted.
            dbcmd.SqlCommand("INSERT INTO tblAutomaticOrder(ResourceID, PNo, LowLimit, HighLimit, MCLass, MNo, WPNo, BufNo, Active, Description, NoONo, AutoOrderType, ID, ResourceIdSend, PNoChk, Dispo) " _
                                           & "VALUES(" & ResourceID & ", " & PNo & ", " & LowLimit & ", " & HighLimit & ", " & MClass & ", " & MNo _
                                           & ", " & WPNo & ", " & BufNo & ", " & Active & ", " & "'" & sqlDescription & "', " & NONO & ", " & AutoOrderType & ", " _
                                           & ID & ", " & ResourceIdSend & ", " & BufPart & ", " & bDispo & ")")

            dbcmd.Close()


        Else 'update record
            Dim dbcmd As New DbCommand
            dbcmd.Open()

            ' ID is set to AutoOrderID itself, so the key of the updated row does not change.
            dbcmd.SqlCommand("UPDATE tblAutomaticOrder SET ResourceID = " & ResourceID & ", PNo =" & PNo & ", LowLimit = " & LowLimit & ", HighLimit = " & HighLimit & ", MClass =" & MClass & ", MNo = " & MNo _
                             & ", WPNo = " & WPNo & ", BufNo=" & BufNo & ", Active=" & Active & ", Description ='" & sqlDescription & "' , NoONo = " & NONO & ", AutoOrderType = " & AutoOrderType & ", ID = " & ID & ", ResourceIdSend = " & ResourceIdSend & ", PNoChk=" & BufPart & ", Dispo = " & bDispo & "  WHERE ID = " & AutoOrderID)
           
            dbcmd.Close()

        End If

        ' Refresh the TreeView with the new data
        LoadData()
        'Select the edited or new part after refresh the Treeview

        For Each tvNode As TreeNode In tvAutoOrders.Nodes
            ' Node names are compared with the integer type and ID. Setting SelectedNode fires
            ' AfterSelect, which reloads the saved order into the form and locks it again.
            If tvNode.Name = AutoOrderType Then
                tvNode.Expand()
                For Each orderNode As TreeNode In tvNode.Nodes
                    If orderNode.Name = ID Then
                        tvAutoOrders.SelectedNode = orderNode
                    End If
                Next
            End If
        Next
        
        ' Both calls follow every save, whether insert or update; Delete does not make them.
        Main.TcpMessageHandling.InitFifoDB()
        Main.func.InitTablesForOrders()
    End Sub

    ''' <summary>
    ''' Only OK deletes. The reload then selects the first type node, whose AfterSelect clears and
    ''' locks the form; Select gives the tree the focus.
    ''' </summary>
    Private Sub bttDelOrder_Click(sender As Object, e As EventArgs) Handles bttDelOrder.Click

        Dim res As System.Windows.Forms.DialogResult

        res = MessageBox.Show("Are you sure you want to delete the generic order?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

        If Not res = Windows.Forms.DialogResult.Cancel Then

            If res = Windows.Forms.DialogResult.OK Then

                Dim dbcmd As New DbCommand
                dbcmd.Open()
                dbcmd.SqlCommand("DELETE * FROM tblAutomaticOrder WHERE ID=" & AutoOrderID)
                dbcmd.Close()

                LoadData()

                If tvAutoOrders.Nodes.Count > 0 Then
                    tvAutoOrders.SelectedNode = tvAutoOrders.Nodes(0)
                    tvAutoOrders.Select()
                End If

            End If

        End If


    End Sub

    
End Class
