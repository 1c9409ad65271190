<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowOperations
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowOperations))
        Me.tvOperations = New System.Windows.Forms.TreeView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.bttDelOperation = New System.Windows.Forms.Button()
        Me.bttAddOperation = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtShort = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtOpNo = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bttEditParameter = New System.Windows.Forms.Button()
        Me.bttDeleteParameter = New System.Windows.Forms.Button()
        Me.bttAddParameter = New System.Windows.Forms.Button()
        Me.lvParameter = New System.Windows.Forms.ListView()
        Me.No = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Description = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LowLimit = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.HighLimit = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ParameterType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Parameter = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ParameterSource = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ValueType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.bttEdit = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvOperations
        '
        Me.tvOperations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvOperations.HideSelection = False
        Me.tvOperations.Location = New System.Drawing.Point(3, 3)
        Me.tvOperations.Name = "tvOperations"
        Me.tvOperations.Size = New System.Drawing.Size(270, 466)
        Me.tvOperations.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDelOperation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAddOperation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvOperations)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtShort)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtDescription)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtOpNo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(812, 510)
        Me.SplitContainer1.SplitterDistance = 276
        Me.SplitContainer1.TabIndex = 1
        '
        'bttDelOperation
        '
        Me.bttDelOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelOperation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelOperation.Enabled = False
        Me.bttDelOperation.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelOperation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelOperation.Location = New System.Drawing.Point(116, 475)
        Me.bttDelOperation.Name = "bttDelOperation"
        Me.bttDelOperation.Size = New System.Drawing.Size(110, 23)
        Me.bttDelOperation.TabIndex = 41
        Me.bttDelOperation.Text = "Delete Operation"
        Me.bttDelOperation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelOperation.UseVisualStyleBackColor = True
        '
        'bttAddOperation
        '
        Me.bttAddOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddOperation.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddOperation.Enabled = False
        Me.bttAddOperation.Image = My.Resources.Resources.Add_16x16
        Me.bttAddOperation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddOperation.Location = New System.Drawing.Point(12, 475)
        Me.bttAddOperation.Name = "bttAddOperation"
        Me.bttAddOperation.Size = New System.Drawing.Size(98, 23)
        Me.bttAddOperation.TabIndex = 40
        Me.bttAddOperation.Text = "Add Operation"
        Me.bttAddOperation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddOperation.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(226, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Short Description:"
        '
        'txtShort
        '
        Me.txtShort.Enabled = False
        Me.txtShort.Location = New System.Drawing.Point(323, 12)
        Me.txtShort.MaxLength = 30
        Me.txtShort.Name = "txtShort"
        Me.txtShort.Size = New System.Drawing.Size(197, 20)
        Me.txtShort.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(85, 38)
        Me.txtDescription.MaxLength = 80
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(246, 35)
        Me.txtDescription.TabIndex = 47
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Operation Number (OpNo):"
        '
        'txtOpNo
        '
        Me.txtOpNo.Enabled = False
        Me.txtOpNo.Location = New System.Drawing.Point(155, 12)
        Me.txtOpNo.MaxLength = 8
        Me.txtOpNo.Name = "txtOpNo"
        Me.txtOpNo.Size = New System.Drawing.Size(65, 20)
        Me.txtOpNo.TabIndex = 45
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.bttEditParameter)
        Me.GroupBox1.Controls.Add(Me.bttDeleteParameter)
        Me.GroupBox1.Controls.Add(Me.bttAddParameter)
        Me.GroupBox1.Controls.Add(Me.lvParameter)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 79)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(516, 390)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameter"
        '
        'bttEditParameter
        '
        Me.bttEditParameter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEditParameter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttEditParameter.Enabled = False
        Me.bttEditParameter.Image = My.Resources.Resources.Edit_16x16
        Me.bttEditParameter.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEditParameter.Location = New System.Drawing.Point(6, 361)
        Me.bttEditParameter.Name = "bttEditParameter"
        Me.bttEditParameter.Size = New System.Drawing.Size(97, 23)
        Me.bttEditParameter.TabIndex = 48
        Me.bttEditParameter.Text = "Edit Parameter"
        Me.bttEditParameter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttEditParameter.UseVisualStyleBackColor = True
        '
        'bttDeleteParameter
        '
        Me.bttDeleteParameter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDeleteParameter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDeleteParameter.Enabled = False
        Me.bttDeleteParameter.Image = My.Resources.Resources.Delete_16x16
        Me.bttDeleteParameter.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDeleteParameter.Location = New System.Drawing.Point(213, 361)
        Me.bttDeleteParameter.Name = "bttDeleteParameter"
        Me.bttDeleteParameter.Size = New System.Drawing.Size(110, 23)
        Me.bttDeleteParameter.TabIndex = 47
        Me.bttDeleteParameter.Text = "Delete Parameter"
        Me.bttDeleteParameter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDeleteParameter.UseVisualStyleBackColor = True
        '
        'bttAddParameter
        '
        Me.bttAddParameter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddParameter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddParameter.Enabled = False
        Me.bttAddParameter.Image = My.Resources.Resources.Add_16x16
        Me.bttAddParameter.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddParameter.Location = New System.Drawing.Point(109, 361)
        Me.bttAddParameter.Name = "bttAddParameter"
        Me.bttAddParameter.Size = New System.Drawing.Size(98, 23)
        Me.bttAddParameter.TabIndex = 46
        Me.bttAddParameter.Text = "Add Parameter"
        Me.bttAddParameter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddParameter.UseVisualStyleBackColor = True
        '
        'lvParameter
        '
        Me.lvParameter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvParameter.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.No, Me.Description, Me.LowLimit, Me.HighLimit, Me.ParameterType, Me.Parameter, Me.ParameterSource, Me.ValueType})
        Me.lvParameter.Enabled = False
        Me.lvParameter.FullRowSelect = True
        Me.lvParameter.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvParameter.HideSelection = False
        Me.lvParameter.Location = New System.Drawing.Point(6, 19)
        Me.lvParameter.MultiSelect = False
        Me.lvParameter.Name = "lvParameter"
        Me.lvParameter.Size = New System.Drawing.Size(504, 336)
        Me.lvParameter.TabIndex = 0
        Me.lvParameter.UseCompatibleStateImageBehavior = False
        Me.lvParameter.View = System.Windows.Forms.View.Details
        '
        'No
        '
        Me.No.Text = "No."
        Me.No.Width = 36
        '
        'Description
        '
        Me.Description.Text = "Description"
        Me.Description.Width = 200
        '
        'LowLimit
        '
        Me.LowLimit.Text = "Low limit"
        '
        'HighLimit
        '
        Me.HighLimit.Text = "High limit"
        '
        'ParameterType
        '
        Me.ParameterType.Text = "Type"
        Me.ParameterType.Width = 80
        '
        'Parameter
        '
        Me.Parameter.Text = "Value"
        '
        'ParameterSource
        '
        Me.ParameterSource.Text = "Parameter Source"
        Me.ParameterSource.Width = 1
        '
        'ValueType
        '
        Me.ValueType.Text = "ValueType"
        Me.ValueType.Width = 0
        '
        'bttEdit
        '
        Me.bttEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEdit.Image = My.Resources.Resources.Edit_16x16
        Me.bttEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEdit.Location = New System.Drawing.Point(13, 475)
        Me.bttEdit.Name = "bttEdit"
        Me.bttEdit.Size = New System.Drawing.Size(52, 23)
        Me.bttEdit.TabIndex = 43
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
        Me.bttSave.Location = New System.Drawing.Point(71, 475)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 42
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'ShowOperations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(812, 510)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(828, 373)
        Me.Name = "ShowOperations"
        Me.ShowInTaskbar = False
        Me.Text = "Operations"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvOperations As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents bttDelOperation As System.Windows.Forms.Button
    Friend WithEvents bttAddOperation As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lvParameter As System.Windows.Forms.ListView
    Friend WithEvents bttEdit As System.Windows.Forms.Button
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents bttEditParameter As System.Windows.Forms.Button
    Friend WithEvents bttDeleteParameter As System.Windows.Forms.Button
    Friend WithEvents bttAddParameter As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOpNo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtShort As System.Windows.Forms.TextBox
    Friend WithEvents No As System.Windows.Forms.ColumnHeader
    Friend WithEvents Description As System.Windows.Forms.ColumnHeader
    Friend WithEvents LowLimit As System.Windows.Forms.ColumnHeader
    Friend WithEvents HighLimit As System.Windows.Forms.ColumnHeader
    Friend WithEvents ParameterType As System.Windows.Forms.ColumnHeader
    Friend WithEvents Parameter As System.Windows.Forms.ColumnHeader
    Friend WithEvents ParameterSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents ValueType As System.Windows.Forms.ColumnHeader
End Class
