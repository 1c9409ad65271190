''' <summary>
''' Saves the parameter list grid back to the database: the save button validates input, commits the
''' pending row edit, then writes every changed table in the dataset in one call.
''' </summary>
Public Class EditSqlParameter

    Private Sub TblSqlQueryParameterListBindingNavigatorSaveItem_Click(sender As Object, e As EventArgs)
        Me.Validate()
        Me.TblSqlQueryParameterListBindingSource.EndEdit()
        Me.TableAdapterManager.UpdateAll(Me.ZalleviaMESDataSet)

    End Sub

    Private Sub TblSqlQueryParameterListBindingNavigatorSaveItem_Click_1(sender As Object, e As EventArgs) Handles TblSqlQueryParameterListBindingNavigatorSaveItem.Click
        Me.Validate()
        ' The row being edited is committed into the dataset first, because otherwise UpdateAll
        ' would not see that last edit.
        Me.TblSqlQueryParameterListBindingSource.EndEdit()
        Me.TableAdapterManager.UpdateAll(Me.ZalleviaMESDataSet)

    End Sub

    Private Sub EditSqlParameter_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
