<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenericOrders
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenericOrders))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.bttDelOrder = New System.Windows.Forms.Button()
        Me.bttAddOrder = New System.Windows.Forms.Button()
        Me.tvAutoOrders = New System.Windows.Forms.TreeView()
        Me.cbDispo = New System.Windows.Forms.CheckBox()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.gpMessage = New System.Windows.Forms.GroupBox()
        Me.cbMNo = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbMClass = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbSendResource = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.gpBuffer = New System.Windows.Forms.GroupBox()
        Me.cbBufPart = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbResBuf = New System.Windows.Forms.ComboBox()
        Me.cbBuf = New System.Windows.Forms.ComboBox()
        Me.txtLowLimit = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtHighLimit = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbPNoWPNo = New System.Windows.Forms.ComboBox()
        Me.lchoose = New System.Windows.Forms.Label()
        Me.cbCreateType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.bttEdit = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.gpMessage.SuspendLayout()
        Me.gpBuffer.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDelOrder)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAddOrder)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvAutoOrders)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cbDispo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkActive)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gpMessage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gpBuffer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cbPNoWPNo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lchoose)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cbCreateType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cbType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtDescription)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(584, 420)
        Me.SplitContainer1.SplitterDistance = 256
        Me.SplitContainer1.TabIndex = 0
        '
        'bttDelOrder
        '
        Me.bttDelOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelOrder.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelOrder.Location = New System.Drawing.Point(89, 384)
        Me.bttDelOrder.Name = "bttDelOrder"
        Me.bttDelOrder.Size = New System.Drawing.Size(92, 23)
        Me.bttDelOrder.TabIndex = 50
        Me.bttDelOrder.Text = "Delete Order"
        Me.bttDelOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelOrder.UseVisualStyleBackColor = True
        '
        'bttAddOrder
        '
        Me.bttAddOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddOrder.Image = My.Resources.Resources.Add_16x16
        Me.bttAddOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddOrder.Location = New System.Drawing.Point(3, 384)
        Me.bttAddOrder.Name = "bttAddOrder"
        Me.bttAddOrder.Size = New System.Drawing.Size(80, 23)
        Me.bttAddOrder.TabIndex = 49
        Me.bttAddOrder.Text = "Add Order"
        Me.bttAddOrder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddOrder.UseVisualStyleBackColor = True
        '
        'tvAutoOrders
        '
        Me.tvAutoOrders.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvAutoOrders.Location = New System.Drawing.Point(0, 0)
        Me.tvAutoOrders.Name = "tvAutoOrders"
        Me.tvAutoOrders.Size = New System.Drawing.Size(253, 369)
        Me.tvAutoOrders.TabIndex = 0
        '
        'cbDispo
        '
        Me.cbDispo.AutoSize = True
        Me.cbDispo.Location = New System.Drawing.Point(159, 352)
        Me.cbDispo.Name = "cbDispo"
        Me.cbDispo.Size = New System.Drawing.Size(128, 17)
        Me.cbDispo.TabIndex = 76
        Me.cbDispo.Text = "Disposition is enabled"
        Me.cbDispo.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.AutoSize = True
        Me.chkActive.Location = New System.Drawing.Point(6, 352)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(132, 17)
        Me.chkActive.TabIndex = 75
        Me.chkActive.Text = "Generic order is active"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'gpMessage
        '
        Me.gpMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpMessage.Controls.Add(Me.cbMNo)
        Me.gpMessage.Controls.Add(Me.Label10)
        Me.gpMessage.Controls.Add(Me.cbMClass)
        Me.gpMessage.Controls.Add(Me.Label9)
        Me.gpMessage.Controls.Add(Me.cbSendResource)
        Me.gpMessage.Controls.Add(Me.Label6)
        Me.gpMessage.Enabled = False
        Me.gpMessage.Location = New System.Drawing.Point(6, 65)
        Me.gpMessage.Name = "gpMessage"
        Me.gpMessage.Size = New System.Drawing.Size(315, 108)
        Me.gpMessage.TabIndex = 74
        Me.gpMessage.TabStop = False
        Me.gpMessage.Text = "Message"
        '
        'cbMNo
        '
        Me.cbMNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbMNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMNo.FormattingEnabled = True
        Me.cbMNo.Location = New System.Drawing.Point(72, 77)
        Me.cbMNo.Name = "cbMNo"
        Me.cbMNo.Size = New System.Drawing.Size(233, 21)
        Me.cbMNo.TabIndex = 72
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 71
        Me.Label10.Text = "MNo:"
        '
        'cbMClass
        '
        Me.cbMClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbMClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMClass.FormattingEnabled = True
        Me.cbMClass.Location = New System.Drawing.Point(72, 50)
        Me.cbMClass.Name = "cbMClass"
        Me.cbMClass.Size = New System.Drawing.Size(233, 21)
        Me.cbMClass.TabIndex = 70
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "MClass:"
        '
        'cbSendResource
        '
        Me.cbSendResource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSendResource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSendResource.FormattingEnabled = True
        Me.cbSendResource.Location = New System.Drawing.Point(72, 23)
        Me.cbSendResource.Name = "cbSendResource"
        Me.cbSendResource.Size = New System.Drawing.Size(139, 21)
        Me.cbSendResource.TabIndex = 68
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 67
        Me.Label6.Text = "Resource:"
        '
        'gpBuffer
        '
        Me.gpBuffer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpBuffer.Controls.Add(Me.cbBufPart)
        Me.gpBuffer.Controls.Add(Me.Label11)
        Me.gpBuffer.Controls.Add(Me.cbResBuf)
        Me.gpBuffer.Controls.Add(Me.cbBuf)
        Me.gpBuffer.Controls.Add(Me.txtLowLimit)
        Me.gpBuffer.Controls.Add(Me.Label8)
        Me.gpBuffer.Controls.Add(Me.Label4)
        Me.gpBuffer.Controls.Add(Me.txtHighLimit)
        Me.gpBuffer.Controls.Add(Me.Label7)
        Me.gpBuffer.Controls.Add(Me.Label5)
        Me.gpBuffer.Enabled = False
        Me.gpBuffer.Location = New System.Drawing.Point(6, 179)
        Me.gpBuffer.Name = "gpBuffer"
        Me.gpBuffer.Size = New System.Drawing.Size(315, 110)
        Me.gpBuffer.TabIndex = 73
        Me.gpBuffer.TabStop = False
        Me.gpBuffer.Text = "Buffer"
        '
        'cbBufPart
        '
        Me.cbBufPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBufPart.FormattingEnabled = True
        Me.cbBufPart.Location = New System.Drawing.Point(68, 78)
        Me.cbBufPart.Name = "cbBufPart"
        Me.cbBufPart.Size = New System.Drawing.Size(208, 21)
        Me.cbBufPart.TabIndex = 74
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 81)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 73
        Me.Label11.Text = "Part:"
        '
        'cbResBuf
        '
        Me.cbResBuf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResBuf.FormattingEnabled = True
        Me.cbResBuf.Items.AddRange(New Object() {""})
        Me.cbResBuf.Location = New System.Drawing.Point(68, 24)
        Me.cbResBuf.Name = "cbResBuf"
        Me.cbResBuf.Size = New System.Drawing.Size(110, 21)
        Me.cbResBuf.TabIndex = 70
        '
        'cbBuf
        '
        Me.cbBuf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBuf.FormattingEnabled = True
        Me.cbBuf.Location = New System.Drawing.Point(68, 51)
        Me.cbBuf.Name = "cbBuf"
        Me.cbBuf.Size = New System.Drawing.Size(110, 21)
        Me.cbBuf.TabIndex = 72
        '
        'txtLowLimit
        '
        Me.txtLowLimit.Location = New System.Drawing.Point(240, 24)
        Me.txtLowLimit.Name = "txtLowLimit"
        Me.txtLowLimit.Size = New System.Drawing.Size(36, 20)
        Me.txtLowLimit.TabIndex = 63
        Me.txtLowLimit.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 71
        Me.Label8.Text = "Buffer:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(184, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 64
        Me.Label4.Text = "Low limit:"
        '
        'txtHighLimit
        '
        Me.txtHighLimit.Location = New System.Drawing.Point(240, 50)
        Me.txtHighLimit.Name = "txtHighLimit"
        Me.txtHighLimit.Size = New System.Drawing.Size(36, 20)
        Me.txtHighLimit.TabIndex = 65
        Me.txtHighLimit.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 69
        Me.Label7.Text = "Resource:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(184, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "High limit:"
        '
        'cbPNoWPNo
        '
        Me.cbPNoWPNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPNoWPNo.Enabled = False
        Me.cbPNoWPNo.FormattingEnabled = True
        Me.cbPNoWPNo.Items.AddRange(New Object() {"work plan"})
        Me.cbPNoWPNo.Location = New System.Drawing.Point(68, 322)
        Me.cbPNoWPNo.Name = "cbPNoWPNo"
        Me.cbPNoWPNo.Size = New System.Drawing.Size(132, 21)
        Me.cbPNoWPNo.TabIndex = 62
        '
        'lchoose
        '
        Me.lchoose.AutoSize = True
        Me.lchoose.Location = New System.Drawing.Point(3, 325)
        Me.lchoose.Name = "lchoose"
        Me.lchoose.Size = New System.Drawing.Size(59, 13)
        Me.lchoose.TabIndex = 61
        Me.lchoose.Text = "Work plan:"
        '
        'cbCreateType
        '
        Me.cbCreateType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCreateType.Enabled = False
        Me.cbCreateType.FormattingEnabled = True
        Me.cbCreateType.Items.AddRange(New Object() {"work plan", "part"})
        Me.cbCreateType.Location = New System.Drawing.Point(89, 295)
        Me.cbCreateType.Name = "cbCreateType"
        Me.cbCreateType.Size = New System.Drawing.Size(128, 21)
        Me.cbCreateType.TabIndex = 60
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 298)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Create order for"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "Type:"
        '
        'cbType
        '
        Me.cbType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.Enabled = False
        Me.cbType.FormattingEnabled = True
        Me.cbType.Location = New System.Drawing.Point(43, 12)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(268, 21)
        Me.cbType.TabIndex = 57
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(72, 39)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(239, 20)
        Me.txtDescription.TabIndex = 55
        '
        'bttEdit
        '
        Me.bttEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEdit.Image = My.Resources.Resources.Edit_16x16
        Me.bttEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEdit.Location = New System.Drawing.Point(6, 384)
        Me.bttEdit.Name = "bttEdit"
        Me.bttEdit.Size = New System.Drawing.Size(52, 23)
        Me.bttEdit.TabIndex = 45
        Me.bttEdit.Text = "Edit"
        Me.bttEdit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttEdit.UseVisualStyleBackColor = True
        '
        'bttSave
        '
        Me.bttSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttSave.Enabled = False
        Me.bttSave.Image = My.Resources.Resources.Save_16x16
        Me.bttSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttSave.Location = New System.Drawing.Point(64, 384)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 44
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'GenericOrders
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 420)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 431)
        Me.Name = "GenericOrders"
        Me.Text = "Generic Orders"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.gpMessage.ResumeLayout(False)
        Me.gpMessage.PerformLayout()
        Me.gpBuffer.ResumeLayout(False)
        Me.gpBuffer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvAutoOrders As System.Windows.Forms.TreeView
    Friend WithEvents bttDelOrder As System.Windows.Forms.Button
    Friend WithEvents bttAddOrder As System.Windows.Forms.Button
    Friend WithEvents bttEdit As System.Windows.Forms.Button
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents cbCreateType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbPNoWPNo As System.Windows.Forms.ComboBox
    Friend WithEvents lchoose As System.Windows.Forms.Label
    Friend WithEvents gpBuffer As System.Windows.Forms.GroupBox
    Friend WithEvents cbResBuf As System.Windows.Forms.ComboBox
    Friend WithEvents cbBuf As System.Windows.Forms.ComboBox
    Friend WithEvents txtLowLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtHighLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbSendResource As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gpMessage As System.Windows.Forms.GroupBox
    Friend WithEvents cbMNo As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbMClass As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents cbBufPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbDispo As System.Windows.Forms.CheckBox
End Class
