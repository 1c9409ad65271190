<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigSql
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.bttDel = New System.Windows.Forms.Button()
        Me.bttAdd = New System.Windows.Forms.Button()
        Me.lvMessages = New System.Windows.Forms.ListView()
        Me.chMClass = New System.Windows.Forms.ColumnHeader()
        Me.chMNo = New System.Windows.Forms.ColumnHeader()
        Me.chSchort = New System.Windows.Forms.ColumnHeader()
        Me.chDescription = New System.Windows.Forms.ColumnHeader()
        Me.txtEditor = New System.Windows.Forms.RichTextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtShort = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.bttSave = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbAnswer = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbRequest = New System.Windows.Forms.ComboBox()
        Me.txtMClass = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMNo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.bttDelParList = New System.Windows.Forms.Button()
        Me.bttAddParList = New System.Windows.Forms.Button()
        Me.lvParameters = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.bttSaveParameter = New System.Windows.Forms.Button()
        Me.dgvParameters = New System.Windows.Forms.DataGridView()
        Me.txtParId = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtParDescription = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(906, 604)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(898, 578)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Messages"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAdd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvMessages)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtEditor)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtDescription)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtShort)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtMClass)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtMNo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label6)
        Me.SplitContainer1.Size = New System.Drawing.Size(892, 572)
        Me.SplitContainer1.SplitterDistance = 323
        Me.SplitContainer1.TabIndex = 2
        '
        'bttDel
        '
        Me.bttDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDel.Image = My.Resources.Resources.Delete_16x16
        Me.bttDel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDel.Location = New System.Drawing.Point(109, 543)
        Me.bttDel.Name = "bttDel"
        Me.bttDel.Size = New System.Drawing.Size(108, 23)
        Me.bttDel.TabIndex = 50
        Me.bttDel.Text = "Delete message"
        Me.bttDel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDel.UseVisualStyleBackColor = True
        '
        'bttAdd
        '
        Me.bttAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAdd.Image = My.Resources.Resources.Add_16x16
        Me.bttAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAdd.Location = New System.Drawing.Point(5, 543)
        Me.bttAdd.Name = "bttAdd"
        Me.bttAdd.Size = New System.Drawing.Size(98, 23)
        Me.bttAdd.TabIndex = 49
        Me.bttAdd.Text = "Add message"
        Me.bttAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAdd.UseVisualStyleBackColor = True
        '
        'lvMessages
        '
        Me.lvMessages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvMessages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chMClass, Me.chMNo, Me.chSchort, Me.chDescription})
        Me.lvMessages.FullRowSelect = True
        Me.lvMessages.HideSelection = False
        Me.lvMessages.Location = New System.Drawing.Point(3, 0)
        Me.lvMessages.Name = "lvMessages"
        Me.lvMessages.ShowItemToolTips = True
        Me.lvMessages.Size = New System.Drawing.Size(317, 538)
        Me.lvMessages.TabIndex = 1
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
        Me.chSchort.Width = 100
        '
        'chDescription
        '
        Me.chDescription.Text = "Description"
        Me.chDescription.Width = 277
        '
        'txtEditor
        '
        Me.txtEditor.Location = New System.Drawing.Point(6, 148)
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.Size = New System.Drawing.Size(554, 390)
        Me.txtEditor.TabIndex = 66
        Me.txtEditor.Text = ""
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(301, 66)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(259, 55)
        Me.txtDescription.TabIndex = 65
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(232, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 64
        Me.Label7.Text = "Description:"
        '
        'txtShort
        '
        Me.txtShort.Location = New System.Drawing.Point(327, 40)
        Me.txtShort.Name = "txtShort"
        Me.txtShort.Size = New System.Drawing.Size(233, 20)
        Me.txtShort.TabIndex = 63
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(232, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 62
        Me.Label5.Text = "Short Description:"
        '
        'bttSave
        '
        Me.bttSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttSave.Image = My.Resources.Resources.Save_16x16
        Me.bttSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttSave.Location = New System.Drawing.Point(6, 544)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 61
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 132)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 60
        Me.Label4.Text = "SQL command:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cbAnswer)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbRequest)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 34)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 87)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "additional parameters"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "Answer:"
        '
        'cbAnswer
        '
        Me.cbAnswer.DisplayMember = "Company"
        Me.cbAnswer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAnswer.FormattingEnabled = True
        Me.cbAnswer.Location = New System.Drawing.Point(56, 49)
        Me.cbAnswer.Name = "cbAnswer"
        Me.cbAnswer.Size = New System.Drawing.Size(140, 21)
        Me.cbAnswer.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Request:"
        '
        'cbRequest
        '
        Me.cbRequest.DisplayMember = "Company"
        Me.cbRequest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRequest.FormattingEnabled = True
        Me.cbRequest.Location = New System.Drawing.Point(56, 22)
        Me.cbRequest.Name = "cbRequest"
        Me.cbRequest.Size = New System.Drawing.Size(140, 21)
        Me.cbRequest.TabIndex = 57
        '
        'txtMClass
        '
        Me.txtMClass.Location = New System.Drawing.Point(50, 8)
        Me.txtMClass.Name = "txtMClass"
        Me.txtMClass.Size = New System.Drawing.Size(45, 20)
        Me.txtMClass.TabIndex = 55
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "MClass:"
        '
        'txtMNo
        '
        Me.txtMNo.Location = New System.Drawing.Point(148, 8)
        Me.txtMNo.Name = "txtMNo"
        Me.txtMNo.Size = New System.Drawing.Size(45, 20)
        Me.txtMNo.TabIndex = 49
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(109, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "MNo:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(898, 578)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Parameters"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.bttDelParList)
        Me.SplitContainer2.Panel1.Controls.Add(Me.bttAddParList)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lvParameters)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.bttSaveParameter)
        Me.SplitContainer2.Panel2.Controls.Add(Me.dgvParameters)
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtParId)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label8)
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtParDescription)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label9)
        Me.SplitContainer2.Size = New System.Drawing.Size(892, 572)
        Me.SplitContainer2.SplitterDistance = 297
        Me.SplitContainer2.TabIndex = 0
        '
        'bttDelParList
        '
        Me.bttDelParList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelParList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelParList.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelParList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelParList.Location = New System.Drawing.Point(80, 544)
        Me.bttDelParList.Name = "bttDelParList"
        Me.bttDelParList.Size = New System.Drawing.Size(79, 23)
        Me.bttDelParList.TabIndex = 52
        Me.bttDelParList.Text = "Delete list"
        Me.bttDelParList.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelParList.UseVisualStyleBackColor = True
        '
        'bttAddParList
        '
        Me.bttAddParList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddParList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddParList.Image = My.Resources.Resources.Add_16x16
        Me.bttAddParList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddParList.Location = New System.Drawing.Point(5, 544)
        Me.bttAddParList.Name = "bttAddParList"
        Me.bttAddParList.Size = New System.Drawing.Size(69, 23)
        Me.bttAddParList.TabIndex = 51
        Me.bttAddParList.Text = "Add list"
        Me.bttAddParList.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddParList.UseVisualStyleBackColor = True
        '
        'lvParameters
        '
        Me.lvParameters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvParameters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvParameters.FullRowSelect = True
        Me.lvParameters.HideSelection = False
        Me.lvParameters.Location = New System.Drawing.Point(0, 0)
        Me.lvParameters.Name = "lvParameters"
        Me.lvParameters.ShowItemToolTips = True
        Me.lvParameters.Size = New System.Drawing.Size(294, 538)
        Me.lvParameters.TabIndex = 2
        Me.lvParameters.UseCompatibleStateImageBehavior = False
        Me.lvParameters.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 48
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 239
        '
        'bttSaveParameter
        '
        Me.bttSaveParameter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttSaveParameter.Image = My.Resources.Resources.Save_16x16
        Me.bttSaveParameter.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttSaveParameter.Location = New System.Drawing.Point(12, 544)
        Me.bttSaveParameter.Name = "bttSaveParameter"
        Me.bttSaveParameter.Size = New System.Drawing.Size(55, 23)
        Me.bttSaveParameter.TabIndex = 62
        Me.bttSaveParameter.Text = "Save"
        Me.bttSaveParameter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSaveParameter.UseVisualStyleBackColor = True
        '
        'dgvParameters
        '
        Me.dgvParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameters.Location = New System.Drawing.Point(12, 33)
        Me.dgvParameters.Name = "dgvParameters"
        Me.dgvParameters.Size = New System.Drawing.Size(574, 505)
        Me.dgvParameters.TabIndex = 60
        '
        'txtParId
        '
        Me.txtParId.Location = New System.Drawing.Point(36, 7)
        Me.txtParId.Name = "txtParId"
        Me.txtParId.Size = New System.Drawing.Size(45, 20)
        Me.txtParId.TabIndex = 59
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(21, 13)
        Me.Label8.TabIndex = 58
        Me.Label8.Text = "ID:"
        '
        'txtParDescription
        '
        Me.txtParDescription.Location = New System.Drawing.Point(156, 7)
        Me.txtParDescription.Name = "txtParDescription"
        Me.txtParDescription.Size = New System.Drawing.Size(175, 20)
        Me.txtParDescription.TabIndex = 57
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(87, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 13)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "Description:"
        '
        'ConfigSql
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(906, 604)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "ConfigSql"
        Me.Text = "ConfigSql"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvMessages As System.Windows.Forms.ListView
    Friend WithEvents chMClass As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSchort As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents bttDel As System.Windows.Forms.Button
    Friend WithEvents bttAdd As System.Windows.Forms.Button
    Friend WithEvents txtMClass As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMNo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbAnswer As System.Windows.Forms.ComboBox
    Friend WithEvents cbRequest As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtShort As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents lvParameters As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bttDelParList As System.Windows.Forms.Button
    Friend WithEvents bttAddParList As System.Windows.Forms.Button
    Friend WithEvents dgvParameters As System.Windows.Forms.DataGridView
    Friend WithEvents txtParId As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtParDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents bttSaveParameter As System.Windows.Forms.Button
    Friend WithEvents txtEditor As System.Windows.Forms.RichTextBox
End Class
