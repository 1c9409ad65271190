' Shows the shared message table from Main in a grid through a BindingSource and colours each row
' by the level held in its hidden fourth column: levels 0 and 1 are red and level 2 is yellow.
' Loading binds the table, sorts it by Time and scrolls to the last row. The reload method
' re-colours every row and scrolls back to the bottom. Clearing the log and activating the form
' both set Main.MessageCount to zero. Every handler except Activated swallows its exceptions.
Imports System.Windows.Forms

Public Class MessageLog
    Private bs As New BindingSource

    Private Sub MessageLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadData()
        Try

            If dgvMLog.Rows.Count > 0 Then
                ' An ascending sort on Time puts the latest entry in the last row, which the next
                ' lines select and scroll into view.
                bs.Sort = "Time"
                dgvMLog.CurrentRow.Selected = False
                ' Moving the current cell to column 0 of the last row selects that row.
                dgvMLog.CurrentCell = dgvMLog.Item(0, dgvMLog.Rows.Count - 1)
                dgvMLog.FirstDisplayedScrollingRowIndex = dgvMLog.Rows.Count - 1
            End If

        Catch ex As Exception
            'Exit gracefully
        End Try
    End Sub

    Private Sub LoadData()
        Try
            bs.DataSource = Main.dtMessages
            dgvMLog.DataSource = bs
            dgvMLog.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            ' Column 2 takes up whatever width the other columns leave.
            dgvMLog.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' Column 3 holds the level, which is hidden but is still read by the colouring code.
            dgvMLog.Columns(3).Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Public Sub reload()
        Try
            Dim objItem
            dgvMLog.Refresh()

            Dim row As DataGridViewRow
            For Each row In dgvMLog.Rows
                objItem = row.Cells(3).Value
                ' objItem is late bound, so a level stored as a number or as numeric text is
                ' compared as a number.
                If objItem = 0 OrElse objItem = 1 Then
                    row.DefaultCellStyle.BackColor = Color.Red
                    row.DefaultCellStyle.ForeColor = Color.Black
                ElseIf objItem = 2 Then
                    row.DefaultCellStyle.BackColor = Color.Yellow
                    row.DefaultCellStyle.ForeColor = Color.Black
                Else
                    ' Any other level keeps the colours the row already had.
                    row.DefaultCellStyle.BackColor = row.DefaultCellStyle.BackColor
                    row.DefaultCellStyle.ForeColor = row.DefaultCellStyle.ForeColor
                End If
            Next

            dgvMLog.ScrollBars = ScrollBars.None
            dgvMLog.ScrollBars = ScrollBars.Vertical

            ' Keeps the newest row in view after a reload.
            If dgvMLog.Rows.Count > 0 Then dgvMLog.FirstDisplayedScrollingRowIndex = dgvMLog.Rows.Count - 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvMLog_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgvMLog.CellFormatting
        'Format cells according to message type
        Try
            ' The RowIndex check skips the new-row placeholder, whose index equals bs.Count. The
            ' column check means the work is done once per row, when column 0 is formatted.
            If e.ColumnIndex <= 0 AndAlso e.RowIndex <> bs.Count Then
                dgvMLog.Columns(e.ColumnIndex).DefaultCellStyle.Format = Main.DateTimeFormat
                ' bs.List follows the sorted view, so the index matches the grid row.
                If bs.List(e.RowIndex)(3) = 0 Or bs.List(e.RowIndex)(3) = 1 Then
                    dgvMLog.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Red
                ElseIf bs.List(e.RowIndex)(3) = 2 Then
                    dgvMLog.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Yellow
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub bttClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttClear.Click
        Try
            Main.MessageCount = 0
            ' Clearing the bound table also empties the grid through the BindingSource.
            Main.dtMessages.Rows.Clear()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvMLog_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvMLog.SelectionChanged
        Dim _row As DataGridViewRow
        Dim _messageLevel As Integer
        Try

            If dgvMLog IsNot Nothing AndAlso dgvMLog.SelectedRows.Count > 0 Then

                _row = dgvMLog.SelectedRows(0)
                If _row IsNot Nothing Then
                    ' The text is converted implicitly to Integer.
                    _messageLevel = _row.Cells(3).Value.ToString()
                End If

                'clear previous selection color
                _row.DefaultCellStyle.SelectionBackColor = _row.DefaultCellStyle.BackColor
                _row.DefaultCellStyle.SelectionForeColor = _row.DefaultCellStyle.ForeColor

                ' The selection colour follows the level colour, so a selected row still shows its
                ' level. Any other level is selected as white.
                Select Case _messageLevel
                    Case 0, 1
                        _row.DefaultCellStyle.SelectionBackColor = Color.Red
                        _row.DefaultCellStyle.SelectionForeColor = Color.Black

                    Case 2
                        _row.DefaultCellStyle.SelectionBackColor = Color.Yellow
                        _row.DefaultCellStyle.SelectionForeColor = Color.Black

                    Case Else
                        _row.DefaultCellStyle.SelectionBackColor = Color.White
                        _row.DefaultCellStyle.SelectionForeColor = Color.Black

                End Select
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    Private Sub MessageLog_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Opening or focusing the form counts as reading the messages, so the counter is reset
        ' here as it is by Clear.
        Main.MessageCount = 0
    End Sub
End Class
