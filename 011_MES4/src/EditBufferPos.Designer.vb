<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditBufferPos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditBufferPos))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBufPos = New System.Windows.Forms.TextBox()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbPart = New System.Windows.Forms.ComboBox()
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.txtPalletID = New System.Windows.Forms.TextBox()
        Me.lPalletID = New System.Windows.Forms.Label()
        Me.txtBoxID = New System.Windows.Forms.TextBox()
        Me.lBoxId = New System.Windows.Forms.Label()
        Me.lMessage = New System.Windows.Forms.Label()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Position:"
        '
        'txtBufPos
        '
        Me.txtBufPos.Enabled = False
        Me.txtBufPos.Location = New System.Drawing.Point(65, 6)
        Me.txtBufPos.Name = "txtBufPos"
        Me.txtBufPos.Size = New System.Drawing.Size(45, 20)
        Me.txtBufPos.TabIndex = 1
        '
        'pbPart
        '
        Me.pbPart.Location = New System.Drawing.Point(12, 68)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(334, 202)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 2
        Me.pbPart.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Part:"
        '
        'cbPart
        '
        Me.cbPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPart.FormattingEnabled = True
        Me.cbPart.Location = New System.Drawing.Point(65, 31)
        Me.cbPart.Name = "cbPart"
        Me.cbPart.Size = New System.Drawing.Size(146, 21)
        Me.cbPart.TabIndex = 4
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(271, 288)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 28
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(190, 288)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 27
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'txtPalletID
        '
        Me.txtPalletID.Location = New System.Drawing.Point(301, 6)
        Me.txtPalletID.Name = "txtPalletID"
        Me.txtPalletID.Size = New System.Drawing.Size(45, 20)
        Me.txtPalletID.TabIndex = 30
        Me.txtPalletID.Text = "0"
        Me.txtPalletID.Visible = False
        '
        'lPalletID
        '
        Me.lPalletID.AutoSize = True
        Me.lPalletID.Location = New System.Drawing.Point(248, 9)
        Me.lPalletID.Name = "lPalletID"
        Me.lPalletID.Size = New System.Drawing.Size(47, 13)
        Me.lPalletID.TabIndex = 29
        Me.lPalletID.Text = "PalletID:"
        Me.lPalletID.Visible = False
        '
        'txtBoxID
        '
        Me.txtBoxID.Location = New System.Drawing.Point(301, 31)
        Me.txtBoxID.Name = "txtBoxID"
        Me.txtBoxID.Size = New System.Drawing.Size(45, 20)
        Me.txtBoxID.TabIndex = 32
        Me.txtBoxID.Text = "0"
        Me.txtBoxID.Visible = False
        '
        'lBoxId
        '
        Me.lBoxId.AutoSize = True
        Me.lBoxId.Location = New System.Drawing.Point(248, 34)
        Me.lBoxId.Name = "lBoxId"
        Me.lBoxId.Size = New System.Drawing.Size(39, 13)
        Me.lBoxId.TabIndex = 31
        Me.lBoxId.Text = "BoxID:"
        Me.lBoxId.Visible = False
        '
        'lMessage
        '
        Me.lMessage.AutoSize = True
        Me.lMessage.Location = New System.Drawing.Point(20, 158)
        Me.lMessage.Name = "lMessage"
        Me.lMessage.Size = New System.Drawing.Size(317, 26)
        Me.lMessage.TabIndex = 33
        Me.lMessage.Text = "To the selected group contains more than one part number (PNo)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you want to selec" & _
    "t one type of part for all please select."
        Me.lMessage.Visible = False
        '
        'EditBufferPos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 323)
        Me.Controls.Add(Me.lMessage)
        Me.Controls.Add(Me.txtBoxID)
        Me.Controls.Add(Me.lBoxId)
        Me.Controls.Add(Me.txtPalletID)
        Me.Controls.Add(Me.lPalletID)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.Controls.Add(Me.cbPart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pbPart)
        Me.Controls.Add(Me.txtBufPos)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditBufferPos"
        Me.Text = "Edit"
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtBufPos As System.Windows.Forms.TextBox
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbPart As System.Windows.Forms.ComboBox
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents txtPalletID As System.Windows.Forms.TextBox
    Friend WithEvents lPalletID As System.Windows.Forms.Label
    Friend WithEvents txtBoxID As System.Windows.Forms.TextBox
    Friend WithEvents lBoxId As System.Windows.Forms.Label
    Friend WithEvents lMessage As System.Windows.Forms.Label
End Class
