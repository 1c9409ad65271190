''' <summary>
''' Lists stored SQL queries in a grid, saves grid edits to the database, and opens an editor dialog
''' for query cells, passing the text and its parameter through shared fields.
''' </summary>
Public Class EditSqlQuery

    ''' <summary>
    ''' Shared so the editor dialog can read and replace it; the result is copied back only on OK.
    ''' </summary>
    Public Shared Query As String
    Public Shared QueryParameter As Integer

    Private Sub TblSqlQueryBindingNavigatorSaveItem_Click(sender As System.Object, e As System.EventArgs) Handles TblSqlQueryBindingNavigatorSaveItem.Click
        ' Commits pending cell edits before UpdateAll writes changes.
        Me.Validate()
        Me.TblSqlQueryBindingSource.EndEdit()
        Me.TableAdapterManager.UpdateAll(Me.ZalleviaMESDataSet)
    End Sub

    Private Sub dgvSqlQuery_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSqlQuery.CellClick
        ' select SQL Query
        Dim rows As Integer
        ' Only column 3 cells open the editor.
        If dgvSqlQuery.SelectedCells(0).ColumnIndex = 3 Then
            rows = dgvSqlQuery.SelectedCells(0).RowIndex
            ' The parameter comes from column 4 of the clicked row.
            QueryParameter = CType(dgvSqlQuery.Rows(rows).Cells(4).Value, Integer)
            Query = dgvSqlQuery.SelectedCells(0).Value.ToString
            SqlQueryEditor.ShowDialog()
            If SqlQueryEditor.DialogResult = DialogResult.OK Then
                dgvSqlQuery.SelectedCells(0).Value = Query
            End If
        End If
    End Sub

End Class
