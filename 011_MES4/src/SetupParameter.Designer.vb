<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupParameter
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
        Me.bttCancel = New System.Windows.Forms.Button()
        Me.bttOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtLowLimit = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtHighLimit = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbValue = New System.Windows.Forms.ComboBox()
        Me.bttEditSelection = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbValueType = New System.Windows.Forms.ComboBox()
        Me.chbInternal = New System.Windows.Forms.CheckBox()
        Me.chkValueList = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'bttCancel
        '
        Me.bttCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttCancel.Location = New System.Drawing.Point(370, 202)
        Me.bttCancel.Name = "bttCancel"
        Me.bttCancel.Size = New System.Drawing.Size(75, 23)
        Me.bttCancel.TabIndex = 28
        Me.bttCancel.Text = "Cancel"
        Me.bttCancel.UseVisualStyleBackColor = True
        '
        'bttOk
        '
        Me.bttOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttOk.Location = New System.Drawing.Point(289, 202)
        Me.bttOk.Name = "bttOk"
        Me.bttOk.Size = New System.Drawing.Size(75, 23)
        Me.bttOk.TabIndex = 27
        Me.bttOk.Text = "Ok"
        Me.bttOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Description:"
        '
        'cbType
        '
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.FormattingEnabled = True
        Me.cbType.Location = New System.Drawing.Point(103, 98)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(121, 21)
        Me.cbType.TabIndex = 30
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(103, 20)
        Me.txtDescription.MaxLength = 40
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(253, 20)
        Me.txtDescription.TabIndex = 31
        '
        'txtLowLimit
        '
        Me.txtLowLimit.Location = New System.Drawing.Point(103, 46)
        Me.txtLowLimit.Name = "txtLowLimit"
        Me.txtLowLimit.Size = New System.Drawing.Size(63, 20)
        Me.txtLowLimit.TabIndex = 33
        Me.txtLowLimit.Text = "0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(51, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Low limit:"
        '
        'txtHighLimit
        '
        Me.txtHighLimit.Location = New System.Drawing.Point(103, 72)
        Me.txtHighLimit.Name = "txtHighLimit"
        Me.txtHighLimit.Size = New System.Drawing.Size(63, 20)
        Me.txtHighLimit.TabIndex = 35
        Me.txtHighLimit.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(47, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "High limit:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Parameter type:"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(103, 152)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(63, 20)
        Me.txtValue.TabIndex = 38
        Me.txtValue.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(61, 157)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 13)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Value:"
        '
        'cbValue
        '
        Me.cbValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbValue.FormattingEnabled = True
        Me.cbValue.Location = New System.Drawing.Point(103, 152)
        Me.cbValue.Name = "cbValue"
        Me.cbValue.Size = New System.Drawing.Size(121, 21)
        Me.cbValue.TabIndex = 39
        '
        'bttEditSelection
        '
        Me.bttEditSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bttEditSelection.Location = New System.Drawing.Point(317, 150)
        Me.bttEditSelection.Name = "bttEditSelection"
        Me.bttEditSelection.Size = New System.Drawing.Size(75, 23)
        Me.bttEditSelection.TabIndex = 40
        Me.bttEditSelection.Text = "Edit "
        Me.bttEditSelection.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Internal use as:"
        '
        'cbValueType
        '
        Me.cbValueType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbValueType.FormattingEnabled = True
        Me.cbValueType.Location = New System.Drawing.Point(103, 125)
        Me.cbValueType.Name = "cbValueType"
        Me.cbValueType.Size = New System.Drawing.Size(121, 21)
        Me.cbValueType.TabIndex = 41
        '
        'chbInternal
        '
        Me.chbInternal.AutoSize = True
        Me.chbInternal.Location = New System.Drawing.Point(362, 23)
        Me.chbInternal.Name = "chbInternal"
        Me.chbInternal.Size = New System.Drawing.Size(80, 17)
        Me.chbInternal.TabIndex = 43
        Me.chbInternal.Text = "internal use"
        Me.chbInternal.UseVisualStyleBackColor = True
        '
        'chkValueList
        '
        Me.chkValueList.AutoSize = True
        Me.chkValueList.Location = New System.Drawing.Point(230, 154)
        Me.chkValueList.Name = "chkValueList"
        Me.chkValueList.Size = New System.Drawing.Size(81, 17)
        Me.chkValueList.TabIndex = 44
        Me.chkValueList.Text = "value as list"
        Me.chkValueList.UseVisualStyleBackColor = True
        '
        'SetupParameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 237)
        Me.Controls.Add(Me.chkValueList)
        Me.Controls.Add(Me.chbInternal)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbValueType)
        Me.Controls.Add(Me.bttEditSelection)
        Me.Controls.Add(Me.cbValue)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtHighLimit)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtLowLimit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bttCancel)
        Me.Controls.Add(Me.bttOk)
        Me.Name = "SetupParameter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Parameter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bttCancel As System.Windows.Forms.Button
    Friend WithEvents bttOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtLowLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtHighLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbValue As System.Windows.Forms.ComboBox
    Friend WithEvents bttEditSelection As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbValueType As System.Windows.Forms.ComboBox
    Friend WithEvents chbInternal As System.Windows.Forms.CheckBox
    Friend WithEvents chkValueList As System.Windows.Forms.CheckBox
End Class
