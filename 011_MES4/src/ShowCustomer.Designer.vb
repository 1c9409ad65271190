<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowCustomer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim CNoLabel As System.Windows.Forms.Label
        Dim FirstNameLabel As System.Windows.Forms.Label
        Dim LastNameLabel As System.Windows.Forms.Label
        Dim AddressLabel As System.Windows.Forms.Label
        Dim PhoneLabel As System.Windows.Forms.Label
        Dim E_MailLabel As System.Windows.Forms.Label
        Dim CompanyLabel As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowCustomer))
        Me.bttDeleteCustomer = New System.Windows.Forms.Button
        Me.bttNewCustomer = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.bttCancel = New System.Windows.Forms.Button
        Me.bttOk = New System.Windows.Forms.Button
        Me.CNoTextBox = New System.Windows.Forms.TextBox
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox
        Me.LastNameTextBox = New System.Windows.Forms.TextBox
        Me.AddressTextBox = New System.Windows.Forms.TextBox
        Me.PhoneTextBox = New System.Windows.Forms.TextBox
        Me.E_MailTextBox = New System.Windows.Forms.TextBox
        Me.CompanyTextBox = New System.Windows.Forms.TextBox
        Me.lvCustomer = New System.Windows.Forms.ListView
        Me.CustomerCNo = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.CustomerCompany = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.CustomerName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        CNoLabel = New System.Windows.Forms.Label
        FirstNameLabel = New System.Windows.Forms.Label
        LastNameLabel = New System.Windows.Forms.Label
        AddressLabel = New System.Windows.Forms.Label
        PhoneLabel = New System.Windows.Forms.Label
        E_MailLabel = New System.Windows.Forms.Label
        CompanyLabel = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CNoLabel
        '
        CNoLabel.AutoSize = True
        CNoLabel.Location = New System.Drawing.Point(6, 25)
        CNoLabel.Name = "CNoLabel"
        CNoLabel.Size = New System.Drawing.Size(127, 13)
        CNoLabel.TabIndex = 0
        CNoLabel.Text = " Customer Number (CNo):"
        '
        'FirstNameLabel
        '
        FirstNameLabel.AutoSize = True
        FirstNameLabel.Location = New System.Drawing.Point(73, 51)
        FirstNameLabel.Name = "FirstNameLabel"
        FirstNameLabel.Size = New System.Drawing.Size(60, 13)
        FirstNameLabel.TabIndex = 2
        FirstNameLabel.Text = "First Name:"
        '
        'LastNameLabel
        '
        LastNameLabel.AutoSize = True
        LastNameLabel.Location = New System.Drawing.Point(73, 77)
        LastNameLabel.Name = "LastNameLabel"
        LastNameLabel.Size = New System.Drawing.Size(61, 13)
        LastNameLabel.TabIndex = 4
        LastNameLabel.Text = "Last Name:"
        '
        'AddressLabel
        '
        AddressLabel.AutoSize = True
        AddressLabel.Location = New System.Drawing.Point(85, 103)
        AddressLabel.Name = "AddressLabel"
        AddressLabel.Size = New System.Drawing.Size(48, 13)
        AddressLabel.TabIndex = 6
        AddressLabel.Text = "Address:"
        '
        'PhoneLabel
        '
        PhoneLabel.AutoSize = True
        PhoneLabel.Location = New System.Drawing.Point(92, 129)
        PhoneLabel.Name = "PhoneLabel"
        PhoneLabel.Size = New System.Drawing.Size(41, 13)
        PhoneLabel.TabIndex = 8
        PhoneLabel.Text = "Phone:"
        '
        'E_MailLabel
        '
        E_MailLabel.AutoSize = True
        E_MailLabel.Location = New System.Drawing.Point(94, 155)
        E_MailLabel.Name = "E_MailLabel"
        E_MailLabel.Size = New System.Drawing.Size(39, 13)
        E_MailLabel.TabIndex = 10
        E_MailLabel.Text = "E-Mail:"
        '
        'CompanyLabel
        '
        CompanyLabel.AutoSize = True
        CompanyLabel.Location = New System.Drawing.Point(79, 181)
        CompanyLabel.Name = "CompanyLabel"
        CompanyLabel.Size = New System.Drawing.Size(54, 13)
        CompanyLabel.TabIndex = 12
        CompanyLabel.Text = "Company:"
        '
        'bttDeleteCustomer
        '
        Me.bttDeleteCustomer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDeleteCustomer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDeleteCustomer.Image = My.Resources.Resources.Delete_16x16
        Me.bttDeleteCustomer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDeleteCustomer.Location = New System.Drawing.Point(114, 389)
        Me.bttDeleteCustomer.Name = "bttDeleteCustomer"
        Me.bttDeleteCustomer.Size = New System.Drawing.Size(112, 23)
        Me.bttDeleteCustomer.TabIndex = 33
        Me.bttDeleteCustomer.Text = "Delete Customer"
        Me.bttDeleteCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDeleteCustomer.UseVisualStyleBackColor = True
        '
        'bttNewCustomer
        '
        Me.bttNewCustomer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttNewCustomer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttNewCustomer.Image = My.Resources.Resources.Add_16x16
        Me.bttNewCustomer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttNewCustomer.Location = New System.Drawing.Point(9, 389)
        Me.bttNewCustomer.Name = "bttNewCustomer"
        Me.bttNewCustomer.Size = New System.Drawing.Size(99, 23)
        Me.bttNewCustomer.TabIndex = 32
        Me.bttNewCustomer.Text = "Add Customer"
        Me.bttNewCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttNewCustomer.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.bttCancel)
        Me.GroupBox1.Controls.Add(Me.bttOk)
        Me.GroupBox1.Controls.Add(CNoLabel)
        Me.GroupBox1.Controls.Add(Me.CNoTextBox)
        Me.GroupBox1.Controls.Add(FirstNameLabel)
        Me.GroupBox1.Controls.Add(Me.FirstNameTextBox)
        Me.GroupBox1.Controls.Add(LastNameLabel)
        Me.GroupBox1.Controls.Add(Me.LastNameTextBox)
        Me.GroupBox1.Controls.Add(AddressLabel)
        Me.GroupBox1.Controls.Add(Me.AddressTextBox)
        Me.GroupBox1.Controls.Add(PhoneLabel)
        Me.GroupBox1.Controls.Add(Me.PhoneTextBox)
        Me.GroupBox1.Controls.Add(E_MailLabel)
        Me.GroupBox1.Controls.Add(Me.E_MailTextBox)
        Me.GroupBox1.Controls.Add(CompanyLabel)
        Me.GroupBox1.Controls.Add(Me.CompanyTextBox)
        Me.GroupBox1.Location = New System.Drawing.Point(484, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(428, 371)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Customer"
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(345, 343)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 15
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(264, 343)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 14
        Me.bttOk.Text = "Save"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'CNoTextBox
        '
        Me.CNoTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CNoTextBox.Enabled = False
        Me.CNoTextBox.Location = New System.Drawing.Point(139, 22)
        Me.CNoTextBox.Name = "CNoTextBox"
        Me.CNoTextBox.Size = New System.Drawing.Size(281, 20)
        Me.CNoTextBox.TabIndex = 1
        '
        'FirstNameTextBox
        '
        Me.FirstNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FirstNameTextBox.Location = New System.Drawing.Point(139, 48)
        Me.FirstNameTextBox.Name = "FirstNameTextBox"
        Me.FirstNameTextBox.Size = New System.Drawing.Size(281, 20)
        Me.FirstNameTextBox.TabIndex = 3
        '
        'LastNameTextBox
        '
        Me.LastNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LastNameTextBox.Location = New System.Drawing.Point(139, 74)
        Me.LastNameTextBox.Name = "LastNameTextBox"
        Me.LastNameTextBox.Size = New System.Drawing.Size(281, 20)
        Me.LastNameTextBox.TabIndex = 5
        '
        'AddressTextBox
        '
        Me.AddressTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddressTextBox.Location = New System.Drawing.Point(139, 100)
        Me.AddressTextBox.Name = "AddressTextBox"
        Me.AddressTextBox.Size = New System.Drawing.Size(281, 20)
        Me.AddressTextBox.TabIndex = 7
        '
        'PhoneTextBox
        '
        Me.PhoneTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PhoneTextBox.Location = New System.Drawing.Point(139, 126)
        Me.PhoneTextBox.Name = "PhoneTextBox"
        Me.PhoneTextBox.Size = New System.Drawing.Size(281, 20)
        Me.PhoneTextBox.TabIndex = 9
        '
        'E_MailTextBox
        '
        Me.E_MailTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.E_MailTextBox.Location = New System.Drawing.Point(139, 152)
        Me.E_MailTextBox.Name = "E_MailTextBox"
        Me.E_MailTextBox.Size = New System.Drawing.Size(281, 20)
        Me.E_MailTextBox.TabIndex = 11
        '
        'CompanyTextBox
        '
        Me.CompanyTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CompanyTextBox.Location = New System.Drawing.Point(139, 178)
        Me.CompanyTextBox.Name = "CompanyTextBox"
        Me.CompanyTextBox.Size = New System.Drawing.Size(281, 20)
        Me.CompanyTextBox.TabIndex = 13
        '
        'lvCustomer
        '
        Me.lvCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvCustomer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CustomerCNo, Me.CustomerCompany, Me.CustomerName})
        Me.lvCustomer.FullRowSelect = True
        Me.lvCustomer.HideSelection = False
        Me.lvCustomer.Location = New System.Drawing.Point(12, 12)
        Me.lvCustomer.Name = "lvCustomer"
        Me.lvCustomer.Size = New System.Drawing.Size(466, 371)
        Me.lvCustomer.TabIndex = 30
        Me.lvCustomer.UseCompatibleStateImageBehavior = False
        Me.lvCustomer.View = System.Windows.Forms.View.Details
        '
        'CustomerCNo
        '
        Me.CustomerCNo.Text = "CNo"
        '
        'CustomerCompany
        '
        Me.CustomerCompany.Text = "Company"
        Me.CustomerCompany.Width = 150
        '
        'CustomerName
        '
        Me.CustomerName.Text = "Name"
        Me.CustomerName.Width = 250
        '
        'ShowCustomer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(916, 420)
        Me.Controls.Add(Me.bttDeleteCustomer)
        Me.Controls.Add(Me.bttNewCustomer)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lvCustomer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(932, 325)
        Me.Name = "ShowCustomer"
        Me.Text = "Customers"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bttDeleteCustomer As System.Windows.Forms.Button
    Friend WithEvents bttNewCustomer As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents CNoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PhoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents E_MailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lvCustomer As System.Windows.Forms.ListView
    Friend WithEvents CustomerCNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents CustomerCompany As System.Windows.Forms.ColumnHeader
    Friend WithEvents CustomerName As System.Windows.Forms.ColumnHeader
End Class
