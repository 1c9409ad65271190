<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class getPart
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
        Me.components = New System.ComponentModel.Container
        Me.lvParts = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.cPart = New System.Windows.Forms.ColumnHeader
        Me.TimerLeave = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lvParts
        '
        Me.lvParts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.cPart})
        Me.lvParts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvParts.FullRowSelect = True
        Me.lvParts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvParts.HideSelection = False
        Me.lvParts.LabelWrap = False
        Me.lvParts.Location = New System.Drawing.Point(0, 0)
        Me.lvParts.MultiSelect = False
        Me.lvParts.Name = "lvParts"
        Me.lvParts.Size = New System.Drawing.Size(231, 137)
        Me.lvParts.TabIndex = 0
        Me.lvParts.UseCompatibleStateImageBehavior = False
        Me.lvParts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        '
        'cPart
        '
        Me.cPart.Text = "Part"
        Me.cPart.Width = 150
        '
        'TimerLeave
        '
        Me.TimerLeave.Enabled = True
        Me.TimerLeave.Interval = 10
        '
        'getPart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(231, 137)
        Me.Controls.Add(Me.lvParts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "getPart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvParts As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cPart As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimerLeave As System.Windows.Forms.Timer
End Class
