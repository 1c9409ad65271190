<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditPNoGroups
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditPNoGroups))
        Me.dgvGroupDetails = New System.Windows.Forms.DataGridView()
        Me.PNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Picture = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.txtGrpId = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        CType(Me.dgvGroupDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvGroupDetails
        '
        Me.dgvGroupDetails.AllowUserToAddRows = False
        Me.dgvGroupDetails.AllowUserToDeleteRows = False
        Me.dgvGroupDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvGroupDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGroupDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PNo, Me.Description, Me.Picture, Me.Selected})
        Me.dgvGroupDetails.Location = New System.Drawing.Point(12, 64)
        Me.dgvGroupDetails.Name = "dgvGroupDetails"
        Me.dgvGroupDetails.RowHeadersVisible = False
        Me.dgvGroupDetails.RowTemplate.Height = 42
        Me.dgvGroupDetails.Size = New System.Drawing.Size(387, 394)
        Me.dgvGroupDetails.TabIndex = 2
        '
        'PNo
        '
        Me.PNo.HeaderText = "PNo"
        Me.PNo.Name = "PNo"
        Me.PNo.ReadOnly = True
        Me.PNo.Width = 50
        '
        'Description
        '
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Width = 130
        '
        'Picture
        '
        Me.Picture.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Picture.HeaderText = "Picture"
        Me.Picture.Name = "Picture"
        Me.Picture.ReadOnly = True
        '
        'Selected
        '
        Me.Selected.HeaderText = "Selected"
        Me.Selected.Name = "Selected"
        Me.Selected.Width = 50
        '
        'txtGrpId
        '
        Me.txtGrpId.Location = New System.Drawing.Point(68, 12)
        Me.txtGrpId.MaxLength = 5
        Me.txtGrpId.Name = "txtGrpId"
        Me.txtGrpId.Size = New System.Drawing.Size(43, 20)
        Me.txtGrpId.TabIndex = 3
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(78, 38)
        Me.txtDescription.MaxLength = 40
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(321, 20)
        Me.txtDescription.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Group ID:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Description:"
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(324, 464)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 30
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(243, 464)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 29
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'EditPNoGroups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 498)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtGrpId)
        Me.Controls.Add(Me.dgvGroupDetails)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditPNoGroups"
        Me.Text = "edit groups"
        CType(Me.dgvGroupDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvGroupDetails As System.Windows.Forms.DataGridView
    Friend WithEvents PNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Picture As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents txtGrpId As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
End Class
