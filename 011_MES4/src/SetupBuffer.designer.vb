<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupBuffer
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
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.dgvBuffer = New System.Windows.Forms.DataGridView()
        Me.RowBufNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RowBufPos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Zone = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Restriction = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtBufferNo = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtPositions = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.bttChangePositions = New System.Windows.Forms.Button()
        Me.txtBeltNo = New System.Windows.Forms.TextBox()
        Me.lBeltNo = New System.Windows.Forms.Label()
        CType(Me.dgvBuffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(489, 541)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 28
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(408, 541)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 27
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'dgvBuffer
        '
        Me.dgvBuffer.AllowUserToAddRows = False
        Me.dgvBuffer.AllowUserToDeleteRows = False
        Me.dgvBuffer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvBuffer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBuffer.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RowBufNo, Me.RowBufPos, Me.Zone, Me.Restriction})
        Me.dgvBuffer.Location = New System.Drawing.Point(12, 72)
        Me.dgvBuffer.Name = "dgvBuffer"
        Me.dgvBuffer.Size = New System.Drawing.Size(552, 464)
        Me.dgvBuffer.TabIndex = 29
        '
        'RowBufNo
        '
        Me.RowBufNo.HeaderText = "BufNo"
        Me.RowBufNo.Name = "RowBufNo"
        Me.RowBufNo.ReadOnly = True
        '
        'RowBufPos
        '
        Me.RowBufPos.HeaderText = "BufPos"
        Me.RowBufPos.Name = "RowBufPos"
        Me.RowBufPos.ReadOnly = True
        '
        'Zone
        '
        Me.Zone.HeaderText = "Zone"
        Me.Zone.Name = "Zone"
        Me.Zone.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Zone.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'Restriction
        '
        Me.Restriction.HeaderText = "Restriction"
        Me.Restriction.Name = "Restriction"
        '
        'cbType
        '
        Me.cbType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbType.DropDownHeight = 311
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.IntegralHeight = False
        Me.cbType.Location = New System.Drawing.Point(461, 12)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(103, 21)
        Me.cbType.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(421, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Type:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Buffer No.:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(118, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Description:"
        '
        'txtBufferNo
        '
        Me.txtBufferNo.Enabled = False
        Me.txtBufferNo.Location = New System.Drawing.Point(74, 12)
        Me.txtBufferNo.Name = "txtBufferNo"
        Me.txtBufferNo.Size = New System.Drawing.Size(38, 20)
        Me.txtBufferNo.TabIndex = 35
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(187, 12)
        Me.txtDescription.MaxLength = 37
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(228, 20)
        Me.txtDescription.TabIndex = 36
        '
        'txtPositions
        '
        Me.txtPositions.Location = New System.Drawing.Point(74, 38)
        Me.txtPositions.Name = "txtPositions"
        Me.txtPositions.Size = New System.Drawing.Size(38, 20)
        Me.txtPositions.TabIndex = 38
        Me.txtPositions.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Positions:"
        '
        'bttChangePositions
        '
        Me.bttChangePositions.Location = New System.Drawing.Point(121, 36)
        Me.bttChangePositions.Name = "bttChangePositions"
        Me.bttChangePositions.Size = New System.Drawing.Size(75, 23)
        Me.bttChangePositions.TabIndex = 39
        Me.bttChangePositions.Text = "Change"
        Me.bttChangePositions.UseVisualStyleBackColor = True
        '
        'txtBeltNo
        '
        Me.txtBeltNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBeltNo.Location = New System.Drawing.Point(526, 38)
        Me.txtBeltNo.Name = "txtBeltNo"
        Me.txtBeltNo.Size = New System.Drawing.Size(38, 20)
        Me.txtBeltNo.TabIndex = 41
        Me.txtBeltNo.Text = "0"
        '
        'lBeltNo
        '
        Me.lBeltNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lBeltNo.AutoSize = True
        Me.lBeltNo.Location = New System.Drawing.Point(454, 41)
        Me.lBeltNo.Name = "lBeltNo"
        Me.lBeltNo.Size = New System.Drawing.Size(68, 13)
        Me.lBeltNo.TabIndex = 40
        Me.lBeltNo.Text = "Belt Number:"
        '
        'SetupBuffer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(576, 576)
        Me.Controls.Add(Me.txtBeltNo)
        Me.Controls.Add(Me.lBeltNo)
        Me.Controls.Add(Me.bttChangePositions)
        Me.Controls.Add(Me.txtPositions)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtBufferNo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvBuffer)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(592, 614)
        Me.Name = "SetupBuffer"
        Me.ShowIcon = False
        Me.Text = "Buffer"
        CType(Me.dgvBuffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents dgvBuffer As System.Windows.Forms.DataGridView
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBufferNo As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents DataColumn1DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtPositions As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents bttChangePositions As System.Windows.Forms.Button
    Friend WithEvents txtBeltNo As System.Windows.Forms.TextBox
    Friend WithEvents lBeltNo As System.Windows.Forms.Label
    Friend WithEvents RowBufNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RowBufPos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Zone As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Restriction As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
