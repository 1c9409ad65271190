Imports MES4.Tests.MainWindow

''' <summary>
''' Buffers and utilities through Main: the buffer dialog, the buffer view with its watch window
''' and position editor, the utilities view and their configuration.
''' </summary>
Public Class BufferTests
    ''' <summary>The cell at Column of the row of the grid where Found holds, right-clicked.</summary>
    Private Shared Sub RightClickRow(ByVal Grid As DataGridView, ByVal Found As Func(Of DataGridViewRow, Boolean), Optional ByVal Column As Integer = 0)
        Dim Cell As Drawing.Rectangle = Grid.GetCellDisplayRectangle(Column, Grid.Rows.Cast(Of DataGridViewRow).First(Found).Index, False)
        RightClick(Grid, Cell.X + 2, Cell.Y + 2)
    End Sub

    <Fact>
    Public Sub SetupBufferOkWithEmptyNumbersGivesZero()
        Using W As New MainWindow
            Dim Taken As Integer() = W.Run(Function()
                                               Dim Positions As New DataTable
                                               For Each Name As String In {"BufNo", "BufPos", "Type", "Zone", "PNoGroup"}
                                                   Positions.Columns.Add(Name, GetType(Integer))
                                               Next
                                               Dim Ok = Function(BufferNo As String, BeltNo As String) As Integer()
                                                            Using Dialog As New MES4.SetupBuffer(3, "Output", 10, Positions, 2)
                                                                Dialog.Show()
                                                                Dialog.txtBufferNo.Text = BufferNo
                                                                Dialog.txtBeltNo.Text = BeltNo
                                                                Dialog.bttOk.PerformClick()
                                                                Return {Dialog.BufferNo, Dialog.BeltNo}
                                                            End Using
                                                        End Function
                                               Return Ok("", "2").Concat(Ok("3", "")).ToArray()
                                           End Function)
            ' Buffer number 0: the caller keeps its buffers as they were; no belt number: belt 0.
            Assert.Equal({0, 2, 3, 0}, Taken)
            Assert.Empty(W.Boxes)
        End Using
    End Sub
End Class
