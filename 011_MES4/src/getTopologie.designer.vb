<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class getTopologie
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
        Me.lvResourceTop = New System.Windows.Forms.ListView()
        Me.RscPos = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lvResourceTop
        '
        Me.lvResourceTop.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.RscPos})
        Me.lvResourceTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvResourceTop.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvResourceTop.HideSelection = False
        Me.lvResourceTop.Location = New System.Drawing.Point(0, 0)
        Me.lvResourceTop.MultiSelect = False
        Me.lvResourceTop.Name = "lvResourceTop"
        Me.lvResourceTop.Size = New System.Drawing.Size(321, 262)
        Me.lvResourceTop.TabIndex = 0
        Me.lvResourceTop.UseCompatibleStateImageBehavior = False
        Me.lvResourceTop.View = System.Windows.Forms.View.Details
        '
        'RscPos
        '
        Me.RscPos.Text = "Resource"
        Me.RscPos.Width = 300
        '
        'getTopologie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(321, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.lvResourceTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "getTopologie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "getTopologie"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvResourceTop As System.Windows.Forms.ListView
    Friend WithEvents RscPos As System.Windows.Forms.ColumnHeader

End Class
