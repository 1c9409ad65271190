<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewCustomerPos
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dgvParameter = New System.Windows.Forms.DataGridView()
        Me.cDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cParameter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cPicture = New System.Windows.Forms.DataGridViewImageColumn()
        Me.cParameterNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cStepNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cSqlString = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cLowLimit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cHighLimit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cValueType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbPart = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lParType = New System.Windows.Forms.Label()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgvParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbPart
        '
        Me.pbPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPart.Location = New System.Drawing.Point(356, 7)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(140, 105)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 79
        Me.pbPart.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.dgvParameter)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 118)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(486, 384)
        Me.GroupBox3.TabIndex = 78
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Parameter"
        '
        'dgvParameter
        '
        Me.dgvParameter.AllowUserToAddRows = False
        Me.dgvParameter.AllowUserToDeleteRows = False
        Me.dgvParameter.AllowUserToResizeColumns = False
        Me.dgvParameter.AllowUserToResizeRows = False
        Me.dgvParameter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvParameter.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvParameter.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvParameter.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameter.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cDescription, Me.cParameter, Me.cValue, Me.cPicture, Me.cParameterNo, Me.cStepNo, Me.cSqlString, Me.cLowLimit, Me.cHighLimit, Me.cValueType})
        Me.dgvParameter.GridColor = System.Drawing.Color.LightGray
        Me.dgvParameter.Location = New System.Drawing.Point(7, 19)
        Me.dgvParameter.MultiSelect = False
        Me.dgvParameter.Name = "dgvParameter"
        Me.dgvParameter.RowHeadersVisible = False
        Me.dgvParameter.RowTemplate.Height = 44
        Me.dgvParameter.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvParameter.Size = New System.Drawing.Size(473, 359)
        Me.dgvParameter.TabIndex = 70
        '
        'cDescription
        '
        Me.cDescription.HeaderText = "Description"
        Me.cDescription.Name = "cDescription"
        Me.cDescription.ReadOnly = True
        Me.cDescription.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cParameter
        '
        Me.cParameter.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cParameter.HeaderText = "Parameter"
        Me.cParameter.Name = "cParameter"
        Me.cParameter.ReadOnly = True
        Me.cParameter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cParameter.Width = 61
        '
        'cValue
        '
        Me.cValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cValue.HeaderText = "Value"
        Me.cValue.Name = "cValue"
        Me.cValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cValue.Width = 40
        '
        'cPicture
        '
        Me.cPicture.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.cPicture.HeaderText = "Picture"
        Me.cPicture.Name = "cPicture"
        Me.cPicture.ReadOnly = True
        Me.cPicture.Width = 46
        '
        'cParameterNo
        '
        Me.cParameterNo.HeaderText = "ParameterNo"
        Me.cParameterNo.Name = "cParameterNo"
        Me.cParameterNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cParameterNo.Visible = False
        '
        'cStepNo
        '
        Me.cStepNo.HeaderText = "StepNo"
        Me.cStepNo.Name = "cStepNo"
        Me.cStepNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cStepNo.Visible = False
        '
        'cSqlString
        '
        Me.cSqlString.HeaderText = "SqlString"
        Me.cSqlString.Name = "cSqlString"
        Me.cSqlString.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cSqlString.Visible = False
        '
        'cLowLimit
        '
        Me.cLowLimit.HeaderText = "LowLimit"
        Me.cLowLimit.Name = "cLowLimit"
        Me.cLowLimit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cLowLimit.Visible = False
        '
        'cHighLimit
        '
        Me.cHighLimit.HeaderText = "HighLimit"
        Me.cHighLimit.Name = "cHighLimit"
        Me.cHighLimit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cHighLimit.Visible = False
        '
        'cValueType
        '
        Me.cValueType.HeaderText = "ValueType"
        Me.cValueType.Name = "cValueType"
        Me.cValueType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cValueType.Visible = False
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(60, 40)
        Me.txtQuantity.MaxLength = 2
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(18, 20)
        Me.txtQuantity.TabIndex = 77
        Me.txtQuantity.Text = "1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 76
        Me.Label7.Text = "Quantity:"
        '
        'cbPart
        '
        Me.cbPart.DisplayMember = "Company"
        Me.cbPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPart.FormattingEnabled = True
        Me.cbPart.Location = New System.Drawing.Point(40, 13)
        Me.cbPart.Name = "cbPart"
        Me.cbPart.Size = New System.Drawing.Size(154, 21)
        Me.cbPart.TabIndex = 73
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "Part:"
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(425, 508)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 81
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(344, 508)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 80
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 82
        Me.Label1.Text = "Type:"
        Me.Label1.Visible = False
        '
        'lParType
        '
        Me.lParType.AutoSize = True
        Me.lParType.Location = New System.Drawing.Point(57, 69)
        Me.lParType.Name = "lParType"
        Me.lParType.Size = New System.Drawing.Size(19, 13)
        Me.lParType.TabIndex = 83
        Me.lParType.Text = "00"
        Me.lParType.Visible = False
        '
        'NewCustomerPos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(512, 543)
        Me.Controls.Add(Me.lParType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.Controls.Add(Me.pbPart)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cbPart)
        Me.Controls.Add(Me.Label2)
        Me.Name = "NewCustomerPos"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "new position"
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.dgvParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Private WithEvents dgvParameter As System.Windows.Forms.DataGridView
    Friend WithEvents cDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cParameter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cPicture As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents cParameterNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cStepNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cSqlString As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cLowLimit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cHighLimit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cValueType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lParType As System.Windows.Forms.Label

End Class
