<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupResOp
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
        Me.txtWorkingTime = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbOperation = New System.Windows.Forms.ComboBox()
        Me.lOffsetTime = New System.Windows.Forms.Label()
        Me.txtOffsetTime = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCompressedAir = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtElectricEnergy = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(326, 111)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 26
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(245, 111)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 25
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'txtWorkingTime
        '
        Me.txtWorkingTime.Location = New System.Drawing.Point(108, 40)
        Me.txtWorkingTime.Name = "txtWorkingTime"
        Me.txtWorkingTime.Size = New System.Drawing.Size(39, 20)
        Me.txtWorkingTime.TabIndex = 27
        Me.txtWorkingTime.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Working Time [s]:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Operation:"
        '
        'cbOperation
        '
        Me.cbOperation.DropDownHeight = 311
        Me.cbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOperation.IntegralHeight = False
        Me.cbOperation.Location = New System.Drawing.Point(74, 12)
        Me.cbOperation.Name = "cbOperation"
        Me.cbOperation.Size = New System.Drawing.Size(327, 21)
        Me.cbOperation.TabIndex = 30
        '
        'lOffsetTime
        '
        Me.lOffsetTime.AutoSize = True
        Me.lOffsetTime.Location = New System.Drawing.Point(165, 43)
        Me.lOffsetTime.Name = "lOffsetTime"
        Me.lOffsetTime.Size = New System.Drawing.Size(78, 13)
        Me.lOffsetTime.TabIndex = 34
        Me.lOffsetTime.Text = "Offset Time [s]:"
        '
        'txtOffsetTime
        '
        Me.txtOffsetTime.Location = New System.Drawing.Point(249, 40)
        Me.txtOffsetTime.Name = "txtOffsetTime"
        Me.txtOffsetTime.Size = New System.Drawing.Size(39, 20)
        Me.txtOffsetTime.TabIndex = 33
        Me.txtOffsetTime.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Compressed Air [mNl]:"
        '
        'txtCompressedAir
        '
        Me.txtCompressedAir.Location = New System.Drawing.Point(128, 89)
        Me.txtCompressedAir.Name = "txtCompressedAir"
        Me.txtCompressedAir.Size = New System.Drawing.Size(39, 20)
        Me.txtCompressedAir.TabIndex = 37
        Me.txtCompressedAir.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Electric Energy [mW]:"
        '
        'txtElectricEnergy
        '
        Me.txtElectricEnergy.Location = New System.Drawing.Point(127, 66)
        Me.txtElectricEnergy.Name = "txtElectricEnergy"
        Me.txtElectricEnergy.Size = New System.Drawing.Size(39, 20)
        Me.txtElectricEnergy.TabIndex = 35
        Me.txtElectricEnergy.Text = "0"
        '
        'SetupResOp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 146)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCompressedAir)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtElectricEnergy)
        Me.Controls.Add(Me.lOffsetTime)
        Me.Controls.Add(Me.txtOffsetTime)
        Me.Controls.Add(Me.cbOperation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtWorkingTime)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupResOp"
        Me.ShowIcon = False
        Me.Text = "Operation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents txtWorkingTime As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbOperation As System.Windows.Forms.ComboBox
    Friend WithEvents lOffsetTime As System.Windows.Forms.Label
    Friend WithEvents txtOffsetTime As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCompressedAir As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtElectricEnergy As System.Windows.Forms.TextBox
End Class
