<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetNewOrder
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetNewOrder))
        Me.bttCreateOrder = New System.Windows.Forms.Button()
        Me.tvOrder = New System.Windows.Forms.TreeView()
        Me.bttAddPosition = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtCustomerName = New System.Windows.Forms.TextBox()
        Me.bttNewCustomer = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbCNo = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.bttDelPos = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dtDelivery = New System.Windows.Forms.DateTimePicker()
        Me.txtONo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtPlanedStart = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtParameterDesc = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbValue = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.dgvParameter = New System.Windows.Forms.DataGridView()
        Me.bttQuantity = New System.Windows.Forms.Button()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPos = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbPart = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtPlanedStartPos = New System.Windows.Forms.DateTimePicker()
        Me.bttCreateActiveOrder = New System.Windows.Forms.Button()
        Me.ttBttNewCustomer = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout
        Me.GroupBox4.SuspendLayout
        Me.GroupBox2.SuspendLayout
        CType(Me.pbPart,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GroupBox3.SuspendLayout
        CType(Me.dgvParameter,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'bttCreateOrder
        '
        Me.bttCreateOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.bttCreateOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttCreateOrder.Image = My.Resources.Resources.Clock
        Me.bttCreateOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttCreateOrder.Location = New System.Drawing.Point(12, 527)
        Me.bttCreateOrder.Name = "bttCreateOrder"
        Me.bttCreateOrder.Size = New System.Drawing.Size(95, 23)
        Me.bttCreateOrder.TabIndex = 43
        Me.bttCreateOrder.Text = "Plan Order"
        Me.bttCreateOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttCreateOrder.UseVisualStyleBackColor = true
        '
        'tvOrder
        '
        Me.tvOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.tvOrder.FullRowSelect = true
        Me.tvOrder.HideSelection = false
        Me.tvOrder.Location = New System.Drawing.Point(6, 182)
        Me.tvOrder.Name = "tvOrder"
        Me.tvOrder.Size = New System.Drawing.Size(286, 289)
        Me.tvOrder.TabIndex = 44
        '
        'bttAddPosition
        '
        Me.bttAddPosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.bttAddPosition.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddPosition.Image = My.Resources.Resources.Add_16x16
        Me.bttAddPosition.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddPosition.Location = New System.Drawing.Point(3, 477)
        Me.bttAddPosition.Name = "bttAddPosition"
        Me.bttAddPosition.Size = New System.Drawing.Size(92, 23)
        Me.bttAddPosition.TabIndex = 45
        Me.bttAddPosition.Text = "Add Position"
        Me.bttAddPosition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddPosition.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left)),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.bttDelPos)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.dtDelivery)
        Me.GroupBox1.Controls.Add(Me.txtONo)
        Me.GroupBox1.Controls.Add(Me.bttAddPosition)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.tvOrder)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dtPlanedStart)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(298, 506)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Order"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtCustomerName)
        Me.GroupBox4.Controls.Add(Me.bttNewCustomer)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.cbCNo)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 95)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(285, 81)
        Me.GroupBox4.TabIndex = 71
        Me.GroupBox4.TabStop = false
        Me.GroupBox4.Text = "Customer"
        '
        'txtCustomerName
        '
        Me.txtCustomerName.Enabled = false
        Me.txtCustomerName.Location = New System.Drawing.Point(73, 46)
        Me.txtCustomerName.Name = "txtCustomerName"
        Me.txtCustomerName.Size = New System.Drawing.Size(156, 20)
        Me.txtCustomerName.TabIndex = 72
        '
        'bttNewCustomer
        '
        Me.bttNewCustomer.Image = My.Resources.Resources.New_16x16
        Me.bttNewCustomer.Location = New System.Drawing.Point(235, 18)
        Me.bttNewCustomer.Name = "bttNewCustomer"
        Me.bttNewCustomer.Size = New System.Drawing.Size(29, 23)
        Me.bttNewCustomer.TabIndex = 70
        Me.ttBttNewCustomer.SetToolTip(Me.bttNewCustomer, "add a new customer")
        Me.bttNewCustomer.UseVisualStyleBackColor = true
        '
        'Label11
        '
        Me.Label11.AutoSize = true
        Me.Label11.Location = New System.Drawing.Point(13, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Name:"
        '
        'cbCNo
        '
        Me.cbCNo.DisplayMember = "Company"
        Me.cbCNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCNo.FormattingEnabled = true
        Me.cbCNo.Location = New System.Drawing.Point(73, 19)
        Me.cbCNo.Name = "cbCNo"
        Me.cbCNo.Size = New System.Drawing.Size(156, 21)
        Me.cbCNo.TabIndex = 20
        Me.cbCNo.ValueMember = "CNo"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(13, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Customer:"
        '
        'bttDelPos
        '
        Me.bttDelPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.bttDelPos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelPos.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelPos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelPos.Location = New System.Drawing.Point(101, 477)
        Me.bttDelPos.Name = "bttDelPos"
        Me.bttDelPos.Size = New System.Drawing.Size(102, 23)
        Me.bttDelPos.TabIndex = 48
        Me.bttDelPos.Text = "Delete Position"
        Me.bttDelPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelPos.UseVisualStyleBackColor = true
        '
        'Label10
        '
        Me.Label10.AutoSize = true
        Me.Label10.Location = New System.Drawing.Point(7, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(121, 13)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "Delivery Date and Time:"
        '
        'dtDelivery
        '
        Me.dtDelivery.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtDelivery.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDelivery.Location = New System.Drawing.Point(134, 69)
        Me.dtDelivery.Name = "dtDelivery"
        Me.dtDelivery.ShowUpDown = true
        Me.dtDelivery.Size = New System.Drawing.Size(159, 20)
        Me.dtDelivery.TabIndex = 46
        Me.dtDelivery.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'txtONo
        '
        Me.txtONo.Enabled = false
        Me.txtONo.Location = New System.Drawing.Point(79, 18)
        Me.txtONo.Name = "txtONo"
        Me.txtONo.Size = New System.Drawing.Size(62, 20)
        Me.txtONo.TabIndex = 33
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(6, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Order (ONo):"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(6, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Start Date and Time:"
        '
        'dtPlanedStart
        '
        Me.dtPlanedStart.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtPlanedStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPlanedStart.Location = New System.Drawing.Point(134, 44)
        Me.dtPlanedStart.Name = "dtPlanedStart"
        Me.dtPlanedStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dtPlanedStart.ShowUpDown = true
        Me.dtPlanedStart.Size = New System.Drawing.Size(159, 20)
        Me.dtPlanedStart.TabIndex = 8
        Me.dtPlanedStart.Value = New Date(2013, 1, 1, 0, 0, 0, 0)
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.pbPart)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.bttQuantity)
        Me.GroupBox2.Controls.Add(Me.txtQuantity)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtPos)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.cbPart)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.dtPlanedStartPos)
        Me.GroupBox2.Location = New System.Drawing.Point(316, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(501, 506)
        Me.GroupBox2.TabIndex = 47
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "Position"
        '
        'pbPart
        '
        Me.pbPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.pbPart.Location = New System.Drawing.Point(355, 18)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(140, 105)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 69
        Me.pbPart.TabStop = false
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.txtParameterDesc)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.cbValue)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtValue)
        Me.GroupBox3.Controls.Add(Me.dgvParameter)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 124)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(485, 371)
        Me.GroupBox3.TabIndex = 68
        Me.GroupBox3.TabStop = false
        Me.GroupBox3.Text = "Parameter"
        '
        'txtParameterDesc
        '
        Me.txtParameterDesc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.txtParameterDesc.Enabled = false
        Me.txtParameterDesc.Location = New System.Drawing.Point(74, 345)
        Me.txtParameterDesc.Name = "txtParameterDesc"
        Me.txtParameterDesc.Size = New System.Drawing.Size(187, 20)
        Me.txtParameterDesc.TabIndex = 47
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = true
        Me.Label8.Location = New System.Drawing.Point(5, 348)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Description:"
        '
        'cbValue
        '
        Me.cbValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.cbValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbValue.FormattingEnabled = true
        Me.cbValue.Location = New System.Drawing.Point(310, 345)
        Me.cbValue.Name = "cbValue"
        Me.cbValue.Size = New System.Drawing.Size(169, 21)
        Me.cbValue.TabIndex = 42
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = true
        Me.Label9.Location = New System.Drawing.Point(267, 347)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Value:"
        '
        'txtValue
        '
        Me.txtValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.txtValue.Location = New System.Drawing.Point(310, 345)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(150, 20)
        Me.txtValue.TabIndex = 1
        '
        'dgvParameter
        '
        Me.dgvParameter.AllowUserToAddRows = false
        Me.dgvParameter.AllowUserToDeleteRows = false
        Me.dgvParameter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.dgvParameter.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvParameter.BackgroundColor = System.Drawing.Color.White
        Me.dgvParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameter.GridColor = System.Drawing.Color.LightGray
        Me.dgvParameter.Location = New System.Drawing.Point(6, 19)
        Me.dgvParameter.MultiSelect = false
        Me.dgvParameter.Name = "dgvParameter"
        Me.dgvParameter.ReadOnly = true
        Me.dgvParameter.RowHeadersVisible = false
        Me.dgvParameter.RowTemplate.Height = 44
        Me.dgvParameter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvParameter.Size = New System.Drawing.Size(473, 320)
        Me.dgvParameter.TabIndex = 69
        '
        'bttQuantity
        '
        Me.bttQuantity.Location = New System.Drawing.Point(84, 100)
        Me.bttQuantity.Name = "bttQuantity"
        Me.bttQuantity.Size = New System.Drawing.Size(58, 23)
        Me.bttQuantity.TabIndex = 67
        Me.bttQuantity.Text = "Create"
        Me.bttQuantity.UseVisualStyleBackColor = true
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(60, 102)
        Me.txtQuantity.MaxLength = 2
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(18, 20)
        Me.txtQuantity.TabIndex = 49
        Me.txtQuantity.Text = "1"
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(11, 105)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "Quantity:"
        '
        'txtPos
        '
        Me.txtPos.Enabled = false
        Me.txtPos.Location = New System.Drawing.Point(60, 18)
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(45, 20)
        Me.txtPos.TabIndex = 47
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(13, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Position:"
        '
        'cbPart
        '
        Me.cbPart.DisplayMember = "Company"
        Me.cbPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPart.FormattingEnabled = true
        Me.cbPart.Location = New System.Drawing.Point(60, 72)
        Me.cbPart.Name = "cbPart"
        Me.cbPart.Size = New System.Drawing.Size(154, 21)
        Me.cbPart.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(31, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Part:"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(28, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Start:"
        '
        'dtPlanedStartPos
        '
        Me.dtPlanedStartPos.CustomFormat = "dd.MM.yyyy HH:mm:ss "
        Me.dtPlanedStartPos.Enabled = false
        Me.dtPlanedStartPos.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPlanedStartPos.Location = New System.Drawing.Point(60, 46)
        Me.dtPlanedStartPos.Name = "dtPlanedStartPos"
        Me.dtPlanedStartPos.ShowUpDown = true
        Me.dtPlanedStartPos.Size = New System.Drawing.Size(154, 20)
        Me.dtPlanedStartPos.TabIndex = 8
        Me.dtPlanedStartPos.Value = New Date(2013, 8, 21, 0, 0, 0, 0)
        '
        'bttCreateActiveOrder
        '
        Me.bttCreateActiveOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.bttCreateActiveOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttCreateActiveOrder.Image = My.Resources.Resources.Start_24x24
        Me.bttCreateActiveOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttCreateActiveOrder.Location = New System.Drawing.Point(113, 527)
        Me.bttCreateActiveOrder.Name = "bttCreateActiveOrder"
        Me.bttCreateActiveOrder.Size = New System.Drawing.Size(95, 23)
        Me.bttCreateActiveOrder.TabIndex = 48
        Me.bttCreateActiveOrder.Text = "Start Order"
        Me.bttCreateActiveOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttCreateActiveOrder.UseVisualStyleBackColor = true
        '
        'SetNewOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 562)
        Me.Controls.Add(Me.bttCreateActiveOrder)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bttCreateOrder)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(839, 600)
        Me.Name = "SetNewOrder"
        Me.Text = "New Order"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.GroupBox4.ResumeLayout(false)
        Me.GroupBox4.PerformLayout
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        CType(Me.pbPart,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox3.ResumeLayout(false)
        Me.GroupBox3.PerformLayout
        CType(Me.dgvParameter,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents bttCreateOrder As System.Windows.Forms.Button
    Friend WithEvents tvOrder As System.Windows.Forms.TreeView
    Friend WithEvents bttAddPosition As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtONo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbCNo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtPlanedStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtPlanedStartPos As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents bttQuantity As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtParameterDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbValue As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents dgvParameter As System.Windows.Forms.DataGridView
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents dtDelivery As System.Windows.Forms.DateTimePicker
    Friend WithEvents bttDelPos As System.Windows.Forms.Button
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents bttCreateActiveOrder As System.Windows.Forms.Button
    Friend WithEvents bttNewCustomer As Button
    Friend WithEvents ttBttNewCustomer As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents txtCustomerName As TextBox
    Friend WithEvents Label11 As Label
End Class
