''' <summary>
''' About box: title, version, copyright and description of the program.
''' </summary>
Public Class MES4Info
    Inherits Form

    Public Sub New()
        Dim lblInfo As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(10)}
        lblInfo.Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString & vbCrLf &
            My.Application.Info.Copyright & vbCrLf & vbCrLf & My.Application.Info.Description
        ' DialogResult closes the form when it is shown with ShowDialog. The Click handler also
        ' closes it when it is shown with Show.
        Dim bttOk As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        AddHandler bttOk.Click, Sub() Close()
        ' The fill label is added before the bottom button, so the button is docked first and the
        ' label fills only the space above it.
        Controls.Add(lblInfo)
        Controls.Add(bttOk)
        Text = "Info"
        Icon = My.Resources.MES4
        ClientSize = New Size(320, 160)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
    End Sub
End Class
