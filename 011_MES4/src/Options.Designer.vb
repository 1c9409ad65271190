<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbLogfile = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtStep = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMaxONo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMinONo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNextONo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtRefreshTime = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbRepair = New System.Windows.Forms.CheckBox()
        Me.txtPathDB = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbUser = New System.Windows.Forms.ComboBox()
        Me.chkCommunication = New System.Windows.Forms.CheckBox()
        Me.chkDeleteFinOrders = New System.Windows.Forms.CheckBox()
        Me.chkDeleteOrders = New System.Windows.Forms.CheckBox()
        Me.chkGenOrdersAct = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtServer2Clients = New System.Windows.Forms.TextBox()
        Me.txtServer2Port = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtServer1Clients = New System.Windows.Forms.TextBox()
        Me.txtServer1Port = New System.Windows.Forms.TextBox()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.ofdStartupWindows = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(655, 495)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.cbLogfile)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.txtRefreshTime)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(647, 469)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Common"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button1)
        Me.GroupBox5.Controls.Add(Me.txtPath)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 228)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(635, 46)
        Me.GroupBox5.TabIndex = 14
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Startup Windows"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(554, 14)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Open"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(55, 16)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(493, 20)
        Me.txtPath.TabIndex = 12
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 19)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Path: "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(295, 348)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(207, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "AFB: 1000 ( 100-999 res. for default mode)"
        '
        'cbLogfile
        '
        Me.cbLogfile.AutoSize = True
        Me.cbLogfile.Location = New System.Drawing.Point(9, 179)
        Me.cbLogfile.Name = "cbLogfile"
        Me.cbLogfile.Size = New System.Drawing.Size(91, 17)
        Me.cbLogfile.TabIndex = 4
        Me.cbLogfile.Text = "Create Logfile"
        Me.cbLogfile.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtStep)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.txtMaxONo)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.txtMinONo)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.txtNextONo)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 280)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(283, 119)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Order Standard"
        '
        'txtStep
        '
        Me.txtStep.Location = New System.Drawing.Point(145, 91)
        Me.txtStep.Name = "txtStep"
        Me.txtStep.Size = New System.Drawing.Size(100, 20)
        Me.txtStep.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Step: "
        '
        'txtMaxONo
        '
        Me.txtMaxONo.Location = New System.Drawing.Point(145, 65)
        Me.txtMaxONo.Name = "txtMaxONo"
        Me.txtMaxONo.Size = New System.Drawing.Size(100, 20)
        Me.txtMaxONo.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Max. Order Number: "
        '
        'txtMinONo
        '
        Me.txtMinONo.Location = New System.Drawing.Point(145, 39)
        Me.txtMinONo.Name = "txtMinONo"
        Me.txtMinONo.Size = New System.Drawing.Size(100, 20)
        Me.txtMinONo.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Min. Order Number: "
        '
        'txtNextONo
        '
        Me.txtNextONo.Location = New System.Drawing.Point(145, 13)
        Me.txtNextONo.Name = "txtNextONo"
        Me.txtNextONo.Size = New System.Drawing.Size(100, 20)
        Me.txtNextONo.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Next Order Number (ONo): "
        '
        'txtRefreshTime
        '
        Me.txtRefreshTime.Location = New System.Drawing.Point(111, 202)
        Me.txtRefreshTime.Name = "txtRefreshTime"
        Me.txtRefreshTime.Size = New System.Drawing.Size(52, 20)
        Me.txtRefreshTime.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 205)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Time to Refresh [ms]"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbRepair)
        Me.GroupBox1.Controls.Add(Me.txtPathDB)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.cbUser)
        Me.GroupBox1.Controls.Add(Me.chkCommunication)
        Me.GroupBox1.Controls.Add(Me.chkDeleteFinOrders)
        Me.GroupBox1.Controls.Add(Me.chkDeleteOrders)
        Me.GroupBox1.Controls.Add(Me.chkGenOrdersAct)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(635, 167)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Start Up"
        '
        'cbRepair
        '
        Me.cbRepair.AutoSize = True
        Me.cbRepair.Location = New System.Drawing.Point(6, 138)
        Me.cbRepair.Name = "cbRepair"
        Me.cbRepair.Size = New System.Drawing.Size(155, 17)
        Me.cbRepair.TabIndex = 14
        Me.cbRepair.Text = "Pack and Repair Database"
        Me.cbRepair.UseVisualStyleBackColor = True
        '
        'txtPathDB
        '
        Me.txtPathDB.Enabled = False
        Me.txtPathDB.Location = New System.Drawing.Point(207, 136)
        Me.txtPathDB.Name = "txtPathDB"
        Me.txtPathDB.Size = New System.Drawing.Size(419, 20)
        Me.txtPathDB.TabIndex = 12
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 114)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 13)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "User:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(166, 139)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(35, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Path: "
        '
        'cbUser
        '
        Me.cbUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUser.FormattingEnabled = True
        Me.cbUser.Location = New System.Drawing.Point(44, 111)
        Me.cbUser.Name = "cbUser"
        Me.cbUser.Size = New System.Drawing.Size(121, 21)
        Me.cbUser.TabIndex = 4
        '
        'chkCommunication
        '
        Me.chkCommunication.AutoSize = True
        Me.chkCommunication.Enabled = False
        Me.chkCommunication.Location = New System.Drawing.Point(6, 88)
        Me.chkCommunication.Name = "chkCommunication"
        Me.chkCommunication.Size = New System.Drawing.Size(123, 17)
        Me.chkCommunication.TabIndex = 3
        Me.chkCommunication.Text = "Comunication Active"
        Me.chkCommunication.UseVisualStyleBackColor = True
        '
        'chkDeleteFinOrders
        '
        Me.chkDeleteFinOrders.AutoSize = True
        Me.chkDeleteFinOrders.Location = New System.Drawing.Point(6, 42)
        Me.chkDeleteFinOrders.Name = "chkDeleteFinOrders"
        Me.chkDeleteFinOrders.Size = New System.Drawing.Size(133, 17)
        Me.chkDeleteFinOrders.TabIndex = 2
        Me.chkDeleteFinOrders.Text = "Delete Finished Orders"
        Me.chkDeleteFinOrders.UseVisualStyleBackColor = True
        '
        'chkDeleteOrders
        '
        Me.chkDeleteOrders.AutoSize = True
        Me.chkDeleteOrders.Location = New System.Drawing.Point(6, 19)
        Me.chkDeleteOrders.Name = "chkDeleteOrders"
        Me.chkDeleteOrders.Size = New System.Drawing.Size(91, 17)
        Me.chkDeleteOrders.TabIndex = 0
        Me.chkDeleteOrders.Text = "Delete Orders"
        Me.chkDeleteOrders.UseVisualStyleBackColor = True
        '
        'chkGenOrdersAct
        '
        Me.chkGenOrdersAct.AutoSize = True
        Me.chkGenOrdersAct.Location = New System.Drawing.Point(6, 65)
        Me.chkGenOrdersAct.Name = "chkGenOrdersAct"
        Me.chkGenOrdersAct.Size = New System.Drawing.Size(130, 17)
        Me.chkGenOrdersAct.TabIndex = 1
        Me.chkGenOrdersAct.Text = "Generic Orders Active"
        Me.chkGenOrdersAct.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(647, 469)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Communication"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.txtServer2Clients)
        Me.GroupBox4.Controls.Add(Me.txtServer2Port)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 105)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(186, 93)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "State server"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Clients:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Port:"
        '
        'txtServer2Clients
        '
        Me.txtServer2Clients.Location = New System.Drawing.Point(76, 59)
        Me.txtServer2Clients.Name = "txtServer2Clients"
        Me.txtServer2Clients.Size = New System.Drawing.Size(100, 20)
        Me.txtServer2Clients.TabIndex = 1
        '
        'txtServer2Port
        '
        Me.txtServer2Port.Location = New System.Drawing.Point(76, 33)
        Me.txtServer2Port.Name = "txtServer2Port"
        Me.txtServer2Port.Size = New System.Drawing.Size(100, 20)
        Me.txtServer2Port.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtServer1Clients)
        Me.GroupBox2.Controls.Add(Me.txtServer1Port)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(186, 93)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Message server"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Clients:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Port:"
        '
        'txtServer1Clients
        '
        Me.txtServer1Clients.Location = New System.Drawing.Point(76, 59)
        Me.txtServer1Clients.Name = "txtServer1Clients"
        Me.txtServer1Clients.Size = New System.Drawing.Size(100, 20)
        Me.txtServer1Clients.TabIndex = 1
        '
        'txtServer1Port
        '
        Me.txtServer1Port.Location = New System.Drawing.Point(76, 33)
        Me.txtServer1Port.Name = "txtServer1Port"
        Me.txtServer1Port.Size = New System.Drawing.Size(100, 20)
        Me.txtServer1Port.TabIndex = 0
        '
        'bttOk
        '
        Me.bttOk.Location = New System.Drawing.Point(501, 513)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 1
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'bttCancel
        '
        Me.bttCancel.Location = New System.Drawing.Point(582, 513)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 2
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'Options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(679, 548)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Options"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDeleteOrders As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenOrdersAct As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtServer1Clients As System.Windows.Forms.TextBox
    Friend WithEvents txtServer1Port As System.Windows.Forms.TextBox
    Friend WithEvents chkDeleteFinOrders As System.Windows.Forms.CheckBox
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents chkCommunication As System.Windows.Forms.CheckBox
    Friend WithEvents txtRefreshTime As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtStep As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMaxONo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMinONo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNextONo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbLogfile As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtServer2Clients As System.Windows.Forms.TextBox
    Friend WithEvents txtServer2Port As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ofdStartupWindows As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cbRepair As System.Windows.Forms.CheckBox
    Friend WithEvents txtPathDB As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cbUser As System.Windows.Forms.ComboBox
End Class
