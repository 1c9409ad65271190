' Tests of order handling in the MES4 application, run through a MainWindow test harness. Each
' test opens W, acts on the program's forms through W.Run, answers the next dialog through the
' handler set in W.Dialog, and checks the results in the database with Sql. W.Dialog has to be set
' before the click that opens the dialog. PlanOrder is the shared helper: it reads the configured
' next order number before saving, and the tests then look up rows under that number. Tests that
' seed rows or change definitions undo them in Finally blocks. Most tests end by expecting W.Boxes
' to be empty.
Imports MES4.Tests.MainWindow

''' <summary>
''' Orders made through Main's windows and menus: new customer and production orders, planned,
''' numbered, released and shown among the current orders; a parameter or a tool picked in the picker;
''' a position's quantity cleared; the planned resources' Gantt; planned orders deleted and exported;
''' the disposition; the cyclic generic orders.
''' </summary>
Public Class OrderTests
    ''' <summary>Deletes the orders that have positions of this work plan (made by the test that owns it).</summary>
    Private Shared Sub DeleteOrdersOf(ByVal WPNo As Integer)
        ' DISTINCT is needed because an order has several positions of the same work plan; without
        ' it, DeleteOrder would be called once per position for the same order.
        For Each Order As DataRow In Sql("SELECT DISTINCT ONo FROM tblOrderPos WHERE WPNo = " & WPNo).Rows
            DeleteOrder(CInt(Order("ONo")))
        Next
    End Sub

    ''' <summary>Adds a position of two parts through the position dialog (where Edit changes its parameters) and plans the order.</summary>
    Private Shared Function PlanOrder(ByVal W As MainWindow, ByVal Node As String, ByVal PNo As Integer, Optional ByVal Edit As Action(Of Form) = Nothing) As Integer
        ' OpenNode opens the order window of that tree node. The handler stored next in W.Dialog
        ' answers the position dialog that bttAddPosition opens inside W.Run below.
        W.OpenNode(Node)
        W.Dialog = Sub(Dialog)
                       Dim Part As ComboBox = CType(Dialog.Controls.Find("cbPart", True)(0), ComboBox)
                       Part.SelectedValue = PNo
                       ' Edit runs after the part is picked and before the quantity and Ok, so it
                       ' works on the dialog with that part already chosen.
                       If Edit IsNot Nothing Then Edit(Dialog)
                       ' A quantity of 2 yields two order positions, as the tests show: part 20
                       ' gives two tblOrderPos rows with PNo 20 each.
                       Dialog.Controls.Find("txtQuantity", True)(0).Text = "2"
                       CType(Dialog.Controls.Find("bttOk", True)(0), Button).PerformClick()
                   End Sub
        Return W.Run(Function()
                         Dim OrderForm As Form = W.Form.ActiveMdiChild
                         ' nextONo is read before bttCreateOrder because saving advances it;
                         ' reading it afterwards would return the following order's number.
                         Dim ONo As Integer = CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                         CType(OrderForm.Controls.Find("bttAddPosition", True)(0), Button).PerformClick()
                         CType(OrderForm.Controls.Find("bttCreateOrder", True)(0), Button).PerformClick()
                         Return ONo
                     End Function)
    End Function

    <Fact>
    Public Sub NewCustomerAndProductionOrdersArePlannedReleasedAndShownAsCurrentOrders()
        Using W As New MainWindow
            Dim CustomerOrder As Integer = PlanOrder(W, "CustomerOrder", 20)
            Dim ProductionOrder As Integer = PlanOrder(W, "ProdOrder", 10)
            For Each Order As Integer In {CustomerOrder, ProductionOrder}
                ' A saved but unreleased order has Enabled False; this is what marks it as
                ' planned.
                Assert.False(CBool(Sql("SELECT Enabled FROM tblOrder WHERE ONo = " & Order).Rows(0)("Enabled")))
                Assert.Equal(2, Sql("SELECT OPos FROM tblOrderPos WHERE ONo = " & Order).Rows.Count)
            Next
            ' Two positions of part 20, joined with spaces, give "20 20".
            Assert.Equal("20 20", String.Join(" ", Sql("SELECT PNo FROM tblOrderPos WHERE ONo = " & CustomerOrder).Rows.Cast(Of DataRow).Select(Function(r) r("PNo"))))

            W.OpenNode("PlanedOrders")
            Dim Planned As TreeView = W.Run(Function() CType(W.Form.ActiveMdiChild.Controls.Find("tvOrder", True)(0), TreeView))
            ' The planned orders tree keys its top-level nodes by the order number as text.
            Assert.True(W.Run(Function() Planned.Nodes.ContainsKey(CStr(CustomerOrder)) AndAlso Planned.Nodes.ContainsKey(CStr(ProductionOrder))))
            ' bttWriteOrder releases the planned orders; the next query expects both orders to be
            ' Enabled afterwards.
            W.Run(Sub() CType(W.Form.ActiveMdiChild.Controls.Find("bttWriteOrder", True)(0), Button).PerformClick())
            Assert.Equal(2, Sql("SELECT ONo FROM tblOrder WHERE Enabled = True AND (ONo = " & CustomerOrder & " OR ONo = " & ProductionOrder & ")").Rows.Count)

            W.OpenNode("ActualOrders")
            Dim Current As TreeView = W.Run(Function() CType(W.Form.ActiveMdiChild.Controls.Find("tvOrder", True)(0), TreeView))
            ' WaitFor keeps polling the tree until both order keys appear, and fails with the
            ' given message if they do not.
            WaitFor(Function() W.Run(Function() Current.Nodes.ContainsKey(CStr(CustomerOrder)) AndAlso Current.Nodes.ContainsKey(CStr(ProductionOrder))), "the orders are not among the current orders")
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub NewOrdersInARowGetConsecutiveNumbers()
        ' Three orders are saved one after another. The order window is closed after each one, so
        ' the next OpenNode starts on a fresh form.
        Using W As New MainWindow
            Dim Orders As New List(Of Integer)
            For Each Node As String In {"CustomerOrder", "ProdOrder", "CustomerOrder"}
                ' Production orders take part 10 and customer orders part 20, as in the other
                ' tests.
                Orders.Add(PlanOrder(W, Node, If(Node = "ProdOrder", 10, 20)))
                W.Run(Sub() W.Form.ActiveMdiChild.Close())
            Next
            ' Both order types share one counter. If the first order gets 500, the next two get
            ' 501 and 502, whatever their type.
            Assert.Equal({Orders(0), Orders(0) + 1, Orders(0) + 2}, Orders)
            For Each Order As Integer In Orders
                Assert.Equal(2, Sql("SELECT OPos FROM tblOrderPos WHERE ONo = " & Order).Rows.Count)
            Next
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub NewOrderThatFitsBeforeTheBusyTimesKeepsItsStart()
        ' An order keeps the store busy in an hour, twice with a gap between; a new order started now leaves the store long before.
        Dim Busy As Integer = NextONo()
        ' The busy times are built an hour ahead: Times holds From plus 0, 5, 10 and 20 minutes,
        ' formatted as quoted SQL date literals.
        Dim From As Date = Now.AddHours(1)
        Dim Times As String() = {From, From.AddMinutes(5), From.AddMinutes(10), From.AddMinutes(20)}.Select(Function(t) "'" & t.ToString("yyyy-MM-dd HH:mm:ss") & "'").ToArray()
        ' The busy order spans Times(0) to Times(3) and stays disabled, so it only occupies
        ' planning time.
        Sql("INSERT INTO tblOrder (ONo, PlanedStart, PlanedEnd, State, Enabled) VALUES (" & Busy & ", " & Times(0) & ", " & Times(3) & ", 0, False)")
        For OPos As Integer = 1 To 2
            ' OPos * 2 - 2 and OPos * 2 - 1 give position 1 the span Times(0) to Times(1) (0 to 5
            ' minutes) and position 2 the span Times(2) to Times(3) (10 to 20 minutes). This
            ' leaves a gap from 5 to 10 minutes on resource 1.
            Sql("INSERT INTO tblOrderPos (ONo, OPos, PlanedStart, PlanedEnd, WPNo, StepNo, ResourceID, OpNo, PNo) VALUES (" & Busy & ", " & OPos & ", " & Times(OPos * 2 - 2) & ", " & Times(OPos * 2 - 1) & ", 3, 10, 1, 211, 1)")
            ' Each position gets a matching first step on resource 1 with the same span, so
            ' step-level planning sees the same busy times.
            Sql("INSERT INTO tblStep (WPNo, StepNo, ONo, OPos, OpNo, FirstStep, ResourceID, PlanedStart, PlanedEnd) VALUES (3, 10, " & Busy & ", " & OPos & ", 211, True, 1, " & Times(OPos * 2 - 2) & ", " & Times(OPos * 2 - 1) & ")")
        Next
        Dim ONo As Integer
        Try
            Using W As New MainWindow
                ' In the order window, and in the production order window (its order saved).
                Dim Start As Date = W.Run(Function()
                                              ' ShowFormByName opens SetNewOrder. The test then
                                              ' works on the project's default instance of that
                                              ' form, picks part 10, and reads the start date that
                                              ' is proposed for it.
                                              W.Form.ShowFormByName("SetNewOrder", 600, 800, 0, 0)
                                              Dim Order As MES4.SetNewOrder = MES4.My.MyProject.Forms.SetNewOrder
                                              Order.cbPart.SelectedValue = 10
                                              Dim Planned As Date = Order.dtPlanedStart.Value
                                              Order.Close()
                                              Return Planned
                                          End Function)
                ' A start before From means the proposed start was not pushed behind the busy
                ' times.
                Assert.True(Start < From, Start.ToString())
                ONo = PlanOrder(W, "ProdOrder", 10)
                ' The same check is repeated on the start that the saved production order got in
                ' tblOrder.
                Start = CDate(Sql("SELECT PlanedStart FROM tblOrder WHERE ONo = " & ONo).Rows(0)("PlanedStart"))
                Assert.True(Start < From, Start.ToString())
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' The Finally deletes the busy order even if an assertion failed. ONo stays 0 when
            ' PlanOrder was not reached, hence the guard.
            DeleteOrder(Busy)
            If ONo > 0 Then DeleteOrder(ONo)
        End Try
    End Sub

    <Fact>
    Public Sub StartedAndPlannedOrdersLeaveTheNextNumberInTheConfiguration()
        ' Config.xml keeps the number the next order gets, for the next start of the program.
        Dim Orders As New List(Of Integer)
        Try
            Using W As New MainWindow
                ' There are four cases: each node type saved once with bttCreateActiveOrder and
                ' once with bttCreateOrder. Each entry holds the node and the button, separated by
                ' a space.
                For Each Save As String In {"CustomerOrder bttCreateActiveOrder", "CustomerOrder bttCreateOrder", "ProdOrder bttCreateActiveOrder", "ProdOrder bttCreateOrder"}
                    W.OpenNode(Save.Split(" "c)(0))
                    ' This handler picks only the part and clicks Ok, leaving the dialog's other
                    ' fields as they are.
                    W.Dialog = Sub(Dialog)
                                   CType(Dialog.Controls.Find("cbPart", True)(0), ComboBox).SelectedValue = If(Save.StartsWith("Prod"), 10, 20)
                                   CType(Dialog.Controls.Find("bttOk", True)(0), Button).PerformClick()
                               End Sub
                    Orders.Add(W.Run(Function()
                                         Dim OrderForm As Form = W.Form.ActiveMdiChild
                                         ' The number is read before the save, as in PlanOrder.
                                         ' The order window is closed afterwards so the next node
                                         ' opens anew.
                                         Dim ONo As Integer = CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                                         CType(OrderForm.Controls.Find("bttAddPosition", True)(0), Button).PerformClick()
                                         CType(OrderForm.Controls.Find(Save.Split(" "c)(1), True)(0), Button).PerformClick()
                                         OrderForm.Close()
                                         Return ONo
                                     End Function))
                    Dim Saved As New MES4.dsConfig
                    ' A fresh dsConfig is read from the file, so the check sees what was written
                    ' to disk, not the in-memory table.
                    Saved.ReadXml("Configuration/Config.xml")
                    ' If the order just saved is 500, the file must hold 501 as the next number.
                    Assert.Equal(Orders.Last() + 1, CInt(Saved.Tables("ConfigONo").Rows(0)("nextONo")))
                Next
                ' All four saves, whichever button was used, must have created an order row.
                Assert.Equal(4, Sql("SELECT ONo FROM tblOrder WHERE ONo IN (" & String.Join(", ", Orders) & ")").Rows.Count)
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' Orders holds only the numbers collected so far, so an early failure deletes just the
            ' orders that were already made.
            For Each ONo As Integer In Orders
                DeleteOrder(ONo)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub OrderMadeWithoutParametersIsStoredDisabledWhenAskedTo()
        Dim Order As Integer
        Try
            Using W As New MainWindow
                Order = W.Run(Function()
                                  ' InitTablesForOrders is called on the new Functions object
                                  ' before createOrderWithOutParameters, inside W.Run. The number
                                  ' is read first, as in PlanOrder.
                                  Dim Orders As New MES4.Functions
                                  Orders.InitTablesForOrders()
                                  Dim ONo As Integer = CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                                  Orders.createOrderWithOutParameters(10, 1, 1, False)
                                  Return ONo
                              End Function)
                ' The last argument, False, is the request under test: the stored order must have
                ' Enabled False.
                Assert.False(CBool(Sql("SELECT Enabled FROM tblOrder WHERE ONo = " & Order).Rows(0)("Enabled")))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            DeleteOrder(Order)
        End Try
    End Sub

    <Fact>
    Public Sub DeletedPositionLeavesTheOtherPositionsNumbered()
        ' Part 19's work plan 9 has a sub order (operation 1010, run by no resource): position 1 of work plan 3
        ' (delivery), as sub position n * 100 + 1 of its position n.
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (9, 'Housing with its blank delivered', 1, 'Sub', 0, 19)")
        Sql("INSERT INTO tblParts (PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES (19, 3, 'Housing delivered', '', 9, 0, 0, 0, 1)")
        Sql("INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES (9, 10, 'Deliver blank', 1010, 0, 1, 0, 0, 5, 0, 0, 0)")
        Sql("INSERT INTO tblOperationParameter (OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, ValueType, StringLength) VALUES (1010, 1, 'Work plan', 1, 0, 999, 1, 0, 1, 0), (1010, 2, 'Part', 1, 0, 999, 1, 0, 1, 0), (1010, 3, 'Position', 1, 0, 99, 1, 0, 1, 0)")
        ' Step 10 of work plan 9 gets the values 3, 0 and 1 for parameters 1 to 3. These match the
        ' sub order described above: work plan 3, no part, position 1.
        Sql("INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType) VALUES (9, 10, 1, 3, 1), (9, 10, 2, 0, 1), (9, 10, 3, 1, 1)")
        ' Resource 0 is given operation 1010 with all times and energies at zero, so the step has
        ' a resource operation.
        Sql("INSERT INTO tblResourceOperation (ResourceID, OpNo, WorkingTime, OffsetTime, ElectricEnergy, CompressedAir) VALUES (0, 1010, 0, 0, 0, 0)")
        Dim ONo As Integer
        Try
            Using W As New MainWindow
                W.Run(Sub() W.Form.ShowFormByName("SetNewOrder", 600, 800, 0, 0))
                ' The default instance is fetched after ShowFormByName, so it is the form that is
                ' being shown.
                Dim Order As MES4.SetNewOrder = W.Run(Function() MES4.My.MyProject.Forms.SetNewOrder)
                ' Position 1 housings drilled, position 2 no part yet; position 1 deleted.
                Dim Positions As String() = W.Run(Function()
                                                       Order.cbPart.SelectedValue = 10
                                                       Order.bttAddPosition.PerformClick()
                                                       Order.tvOrder.SelectedNode = Order.tvOrder.Nodes(0)
                                                       Order.bttDelPos.PerformClick()
                                                       ' The tree's top-level node texts have the form
                                                       ' "number | part".
                                                       Return Order.tvOrder.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
                                                   End Function)
                ' After position 1 is deleted, the former position 2 is renumbered to 1 and still
                ' shows no part.
                Assert.Equal({"1 | nothing"}, Positions)

                ' Positions 1 and 3 part 19 with their sub positions 101 and 301, position 2 housings drilled;
                ' position 1 deleted.
                Positions = W.Run(Function()
                                      Order.Close()
                                      ' After Close, the default instance returns a new form. It
                                      ' is fetched before the form is shown again so that Order
                                      ' refers to it.
                                      Order = MES4.My.MyProject.Forms.SetNewOrder
                                      W.Form.ShowFormByName("SetNewOrder", 600, 800, 0, 0)
                                      For Each OPos As Integer In {1, 2, 3}
                                          ' The window starts with one position, so a new position
                                          ' is added only for positions 2 and 3.
                                          If OPos > 1 Then Order.bttAddPosition.PerformClick()
                                          Order.cbPart.SelectedValue = If(OPos = 2, 10, 19)
                                          ' Leaving the box writes the part to the position.
                                          Order.cbPart.DataBindings("SelectedValue").WriteValue()
                                      Next
                                      Order.tvOrder.SelectedNode = Order.tvOrder.Nodes(0)
                                      Order.bttDelPos.PerformClick()
                                      Return Order.tvOrder.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
                                  End Function)
                ' After position 1 is deleted, part 10 moves from 2 to 1 and part 19 from 3 to 2.
                ' Only top-level nodes are counted, so sub positions are not in this list.
                Assert.Equal({"1 | Housing drilled", "2 | Housing delivered"}, Positions)
                ' Saved, position 2 has its sub position 201 and no other.
                ONo = W.Run(Function()
                                Dim Saved As Integer = CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                                Order.bttCreateOrder.PerformClick()
                                Return Saved
                            End Function)
                ' Each row is written as OPos/MainOPos, so "201/2" is the sub position 2 * 100 + 1
                ' pointing to main position 2. Neither 101 nor 301 may be left over from before
                ' the renumbering.
                Assert.Equal("1/0 2/0 201/2", String.Join(" ", Sql("SELECT OPos, MainOPos FROM tblOrderPos WHERE ONo = " & ONo & " ORDER BY OPos").Rows.Cast(Of DataRow).Select(Function(r) r("OPos") & "/" & r("MainOPos"))))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' Rows that depend on the definitions go first: the order, then resource operation,
            ' step parameters, operation parameters, steps, part and work plan.
            If ONo > 0 Then DeleteOrder(ONo)
            Sql("DELETE FROM tblResourceOperation WHERE OpNo = 1010")
            Sql("DELETE FROM tblStepParameterDef WHERE WPNo = 9")
            Sql("DELETE FROM tblOperationParameter WHERE OpNo = 1010")
            Sql("DELETE FROM tblStepDef WHERE WPNo = 9")
            Sql("DELETE FROM tblParts WHERE PNo = 19")
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 9")
        End Try
    End Sub

    <Fact>
    Public Sub DepthPickedInThePickerIsThePositionsParameter()
        ' The customer's drilling depth is picked from the depths drilled before.
        Sql("UPDATE tblStepParameterDef SET QueryChooseParameter = 'SELECT DISTINCT Parameter AS ValueMember, Parameter AS DisplayMember FROM tblFinStepParameter WHERE ParameterNo = 1 ORDER BY Parameter' WHERE WPNo = 2")
        Try
            Using W As New MainWindow
                Dim Picked As Integer
                Dim ONo As Integer = PlanOrder(W, "CustomerOrder", 20,
                    Sub(Dialog)
                        ' A click on the depth's value opens the picker; picking closes it.
                        Dim Parameters As DataGridView = CType(Dialog.Controls.Find("dgvParameter", True)(0), DataGridView)
                        ' OnCellClick is not public, so it is invoked through reflection to raise
                        ' a click on cell column 2, row 0 of the parameter grid.
                        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Parameters, {New DataGridViewCellEventArgs(2, 0)})
                        ' Single requires exactly one open picker, which also fails the test if
                        ' the click opened none.
                        Dim Picker As MES4.getPart = Application.OpenForms.OfType(Of MES4.getPart)().Single()
                        ' The query sorts in ascending order, so the last list item is the deepest
                        ' depth.
                        Dim Deepest As ListViewItem = Picker.lvParts.Items(Picker.lvParts.Items.Count - 1)
                        Picked = CInt(Deepest.SubItems(1).Text)
                        Deepest.Selected = True
                        ' Selecting an item is expected to close and dispose the picker on its
                        ' own.
                        Assert.True(Picker.IsDisposed)
                    End Sub)
                ' Both positions of the quantity-2 order must carry the picked depth as step 20's
                ' parameter.
                Assert.Equal({Picked, Picked}, Sql("SELECT Parameter FROM tblStepParameter WHERE ONo = " & ONo & " AND StepNo = 20").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Parameter"))))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' The query is reset to NULL even if the test failed.
            Sql("UPDATE tblStepParameterDef SET QueryChooseParameter = NULL WHERE WPNo = 2")
        End Try
    End Sub

    <Fact>
    Public Sub ToolWithoutPictureIsTakenFromThePicker()
        ' The depth is offered as a tool (value type 3) picked from the operations: no part has the number 510,
        ' so the tool has no picture.
        Sql("UPDATE tblOperationParameter SET ValueType = 3 WHERE OpNo = 510 AND ParameterNo = 1")
        Sql("UPDATE tblStepParameterDef SET QueryChooseParameter = 'SELECT OpNo AS ValueMember, Description AS DisplayMember FROM tblOperation WHERE OpNo = 510' WHERE WPNo = 2")
        Try
            Using W As New MainWindow
                Dim Closed As Boolean
                Dim ONo As Integer = PlanOrder(W, "CustomerOrder", 20,
                    Sub(Dialog)
                        Dim Parameters As DataGridView = CType(Dialog.Controls.Find("dgvParameter", True)(0), DataGridView)
                        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Parameters, {New DataGridViewCellEventArgs(2, 0)})
                        Dim Picker As MES4.getPart = Application.OpenForms.OfType(Of MES4.getPart)().Single()
                        Picker.lvParts.Items(0).Selected = True
                        ' Closed is captured before any cleanup. If the picker is still open, it
                        ' is closed here so the dialog can continue and the assertion below
                        ' reports the failure.
                        Closed = Picker.IsDisposed
                        If Not Closed Then Picker.Close()
                    End Sub)
                Assert.True(Closed, "the picker stays open")
                ' The tool's operation number, 510, is stored as the parameter of both positions.
                Assert.Equal({510, 510}, Sql("SELECT Parameter FROM tblStepParameter WHERE ONo = " & ONo & " AND StepNo = 20").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Parameter"))))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            Sql("UPDATE tblStepParameterDef SET QueryChooseParameter = NULL WHERE WPNo = 2")
            ' Both changed definitions are restored, the value type back to 1.
            Sql("UPDATE tblOperationParameter SET ValueType = 1 WHERE OpNo = 510 AND ParameterNo = 1")
        End Try
    End Sub

    <Fact>
    Public Sub PositionWithTheQuantityClearedAddsNothing()
        ' Ok with the quantity box cleared adds no position, as Cancel does.
        Using W As New MainWindow
            ' The same check runs for both order types.
            For Each Node As String In {"ProdOrder", "CustomerOrder"}
                Dim Thrown As Exception = Nothing
                W.OpenNode(Node)
                W.Dialog = Sub(Dialog)
                               ' An exception thrown by Ok is caught here and kept. The dialog is
                               ' then closed so that W.Run returns, and the assertion below
                               ' reports the exception.
                               Try
                                   Dialog.Controls.Find("txtQuantity", True)(0).Text = ""
                                   CType(Dialog.Controls.Find("bttOk", True)(0), Button).PerformClick()
                               Catch ex As Exception
                                   Thrown = ex
                                   Dialog.Close()
                               End Try
                           End Sub
                ' Zero top-level nodes after the add means the dialog's Ok added no position.
                Assert.Equal(0, W.Run(Function()
                                          Dim OrderForm As Form = W.Form.ActiveMdiChild
                                          CType(OrderForm.Controls.Find("bttAddPosition", True)(0), Button).PerformClick()
                                          Return CType(OrderForm.Controls.Find("tvOrder", True)(0), TreeView).Nodes.Count
                                      End Function))
                Assert.Null(Thrown)
                ' The order window is closed before the next node is opened.
                W.Run(Sub() W.Form.ActiveMdiChild.Close())
            Next
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub PlannedResourcesGanttShowsWithNoStepPlanned()
        ' The orders other tests left open are deleted: no step is planned.
        For Each Table As String In {"tblStepParameter", "tblStep", "tblOrderPos", "tblOrder"}
            ' Child tables are emptied before tblOrder. Rows with ONo 0 or below are kept.
            Sql("DELETE FROM " & Table & " WHERE ONo > 0")
        Next
        Using W As New MainWindow
            ' Shown as planning's Gantt button (hidden in its window) shows it.
            Assert.True(W.Run(Function()
                                  ' The form's default instance is shown directly, because the
                                  ' button that opens it is hidden. Visible is read before the
                                  ' form is closed again.
                                  Dim Gantt As MES4.PlanedResourcesGantt = MES4.My.MyProject.Forms.PlanedResourcesGantt
                                  Gantt.Show()
                                  Dim Shown As Boolean = Gantt.Visible
                                  Gantt.Close()
                                  Return Shown
                              End Function))
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub PlanningListsTheProductionOrdersPositions()
        Using W As New MainWindow
            Dim ONo As Integer = PlanOrder(W, "ProdOrder", 10)
            W.OpenNode("PlanedOrders")
            Dim Listed As Object() = Nothing
            W.Dialog = Sub(Dialog)
                           Dim Planning As MES4.PlanningOrders = CType(Dialog, MES4.PlanningOrders)
                           ' The handler collects the ONo of each grid row and then cancels, so
                           ' planning leaves the orders unchanged.
                           Listed = Planning.dgvOrdersPos.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("ONo").Value).ToArray()
                           Planning.bttCancel.PerformClick()
                       End Sub
            W.Run(Sub() MES4.My.MyProject.Forms.ShowPlanedOrders.bttPlanPos.PerformClick())
            ' The quantity of 2 gives two positions, so this order must appear in exactly two
            ' rows.
            Assert.Equal(2, Listed.Count(Function(o) CInt(o) = ONo))
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub PlanningAPositionLaterMovesTheOrdersEnd()
        Dim ONo As Integer
        Try
            Using W As New MainWindow
                ONo = PlanOrder(W, "ProdOrder", 10)
                W.OpenNode("PlanedOrders")
                ' The order's last position starts a day later: its start picker changed, then Ok.
                W.Dialog = Sub(Dialog)
                               Dim Planning As MES4.PlanningOrders = CType(Dialog, MES4.PlanningOrders)
                               ' Last picks the grid row of this order that comes last, which is
                               ' taken as its last position. Setting CurrentCell selects that row.
                               Planning.dgvOrdersPos.CurrentCell = Planning.dgvOrdersPos.Rows.Cast(Of DataGridViewRow).Last(Function(r) CInt(r.Cells("ONo").Value) = ONo).Cells("ONo")
                               ' Focus is moved to the date picker before the change and to Ok
                               ' before the click, as a user's focus would move.
                               Planning.ActiveControl = Planning.dtPlanedStart
                               Planning.dtPlanedStart.Value = Planning.dtPlanedStart.Value.AddDays(1)
                               Planning.ActiveControl = Planning.bttOk
                               Planning.bttOk.PerformClick()
                           End Sub
                ' The order's end is read before planning, as the baseline.
                Dim Before As Date = CDate(Sql("SELECT PlanedEnd FROM tblOrder WHERE ONo = " & ONo).Rows(0)("PlanedEnd"))
                W.Run(Sub() MES4.My.MyProject.Forms.ShowPlanedOrders.bttPlanPos.PerformClick())
                Dim LastEnd As Date = CDate(Sql("SELECT Max(PlanedEnd) AS LastEnd FROM tblOrderPos WHERE ONo = " & ONo).Rows(0)("LastEnd"))
                Assert.True(LastEnd > Before, "the position did not move")
                ' The moved position must end after the old order end, and the order's end must
                ' follow it to the latest position end, Max(PlanedEnd).
                Assert.Equal(LastEnd, CDate(Sql("SELECT PlanedEnd FROM tblOrder WHERE ONo = " & ONo).Rows(0)("PlanedEnd")))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' ONo is 0 if PlanOrder was not reached.
            DeleteOrder(ONo)
        End Try
    End Sub

    ''' <summary>
    ''' The picture is given as an SQL literal: a path in quotes, or NULL.
    ''' </summary>
    <Theory, InlineData("'Pictures/Default/Empty.png'"), InlineData("NULL")>
    Public Sub BoxDetailsOpenFromTheDetailsMenuOfAnOrder(ByVal Picture As String)
        Using W As New MainWindow
            Dim ONo As Integer = PlanOrder(W, "ProdOrder", 10)
            ' Its first position lies in box 1 of the box part 91, with this picture (NULL: the default one).
            Sql("UPDATE tblBoxPos SET ONo = " & ONo & ", OPos = 1 WHERE BoxPNo = 91 AND BoxId = 1 AND BoxPos = 1")
            Sql("UPDATE tblParts SET Picture = " & Picture & " WHERE PNo = 91")
            Try
                W.OpenNode("PlanedOrders")
                W.Run(Sub()
                          Dim Planned As MES4.ShowPlanedOrders = MES4.My.MyProject.Forms.ShowPlanedOrders
                          Dim Node As TreeNode = Planned.tvOrder.Nodes(CStr(ONo))
                          ' The right click lands two pixels inside the node's bounds, then the
                          ' details menu item is clicked.
                          RightClick(Planned.tvOrder, Node.Bounds.X + 2, Node.Bounds.Y + 2)
                          Planned.ShowDetailsToolStripMenuItem.PerformClick()
                          ' The details show position 1 with its box; a right click on the box's text box opens its menu.
                          Dim Details As MES4.ShowOrderDetails = W.Form.MdiChildren.OfType(Of MES4.ShowOrderDetails)().Single()
                          RightClick(Details.txtPallet, 2, 2)
                          ' The details' text box uses a classic ContextMenu, and its first item
                          ' is checked.
                          Dim Item As MenuItem = Details.txtPallet.ContextMenu.MenuItems(0)
                          ' Text and Enabled are compared together as strings.
                          Assert.Equal({"Details", "True"}, {Item.Text, CStr(Item.Enabled)})
                          Item.PerformClick()
                      End Sub)
                ' They show box 1 of the box part 91 with its four positions.
                Dim Box As MES4.ShowUtilitiDetails = W.Run(Function() W.Form.MdiChildren.OfType(Of MES4.ShowUtilitiDetails)().Single())
                ' The four values are the part number, the window title, the row count (four
                ' positions) and whether a picture is loaded. The NULL case must still load one.
                Assert.Equal({"91", "Box No.: 1", "4", "True"}, W.Run(Function() {Box.txtPNo.Text, Box.Text, CStr(Box.dgvPositions.Rows.Count), CStr(Box.PictureBox1.Image IsNot Nothing)}))
                Assert.Empty(W.Boxes)
            Finally
                ' Every slot of box 1 is cleared, not just slot 1, and part 91's picture path is
                ' restored.
                Sql("UPDATE tblBoxPos SET ONo = 0, OPos = 0 WHERE BoxPNo = 91 AND BoxId = 1")
                Sql("UPDATE tblParts SET Picture = 'Pictures/Default/Empty.png' WHERE PNo = 91")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OrderDetailsReleaseThePictureOfThePositionShownBefore()
        Using W As New MainWindow
            Dim ONo As Integer = PlanOrder(W, "ProdOrder", 10)
            Try
                W.OpenNode("PlanedOrders")
                ' The details open on position 1; position 2 selected, then position 1 again.
                Dim Released As Boolean() = W.Run(Function()
                                                      Dim Planned As MES4.ShowPlanedOrders = MES4.My.MyProject.Forms.ShowPlanedOrders
                                                      Dim Node As TreeNode = Planned.tvOrder.Nodes(CStr(ONo))
                                                      RightClick(Planned.tvOrder, Node.Bounds.X + 2, Node.Bounds.Y + 2)
                                                      Planned.ShowDetailsToolStripMenuItem.PerformClick()
                                                      Dim Details As MES4.ShowOrderDetails = W.Form.MdiChildren.OfType(Of MES4.ShowOrderDetails)().Single()
                                                      ' The first entry is the image shown when the
                                                      ' details open on position 1.
                                                      Dim Pictures As New List(Of Drawing.Image) From {Details.pbPart.Image}
                                                      For Each OPos As String In {"2", "1"}
                                                          Details.tvPos.SelectedNode = Details.tvPos.Nodes(CStr(ONo)).Nodes(OPos)
                                                          Pictures.Add(Details.pbPart.Image)
                                                      Next
                                                      ' A released picture has no size any more.
                                                      Return Pictures.Select(Function(Picture)
                                                                                 Try
                                                                                     ' Reading Width on a disposed GDI+ Image throws
                                                                                     ' ArgumentException, which the Catch below also
                                                                                     ' counts as released.
                                                                                     Return Picture.Width = 0
                                                                                 Catch ex As ArgumentException
                                                                                     Return True
                                                                                 End Try
                                                                             End Function).ToArray()
                                                  End Function)
                ' The image shown at opening and the one of position 2 were replaced and must be
                ' released. The image now shown must still be live.
                Assert.Equal({True, True, False}, Released)
                Assert.Empty(W.Boxes)
            Finally
                DeleteOrder(ONo)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAllPlannedOrdersLeavesNoPosition()
        Using W As New MainWindow
            Dim ONo As Integer = PlanOrder(W, "ProdOrder", 10)
            W.OpenNode("PlanedOrders")
            ' After the bttReload click, the checks below expect the order and its positions to be
            ' gone.
            W.Run(Sub() CType(W.Form.ActiveMdiChild.Controls.Find("bttReload", True)(0), Button).PerformClick())
            Assert.Equal(0, Sql("SELECT ONo FROM tblOrder WHERE ONo = " & ONo).Rows.Count)
            Assert.Equal(0, Sql("SELECT OPos FROM tblOrderPos WHERE ONo = " & ONo).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PlannedOrdersAreExportedAsCsv()
        Using W As New MainWindow
            Dim ONo As Integer = PlanOrder(W, "CustomerOrder", 20)
            W.OpenNode("PlanedOrders")
            ' The export goes to a file in W.Folder. AnswerFileDialogs gives that name as the
            ' dialog's answer.
            Dim FileName As String = Path.Combine(W.Folder, "OrderPos.csv")
            W.Run(Sub()
                      Dim Planned As MES4.ShowPlanedOrders = MES4.My.MyProject.Forms.ShowPlanedOrders
                      W.AnswerFileDialogs(FileName, Planned.sfdExport)
                      ' The CSV type picked (the dialog keeps the type picked last).
                      Planned.sfdExport.FilterIndex = 2
                      Planned.bttExport.PerformClick()
                  End Sub)
            ' Splitting on both CR and LF with RemoveEmptyEntries removes CRLF line ends without
            ' leaving blank lines.
            Dim Lines As String() = File.ReadAllText(FileName).Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' The header row lists the fields, separated by semicolons.
            Assert.Equal("ONo;OPos;CNo;PNo;MainOPos;TimeStamp", Lines(0))
            ' The two positions of the order must each produce one line that starts with "ONo;".
            Assert.Equal(2, Lines.Count(Function(l) l.StartsWith(ONo & ";")))
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    ''' <summary>The planned orders exported as XML and imported again, one position without resource and one step without error step.</summary>
    <Fact>
    Public Sub PlannedOrdersAreExportedAndImportedAsXmlWithEmptyFields()
        Using W As New MainWindow
            Dim ONo As Integer = PlanOrder(W, "ProdOrder", 10)
            ' Position 2 loses its resource, and step 10 of position 1 loses its error step, so
            ' the export contains empty fields.
            Sql("UPDATE tblOrderPos SET ResourceID = NULL WHERE ONo = " & ONo & " AND OPos = 2")
            Sql("UPDATE tblStep SET ErrorStepNo = NULL WHERE ONo = " & ONo & " AND OPos = 1 AND StepNo = 10")
            ' Rows counts the rows of the three tables under one condition and joins the counts
            ' with spaces; counts of 2, 3 and 4 would give "2 3 4".
            Dim Rows = Function(Where As String) String.Join(" ", {"tblOrderPos", "tblStep", "tblStepParameter"}.Select(Function(Table) Sql("SELECT ONo FROM " & Table & " WHERE " & Where).Rows.Count))
            ' The counts cover every disabled order and are taken before the import.
            Dim Exported As String = Rows("ONo IN (SELECT ONo FROM tblOrder WHERE Enabled = False)")
            W.OpenNode("PlanedOrders")
            Dim FileName As String = Path.Combine(W.Folder, "OrderPos.xml")
            Dim Imported As Integer() = W.Run(Function()
                                                  Dim Planned As MES4.ShowPlanedOrders = MES4.My.MyProject.Forms.ShowPlanedOrders
                                                  W.AnswerFileDialogs(FileName, Planned.sfdExport, Planned.ofdImport)
                                                  Planned.sfdExport.FilterIndex = 1
                                                  Planned.bttExport.PerformClick()
                                                  ' First is read after the export and before the
                                                  ' import, so the imported orders take the numbers
                                                  ' from First up to nextONo - 1.
                                                  Dim First As Integer = CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                                                  Planned.ofdImport.FilterIndex = 1
                                                  Planned.bttImport.PerformClick()
                                                  ' If First is 600 and nextONo is 603 after the
                                                  ' import, Range gives 600, 601 and 602.
                                                  Return Enumerable.Range(First, CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo")) - First).ToArray()
                                              End Function)
            Try
                ' Equal counts mean every exported position, step and step parameter came back,
                ' including the rows with NULL fields.
                Assert.Equal(Exported, Rows("ONo IN (" & String.Join(", ", Imported) & ")"))
                Assert.Empty(W.Boxes)
            Finally
                ' The imported orders and the original one are deleted.
                For Each Order As Integer In Imported.Concat({ONo})
                    DeleteOrder(Order)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StepWithoutResourceOperationIsWrittenWithoutEnergy()
        ' Work plan 91 drills (resource 2: 0.8 a second for 120 s) and then stores by hand (no resource, no operation).
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (91, 'Drill, store by hand', 1, 'By hand', 0, 10)")
        ' Step 20 names resource 0, so it has no resource operation to take energy from.
        Sql("INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES (91, 10, 'Drill', 510, 20, 1, 0, 0, 1, 2, 0, 0), (91, 20, 'Store by hand', 211, 0, 0, 0, 0, 1, 0, 0, 0)")
        Dim ONo As Integer = NextONo()
        Try
            Using W As New MainWindow
                W.Run(Sub()
                          Dim Orders As New MES4.OrderManagement
                          Orders.InitOrderManagement()
                          ' The tables for work plan 91 are built, timed from now and written
                          ' under ONo, all inside one W.Run.
                          Orders.WriteOrders(Orders.CalculateTimes(Orders.GetTablesForPNo(0, 91, 1, 1), Now), False, ONo, Now, Now)
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            ' Ordered by StepNo, the drilling step must get 0.8 * 120 = 96, and the step without a
            ' resource operation must get 0.
            Assert.Equal(New Double() {96, 0}, Sql("SELECT ElectricEnergyCalc FROM tblStep WHERE ONo = " & ONo & " ORDER BY StepNo").Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("ElectricEnergyCalc"))))
        Finally
            DeleteOrder(ONo)
            Sql("DELETE FROM tblStepDef WHERE WPNo = 91")
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 91")
        End Try
    End Sub

    <Fact>
    Public Sub DispositionMakesTheOrdersItsDemandNeeds()
        ' Housing covers (part 11, work plan 4) are kept at a safety stock of 2 by production orders.
        DeleteOrdersOf(4)
        Using W As New MainWindow
            W.Run(Sub() W.Form.DispositionToolStripMenuItem.PerformClick())
            Dim Positions As DataTable = Sql("SELECT tblOrderPos.ONo, tblOrder.Enabled FROM tblOrderPos INNER JOIN tblOrder ON tblOrderPos.ONo = tblOrder.ONo WHERE PNo = 11")
            ' With the seed's safety stock of 2 and lot size 1, the run must make two positions of
            ' part 11, saved as planned (disabled).
            Assert.Equal(2, Positions.Rows.Count)
            Assert.False(CBool(Positions.Rows(0)("Enabled")))
            ' Its demand is met now: a second run orders nothing more.
            W.Run(Sub() W.Form.DispositionToolStripMenuItem.PerformClick())
            ' After the second run the count must still be 2.
            Assert.Equal(2, Sql("SELECT ONo FROM tblOrderPos WHERE PNo = 11").Rows.Count)
            Assert.Empty(W.Boxes)
        End Using
        DeleteOrdersOf(4)
    End Sub

    <Fact>
    Public Sub DispositionOrdersWholeLotsOfTheNeed()
        ' A safety stock of 7 housing covers in lots of 5 takes two lots; then the 10 on order cover it (a need of -3).
        DeleteOrdersOf(4)
        ' Safety stock 7 and lot size 5: 7 / 5 rounded up gives 2 lots, so 10 positions.
        Sql("UPDATE tblParts SET SafetyStock = 7, LotSize = 5 WHERE PNo = 11")
        Try
            Using W As New MainWindow
                For Each Pass As Integer In {1, 2}
                    W.Run(Sub() W.Form.DispositionToolStripMenuItem.PerformClick())
                    ' Both passes must leave 10 positions. On the second pass, the 10 on order
                    ' cover the 7, a need of 7 - 10 = -3.
                    Assert.Equal(10, Sql("SELECT ONo FROM tblOrderPos WHERE PNo = 11").Rows.Count)
                Next
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' The seed values 2 and 1 are restored.
            Sql("UPDATE tblParts SET SafetyStock = 2, LotSize = 1 WHERE PNo = 11")
            DeleteOrdersOf(4)
        End Try
    End Sub

    <Fact>
    Public Sub GenericOrdersOnMakeTheCyclicOrdersAndOffStopThem()
        ' The cyclic rule keeps 3 or more housing blanks (work plan 3) in store or on order, refilling to 4;
        ' the store holds 2.
        DeleteOrdersOf(3)
        Using W As New MainWindow
            ' The menu item toggles the rules: the first click must leave no inactive rule, the
            ' second no active one.
            W.Run(Sub() W.Form.GenericOrdersActiveToolStripMenuItem.PerformClick())
            Assert.Equal(0, Sql("SELECT ID FROM tblAutomaticOrder WHERE Active = False").Rows.Count)
            ' The store holds 2 and the rule refills to 4, so 4 - 2 = 2 positions of work plan 3
            ' are expected.
            WaitFor(Function() Sql("SELECT OPos FROM tblOrderPos WHERE WPNo = 3").Rows.Count = 2, "no cyclic order")
            W.Run(Sub() W.Form.GenericOrdersActiveToolStripMenuItem.PerformClick())
            Assert.Equal(0, Sql("SELECT ID FROM tblAutomaticOrder WHERE Active = True").Rows.Count)
            Assert.Empty(W.Boxes)
        End Using
        DeleteOrdersOf(3)
    End Sub

    <Fact>
    Public Sub GenericOrderRuleIsSavedWithItsWorkPlan()
        ' Rule 1 refills the store with housing blanks by work plan 3 (a delivery), one of the types the editor offers.
        Try
            Using W As New MainWindow
                W.Run(Sub()
                          W.Form.SetGenericOrdersToolStripMenuItem.PerformClick()
                          Dim Editor As MES4.GenericOrders = MES4.My.MyProject.Forms.GenericOrders
                          ' Rules are nested under their type: node "1" of type 1 holds rule 1. It
                          ' is edited and saved unchanged.
                          Editor.tvAutoOrders.SelectedNode = Editor.tvAutoOrders.Nodes("1").Nodes("1")
                          Editor.bttEdit.PerformClick()
                          Editor.bttSave.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            ' The saved rule must keep work plan 3.
            Assert.Equal(3, CInt(Sql("SELECT WPNo FROM tblAutomaticOrder WHERE ID = 1").Rows(0)("WPNo")))
        Finally
            ' The editor saves a rule of a work plan with part 0 (the work plan's part is made); the seed names the part.
            Sql("UPDATE tblAutomaticOrder SET PNo = 1 WHERE ID = 1")
        End Try
    End Sub

    <Fact>
    Public Sub GenericOrderRuleWithoutWorkPlanOrPartIsSavedWithNeither()
        ' Rule 3 (a request) names neither a work plan nor a part; rule 1, shown before it, names work plan 3.
        Sql("INSERT INTO tblAutomaticOrder (ID, ResourceID, PNo, MClass, MNo, WPNo, BufNo, Description, AutoOrderType, ResourceIdSend, PNoChk) VALUES (3, 1, 0, 101, 1, 0, 1, 'Request only', 2, 1, 1)")
        Try
            Using W As New MainWindow
                W.Run(Sub()
                          W.Form.SetGenericOrdersToolStripMenuItem.PerformClick()
                          Dim Editor As MES4.GenericOrders = MES4.My.MyProject.Forms.GenericOrders
                          Editor.tvAutoOrders.SelectedNode = Editor.tvAutoOrders.Nodes("1").Nodes("1")
                          ' Rule 1 is selected first, so the editor has shown work plan 3 when
                          ' rule 3 is opened. The save must not carry it over.
                          Editor.tvAutoOrders.SelectedNode = Editor.tvAutoOrders.Nodes("2").Nodes("3")
                          Editor.bttEdit.PerformClick()
                          Editor.bttSave.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            Dim Rule As DataRow = Sql("SELECT WPNo, PNo FROM tblAutomaticOrder WHERE ID = 3").Rows(0)
            ' Both fields must stay 0.
            Assert.Equal({0, 0}, {CInt(Rule("WPNo")), CInt(Rule("PNo"))})
        Finally
            Sql("DELETE FROM tblAutomaticOrder WHERE ID = 3")
        End Try
    End Sub

    ''' <summary>
    ''' The task handling shows the error of a sub order step (operation 1010) that lacks its position parameter, and
    ''' its pass goes on: a position that starts its run again (operation 1120) is put back on its first step.
    ''' </summary>
    <Fact>
    Public Sub SubOrderStepWithoutItsPositionShowsTheErrorAndThePassGoesOn()
        Dim ONo As Integer = NextONo()
        ' The order is seeded directly, already enabled and in state 1.
        Sql("INSERT INTO tblOrder (ONo, State, Enabled) VALUES (" & ONo & ", 1, True)")
        ' Position 1 runs operation 1010 on work plan 90, and position 2 runs operation 1120 at
        ' step 20.
        Sql("INSERT INTO tblOrderPos (ONo, OPos, PlanedStart, WPNo, StepNo, State, ResourceID, OpNo) VALUES (" & ONo & ", 1, Now(), 90, 10, 1, 0, 1010), (" & ONo & ", 2, Now(), 90, 20, 1, 0, 1120)")
        ' Position 1 gets parameters 1 and 2 but no parameter 3, the position, for its sub order
        ' step.
        Sql("INSERT INTO tblStepParameter (WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES (90, 10, " & ONo & ", 1, 1, 3), (90, 10, " & ONo & ", 1, 2, 0)")
        ' Position 2's first step is step 10, with operation 100. A position put back on it
        ' therefore shows OpNo 100.
        Sql("INSERT INTO tblStep (WPNo, StepNo, ONo, OPos, OpNo, NextStepNo, FirstStep, ResourceID) VALUES (90, 10, " & ONo & ", 2, 100, 20, True, 2)")
        Try
            Using W As New MainWindow
                ' OpNo 100 on position 2 shows that the pass went past position 1's error.
                WaitFor(Function() CInt(Sql("SELECT OpNo FROM tblOrderPos WHERE OPos = 2 AND ONo = " & ONo).Rows(0)("OpNo")) = 100, "the pass does not go on")
                ' The error of position 1 must have been recorded in Boxes.
                Assert.NotEmpty(W.Boxes)
                ' Gone before Main closes, so that no later pass shows the error with no one to answer it.
                DeleteOrder(ONo)
            End Using
        Finally
            ' The Finally deletes the order again on the failure path, when the in-block
            ' DeleteOrder was not reached.
            DeleteOrder(ONo)
        End Try
    End Sub

    <Fact>
    Public Sub GenericOrderEditorOpensTheBufferAndMessageFieldsOfTheTypeChosen()
        ' Rule 1 is of type 1 (stock level: a buffer only); type 2 (request) takes a buffer and a message.
        Using W As New MainWindow
            Dim MessageOpen As Boolean() = W.Run(Function()
                                                     W.Form.SetGenericOrdersToolStripMenuItem.PerformClick()
                                                     Dim Editor As MES4.GenericOrders = MES4.My.MyProject.Forms.GenericOrders
                                                     Editor.tvAutoOrders.SelectedNode = Editor.tvAutoOrders.Nodes("1").Nodes("1")
                                                     Editor.bttEdit.PerformClick()
                                                     ' Switching the rule to type 2 must enable the
                                                     ' message group.
                                                     Editor.cbType.SelectedValue = 2
                                                     Dim Edited As Boolean = Editor.gpMessage.Enabled
                                                     ' After bttAddOrder, type 1 is chosen, and the group
                                                     ' must be disabled again, giving {True, False}.
                                                     Editor.bttAddOrder.PerformClick()
                                                     Editor.cbType.SelectedValue = 1
                                                     Return {Edited, Editor.gpMessage.Enabled}
                                                 End Function)
            Assert.Equal({True, False}, MessageOpen)
            Assert.Empty(W.Boxes)
        End Using
    End Sub
End Class
