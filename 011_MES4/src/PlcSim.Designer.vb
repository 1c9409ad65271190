<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlcSim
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
        Me.lvMessages = New System.Windows.Forms.ListView()
        Me.chMClass = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chMNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chSchort = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvSendData = New System.Windows.Forms.DataGridView()
        Me.txtPendingtime = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbErrorCodes = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbResourceId = New System.Windows.Forms.ComboBox()
        Me.bttSend = New System.Windows.Forms.Button()
        Me.dgvSendParameter = New System.Windows.Forms.DataGridView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lvReceiveParameter = New System.Windows.Forms.ListView()
        Me.chId = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chParameter = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lvData = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvSendData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSendParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvMessages
        '
        Me.lvMessages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chMClass, Me.chMNo, Me.chSchort, Me.chDescription})
        Me.lvMessages.FullRowSelect = True
        Me.lvMessages.HideSelection = False
        Me.lvMessages.Location = New System.Drawing.Point(12, 12)
        Me.lvMessages.Name = "lvMessages"
        Me.lvMessages.ShowItemToolTips = True
        Me.lvMessages.Size = New System.Drawing.Size(377, 617)
        Me.lvMessages.TabIndex = 0
        Me.lvMessages.UseCompatibleStateImageBehavior = False
        Me.lvMessages.View = System.Windows.Forms.View.Details
        '
        'chMClass
        '
        Me.chMClass.Text = "MClass"
        Me.chMClass.Width = 48
        '
        'chMNo
        '
        Me.chMNo.Text = "MNo"
        Me.chMNo.Width = 44
        '
        'chSchort
        '
        Me.chSchort.Text = "Short"
        Me.chSchort.Width = 105
        '
        'chDescription
        '
        Me.chDescription.Text = "Description"
        Me.chDescription.Width = 277
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgvSendData)
        Me.GroupBox1.Controls.Add(Me.txtPendingtime)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cbErrorCodes)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbResourceId)
        Me.GroupBox1.Controls.Add(Me.bttSend)
        Me.GroupBox1.Controls.Add(Me.dgvSendParameter)
        Me.GroupBox1.Location = New System.Drawing.Point(395, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(835, 352)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Send"
        '
        'dgvSendData
        '
        Me.dgvSendData.AllowUserToAddRows = False
        Me.dgvSendData.AllowUserToDeleteRows = False
        Me.dgvSendData.AllowUserToResizeColumns = False
        Me.dgvSendData.AllowUserToResizeRows = False
        Me.dgvSendData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSendData.Location = New System.Drawing.Point(424, 19)
        Me.dgvSendData.Name = "dgvSendData"
        Me.dgvSendData.Size = New System.Drawing.Size(402, 276)
        Me.dgvSendData.TabIndex = 6
        '
        'txtPendingtime
        '
        Me.txtPendingtime.AutoSize = True
        Me.txtPendingtime.Location = New System.Drawing.Point(117, 332)
        Me.txtPendingtime.Name = "txtPendingtime"
        Me.txtPendingtime.Size = New System.Drawing.Size(89, 13)
        Me.txtPendingtime.TabIndex = 4
        Me.txtPendingtime.Text = "Answer time [ms]:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(282, 306)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Error: "
        '
        'cbErrorCodes
        '
        Me.cbErrorCodes.FormattingEnabled = True
        Me.cbErrorCodes.Location = New System.Drawing.Point(323, 303)
        Me.cbErrorCodes.Name = "cbErrorCodes"
        Me.cbErrorCodes.Size = New System.Drawing.Size(76, 21)
        Me.cbErrorCodes.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 306)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Simulated Resource: "
        '
        'cbResourceId
        '
        Me.cbResourceId.FormattingEnabled = True
        Me.cbResourceId.Location = New System.Drawing.Point(120, 303)
        Me.cbResourceId.Name = "cbResourceId"
        Me.cbResourceId.Size = New System.Drawing.Size(150, 21)
        Me.cbResourceId.TabIndex = 2
        '
        'bttSend
        '
        Me.bttSend.Location = New System.Drawing.Point(9, 322)
        Me.bttSend.Name = "bttSend"
        Me.bttSend.Size = New System.Drawing.Size(75, 23)
        Me.bttSend.TabIndex = 1
        Me.bttSend.Text = "Send"
        Me.bttSend.UseVisualStyleBackColor = True
        '
        'dgvSendParameter
        '
        Me.dgvSendParameter.AllowUserToAddRows = False
        Me.dgvSendParameter.AllowUserToDeleteRows = False
        Me.dgvSendParameter.AllowUserToResizeColumns = False
        Me.dgvSendParameter.AllowUserToResizeRows = False
        Me.dgvSendParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSendParameter.Location = New System.Drawing.Point(6, 19)
        Me.dgvSendParameter.MultiSelect = False
        Me.dgvSendParameter.Name = "dgvSendParameter"
        Me.dgvSendParameter.Size = New System.Drawing.Size(412, 276)
        Me.dgvSendParameter.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lvReceiveParameter)
        Me.GroupBox2.Location = New System.Drawing.Point(395, 370)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(418, 259)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Header"
        '
        'lvReceiveParameter
        '
        Me.lvReceiveParameter.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chId, Me.chParameter, Me.chType, Me.chValue})
        Me.lvReceiveParameter.Location = New System.Drawing.Point(6, 19)
        Me.lvReceiveParameter.Name = "lvReceiveParameter"
        Me.lvReceiveParameter.ShowItemToolTips = True
        Me.lvReceiveParameter.Size = New System.Drawing.Size(406, 234)
        Me.lvReceiveParameter.TabIndex = 0
        Me.lvReceiveParameter.UseCompatibleStateImageBehavior = False
        Me.lvReceiveParameter.View = System.Windows.Forms.View.Details
        '
        'chId
        '
        Me.chId.Text = "Id"
        Me.chId.Width = 30
        '
        'chParameter
        '
        Me.chParameter.Text = "Parameter"
        Me.chParameter.Width = 240
        '
        'chType
        '
        Me.chType.Text = "Type"
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lvData)
        Me.GroupBox3.Location = New System.Drawing.Point(819, 370)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(411, 259)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Data"
        '
        'lvData
        '
        Me.lvData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvData.Location = New System.Drawing.Point(6, 19)
        Me.lvData.Name = "lvData"
        Me.lvData.ShowItemToolTips = True
        Me.lvData.Size = New System.Drawing.Size(399, 234)
        Me.lvData.TabIndex = 0
        Me.lvData.UseCompatibleStateImageBehavior = False
        Me.lvData.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Id"
        Me.ColumnHeader1.Width = 30
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Parameter"
        Me.ColumnHeader2.Width = 240
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Type"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Value"
        '
        'PlcSim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1233, 641)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lvMessages)
        Me.MaximumSize = New System.Drawing.Size(1249, 679)
        Me.MinimumSize = New System.Drawing.Size(1249, 679)
        Me.Name = "PlcSim"
        Me.Text = "Simulate PLC"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvSendData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSendParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvMessages As System.Windows.Forms.ListView
    Friend WithEvents chMClass As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bttSend As System.Windows.Forms.Button
    Friend WithEvents dgvSendParameter As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lvReceiveParameter As System.Windows.Forms.ListView
    Friend WithEvents chId As System.Windows.Forms.ColumnHeader
    Friend WithEvents chParameter As System.Windows.Forms.ColumnHeader
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbResourceId As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbErrorCodes As System.Windows.Forms.ComboBox
    Friend WithEvents chSchort As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lvData As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtPendingtime As System.Windows.Forms.Label
    Friend WithEvents dgvSendData As System.Windows.Forms.DataGridView
End Class
