Public Class DbEditor
    Dim Db As New DbCommand
    Dim dtSourceDgv As DataTable
    Private Sub DbEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Db.Open()
        Dim dtTables As DataTable = Db.getTables()
        Db.Close()
        Try
            ' System tables are left out of the list so they cannot be opened for editing.
            For Each tabrow As DataRow In dtTables.Select("TABLE_TYPE <> 'SYSTEM TABLE'")
                lsTables.Items.Add(tabrow("TABLE_NAME"))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub lsTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsTables.SelectedIndexChanged
        Cursor.Current = Cursors.WaitCursor
        Dim tabelle As String = lsTables.SelectedItem.ToString

        Db.Open()
        dtSourceDgv = Db.SqlCommand("SELECT * FROM " & tabelle)
        Db.Close()
        ' Grid edits go into dtSourceDgv, which the Write button sends back using the same SELECT
        ' on the selected table. Mono sizes each column as it is bound, before the new-row line
        ' has its cell, so the columns are sized once all are bound.
        dgvTable.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        dgvTable.DataSource = dtSourceDgv
        dgvTable.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub bttWriteDB_Click(sender As Object, e As EventArgs) Handles bttWriteDB.Click
        If lsTables.SelectedItem IsNot Nothing Then Db.WriteChanges(dtSourceDgv, "SELECT * FROM " & lsTables.SelectedItem.ToString)
    End Sub
End Class
