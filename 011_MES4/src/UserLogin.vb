''' <summary>
''' Change of the user: picks a role of tblUserControl; OK sets Main.ActualUserRights to its
''' UserLevel.
''' </summary>
Public Class UserLogin
    Inherits Form

    Private ReadOnly cbUser As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents bttOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        LayoutDialog(Me, "Change User", New Size(260, 60), cbUser, bttOk, New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel})
    End Sub

    Private Sub UserLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim SqlCommand As New DbCommand
        ' The connection is open only for the query and is closed before the combo box is bound.
        SqlCommand.Open()
        cbUser.DataSource = SqlCommand.SqlCommand("SELECT * FROM tblUserControl ORDER BY UserLevel")
        SqlCommand.Close()
        ' The role name is shown, and the UserLevel is the selected value. Setting SelectedValue
        ' to the current rights preselects the matching role.
        cbUser.DisplayMember = "RoleName"
        cbUser.ValueMember = "UserLevel"
        cbUser.SelectedValue = Main.ActualUserRights
    End Sub

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        ' Only OK changes the rights. Cancel leaves ActualUserRights as it was.
        Main.ActualUserRights = CInt(cbUser.SelectedValue)
    End Sub
End Class
