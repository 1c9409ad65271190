''' <summary>
''' Edits an SQL text (the value list of a parameter). SqlString holds the edited text after OK
''' and the text handed in after Cancel; an empty text removes the query.
''' </summary>
Public Class SetupParameterSelection
    Inherits Form

    Private ReadOnly txtSql As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .AcceptsReturn = True, .Font = New Font("Consolas", 9.0!)}
    Private WithEvents bttOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}

    Public Property SqlString As String

    Public Sub New(ByVal Sql As String)
        SqlString = Sql
        txtSql.Text = Sql
        LayoutDialog(Me, "SQL Selection", New Size(600, 300), txtSql, bttOk, New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel})
    End Sub

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        SqlString = txtSql.Text
    End Sub
End Class
