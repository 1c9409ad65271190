<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditUtility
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditUtility))
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.cbPart = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pbPart = New System.Windows.Forms.PictureBox()
        Me.txtPos = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtOPos = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtONo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(222, 302)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 46
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(141, 302)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 45
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'cbPart
        '
        Me.cbPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPart.FormattingEnabled = True
        Me.cbPart.Location = New System.Drawing.Point(65, 84)
        Me.cbPart.Name = "cbPart"
        Me.cbPart.Size = New System.Drawing.Size(146, 21)
        Me.cbPart.TabIndex = 44
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Part:"
        '
        'pbPart
        '
        Me.pbPart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbPart.Location = New System.Drawing.Point(12, 115)
        Me.pbPart.Name = "pbPart"
        Me.pbPart.Size = New System.Drawing.Size(285, 181)
        Me.pbPart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbPart.TabIndex = 42
        Me.pbPart.TabStop = False
        '
        'txtPos
        '
        Me.txtPos.Enabled = False
        Me.txtPos.Location = New System.Drawing.Point(65, 6)
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(45, 20)
        Me.txtPos.TabIndex = 41
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Position:"
        '
        'txtOPos
        '
        Me.txtOPos.Location = New System.Drawing.Point(65, 58)
        Me.txtOPos.Name = "txtOPos"
        Me.txtOPos.Size = New System.Drawing.Size(82, 20)
        Me.txtOPos.TabIndex = 54
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "OPos:"
        '
        'txtONo
        '
        Me.txtONo.Location = New System.Drawing.Point(65, 32)
        Me.txtONo.Name = "txtONo"
        Me.txtONo.Size = New System.Drawing.Size(82, 20)
        Me.txtONo.TabIndex = 52
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "ONo:"
        '
        'EditUtility
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(309, 337)
        Me.Controls.Add(Me.txtOPos)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtONo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.Controls.Add(Me.cbPart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pbPart)
        Me.Controls.Add(Me.txtPos)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditUtility"
        Me.Text = "Edit"
        CType(Me.pbPart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents cbPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pbPart As System.Windows.Forms.PictureBox
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOPos As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtONo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
