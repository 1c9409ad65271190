' Opens MES4 as a level-0 user and checks, one view after another, that the controls for changing
' data are disabled: generic orders, buffers, current orders and a carrier in the utilities. First
' it inserts a throwaway order with one planned position, so the current-orders view has a
' position whose context menu can be read. The Finally block removes that order whether or not an
' assertion fails. Every access to a form goes through W.Run, which hands back the value its
' function returns.
Imports MES4.Tests.MainWindow

''' <summary>
''' The views opened by a user of the lowest level (0, read only): what it may not change stays locked.
''' </summary>
Public Class UserRightsTests
    <Fact>
    Public Sub ReadOnlyUserGetsNoEditingControls()
        ' A current order whose position 1 is planned (state 1), the state in which a step is started.
        Dim ONo As Integer = NextONo()
        ' NextONo supplies the order number, and the order is enabled with state 1 so that it can
        ' show among the current orders.
        Sql("INSERT INTO tblOrder (ONo, PlanedStart, CNo, State, Enabled) VALUES (" & ONo & ", Now(), 0, 1, True)")
        Sql("INSERT INTO tblOrderPos (ONo, OPos, WPNo, StepNo, State, PNo) VALUES (" & ONo & ", 1, 1, 10, 1, 10)")
        Try
            ' The argument 0 is the user level under test; Using closes the window before the
            ' Finally block deletes the rows.
            Using W As New MainWindow(0)
                Dim GenericOrder As Boolean() = W.Run(Function()
                                                          W.Form.SetGenericOrdersToolStripMenuItem.PerformClick()
                                                          Dim Editor As MES4.GenericOrders = MES4.My.MyProject.Forms.GenericOrders
                                                          ' With node 1 under node 1 selected, Edit and Delete
                                                          ' are judged with an order chosen, not only as the
                                                          ' form opens.
                                                          Editor.tvAutoOrders.SelectedNode = Editor.tvAutoOrders.Nodes("1").Nodes("1")
                                                          Return {Editor.bttEdit.Enabled, Editor.bttDelOrder.Enabled}
                                                      End Function)
                Assert.Equal({False, False}, GenericOrder)

                ' Load and Save of the buffer, on opening and with a buffer selected.
                W.OpenNode("Buffers")
                Dim Buffer As Boolean() = W.Run(Function()
                                                    Dim Buffers As MES4.ShowBuffer = MES4.My.MyProject.Forms.ShowBuffer
                                                    Dim Opened As Boolean() = {Buffers.bttLoad.Enabled, Buffers.bttSave.Enabled}
                                                    Buffers.tvBuffers.SelectedNode = Buffers.tvBuffers.Nodes("1").Nodes("1")
                                                    ' Opened keeps the two states read before the
                                                    ' selection and the rest come after it, giving four
                                                    ' values: Load and Save on opening, then Load and
                                                    ' Save with buffer 1/1 selected.
                                                    Return Opened.Concat({Buffers.bttLoad.Enabled, Buffers.bttSave.Enabled}).ToArray()
                                                End Function)
                Assert.Equal({False, False, False, False}, Buffer)

                ' Start Step (and Reset Position) in the menu of the position.
                W.OpenNode("ActualOrders")
                Dim Actual As MES4.ShowActualOrders = W.Run(Function() MES4.My.MyProject.Forms.ShowActualOrders)
                ' The view fills its tree after it opens, so the test polls until the order's
                ' node, keyed by its number as text, is there; the string is the failure message.
                WaitFor(Function() W.Run(Function() Actual.tvOrder.Nodes.ContainsKey(CStr(ONo))), "the order is not among the current orders")
                Dim Position As Boolean() = W.Run(Function()
                                                      Dim Order As TreeNode = Actual.tvOrder.Nodes(CStr(ONo))
                                                      Order.Expand()
                                                      ' A click two pixels inside the bounds of position 1
                                                      ' right-clicks that node, which raises cmTreeView
                                                      ' for it; the menu is closed again and its items'
                                                      ' Enabled values are read.
                                                      RightClick(Actual.tvOrder, Order.Nodes("1").Bounds.X + 2, Order.Nodes("1").Bounds.Y + 2)
                                                      Actual.cmTreeView.Close()
                                                      Return {Actual.StartStepToolStripMenuItem.Enabled, Actual.ResetPositionToolStripMenuItem.Enabled}
                                                  End Function)
                Assert.Equal({False, False}, Position)

                ' Edit in the menu of a carrier.
                W.OpenNode("UtilitiesShow")
                Dim CarrierEdit As Boolean = W.Run(Function()
                                                       Dim Utilities As MES4.ShowUtilities = MES4.My.MyProject.Forms.ShowUtilities
                                                       ' Selecting node 92 under node 10 puts a carrier row
                                                       ' in the grid, whose first cell is then
                                                       ' right-clicked to reach the row menu.
                                                       Utilities.tvUtilitys.SelectedNode = Utilities.tvUtilitys.Nodes("10").Nodes("92")
                                                       Dim Cell As Drawing.Rectangle = Utilities.dgvUtility.GetCellDisplayRectangle(0, 0, False)
                                                       RightClick(Utilities.dgvUtility, Cell.X + 2, Cell.Y + 2)
                                                       Return Utilities.EditToolStripMenuItem1.Enabled
                                                   End Function)
                Assert.False(CarrierEdit)
                ' No message box may have come up during any of the steps above.
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' Positions are deleted before the order they belong to.
            Sql("DELETE FROM tblOrderPos WHERE ONo = " & ONo)
            Sql("DELETE FROM tblOrder WHERE ONo = " & ONo)
        End Try
    End Sub
End Class
