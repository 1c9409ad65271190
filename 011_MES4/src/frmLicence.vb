''' <summary>
''' Takes a licence key after the check failed; OK writes it to data.bin (Key.WriteLicence),
''' where the check reads it at the next start.
''' </summary>
Public Class frmLicence
    Inherits Form

    Friend ReadOnly txtKey As New TextBox With {.Dock = DockStyle.Top}
    Friend WithEvents bttOk As New Button With {.Text = "OK"}
    Private WithEvents bttCancel As New Button With {.Text = "Cancel"}

    Public Sub New()
        Dim pnlKey As New Panel With {.Padding = New Padding(6)}
        pnlKey.Controls.Add(txtKey)
        pnlKey.Controls.Add(New Label With {.Text = "Licence key:", .Dock = DockStyle.Top})
        LayoutDialog(Me, "MES4 Licence", New Size(420, 90), pnlKey, bttOk, bttCancel)
        Icon = My.Resources.MES4
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        Dim LicenceKey As New Key
        LicenceKey.WriteLicence(txtKey.Text.Trim)
        Close()
    End Sub

    Private Sub bttCancel_Click(sender As Object, e As EventArgs) Handles bttCancel.Click
        Close()
    End Sub
End Class
