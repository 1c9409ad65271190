<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowPNoGroups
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowPNoGroups))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lvGroups = New System.Windows.Forms.ListView()
        Me.GroupId = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.bttDelPart = New System.Windows.Forms.Button()
        Me.bttAddPart = New System.Windows.Forms.Button()
        Me.dgvGroupDetails = New System.Windows.Forms.DataGridView()
        Me.PNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Picture = New System.Windows.Forms.DataGridViewImageColumn()
        Me.bttEdit = New System.Windows.Forms.Button()
        Me.bttSave = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvGroupDetails, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvGroups)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttDelPart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.bttAddPart)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvGroupDetails)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bttSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(559, 333)
        Me.SplitContainer1.SplitterDistance = 198
        Me.SplitContainer1.TabIndex = 0
        '
        'lvGroups
        '
        Me.lvGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.GroupId, Me.GroupDescription})
        Me.lvGroups.FullRowSelect = True
        Me.lvGroups.Location = New System.Drawing.Point(12, 12)
        Me.lvGroups.Name = "lvGroups"
        Me.lvGroups.Size = New System.Drawing.Size(183, 280)
        Me.lvGroups.TabIndex = 48
        Me.lvGroups.UseCompatibleStateImageBehavior = False
        Me.lvGroups.View = System.Windows.Forms.View.Details
        '
        'GroupId
        '
        Me.GroupId.Text = "Id"
        Me.GroupId.Width = 0
        '
        'GroupDescription
        '
        Me.GroupDescription.Text = "Name"
        Me.GroupDescription.Width = 160
        '
        'bttDelPart
        '
        Me.bttDelPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttDelPart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttDelPart.Image = My.Resources.Resources.Delete_16x16
        Me.bttDelPart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttDelPart.Location = New System.Drawing.Point(100, 298)
        Me.bttDelPart.Name = "bttDelPart"
        Me.bttDelPart.Size = New System.Drawing.Size(95, 23)
        Me.bttDelPart.TabIndex = 47
        Me.bttDelPart.Text = "Delete Group"
        Me.bttDelPart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttDelPart.UseVisualStyleBackColor = True
        '
        'bttAddPart
        '
        Me.bttAddPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttAddPart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.bttAddPart.Image = My.Resources.Resources.Add_16x16
        Me.bttAddPart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttAddPart.Location = New System.Drawing.Point(12, 298)
        Me.bttAddPart.Name = "bttAddPart"
        Me.bttAddPart.Size = New System.Drawing.Size(82, 23)
        Me.bttAddPart.TabIndex = 46
        Me.bttAddPart.Text = "Add Group"
        Me.bttAddPart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttAddPart.UseVisualStyleBackColor = True
        '
        'dgvGroupDetails
        '
        Me.dgvGroupDetails.AllowUserToAddRows = False
        Me.dgvGroupDetails.AllowUserToDeleteRows = False
        Me.dgvGroupDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvGroupDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGroupDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PNo, Me.Description, Me.Picture})
        Me.dgvGroupDetails.Location = New System.Drawing.Point(3, 12)
        Me.dgvGroupDetails.Name = "dgvGroupDetails"
        Me.dgvGroupDetails.RowHeadersVisible = False
        Me.dgvGroupDetails.RowTemplate.Height = 42
        Me.dgvGroupDetails.Size = New System.Drawing.Size(342, 280)
        Me.dgvGroupDetails.TabIndex = 1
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
        'bttEdit
        '
        Me.bttEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bttEdit.Enabled = False
        Me.bttEdit.Image = My.Resources.Resources.Edit_16x16
        Me.bttEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bttEdit.Location = New System.Drawing.Point(3, 298)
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
        Me.bttSave.Location = New System.Drawing.Point(61, 298)
        Me.bttSave.Name = "bttSave"
        Me.bttSave.Size = New System.Drawing.Size(55, 23)
        Me.bttSave.TabIndex = 44
        Me.bttSave.Text = "Save"
        Me.bttSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bttSave.UseVisualStyleBackColor = True
        '
        'ShowPNoGroups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(559, 333)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(575, 340)
        Me.Name = "ShowPNoGroups"
        Me.Text = "Groups of Parts"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvGroupDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvGroupDetails As System.Windows.Forms.DataGridView
    Friend WithEvents bttDelPart As System.Windows.Forms.Button
    Friend WithEvents bttAddPart As System.Windows.Forms.Button
    Friend WithEvents bttEdit As System.Windows.Forms.Button
    Friend WithEvents bttSave As System.Windows.Forms.Button
    Friend WithEvents lvGroups As System.Windows.Forms.ListView
    Friend WithEvents GroupDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupId As System.Windows.Forms.ColumnHeader
    Friend WithEvents PNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Picture As System.Windows.Forms.DataGridViewImageColumn
End Class
