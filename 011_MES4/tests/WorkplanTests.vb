' Drives the operation, resource and work plan views of MES4 through W.Run and checks both what
' the forms show and what ends up in the database. Most tests seed rows under their own numbers
' (9034 to 9093), act on them, and read the rows back only after the window's Using block has
' ended. Finally blocks remove the seeded rows, child tables before their parents. Modal dialogs
' the forms open are answered by the W.Dialog callback, and message box texts gathered in W.Boxes
' are compared with the expected texts in the order they came up.
Imports MES4.Tests.MainWindow

''' <summary>
''' Operations, the operations of a resource and work plans through Main: editing a parameter,
''' saving an operation, adding operations to a resource and saving a work plan.
''' </summary>
Public Class WorkplanTests
    <Fact>
    Public Sub OperationKeepsTypedValueAndParametersOnAFailedSave()
        ' Operation 9034 with two parameters; the second one's value type is empty (NULL).
        Sql("INSERT INTO tblParameterTypes (Type, Description) VALUES (4, 'Typed list')")
        Sql("INSERT INTO tblOperation (OpNo, Description, Type, Short) VALUES (9034, 'Test operation', 1, 'Test')")
        ' Parameter 1 starts at value 10 and parameter 2 at 5; the check after the window closes
        ' expects exactly these pairs back, 1/10 and 2/5.
        Sql("INSERT INTO tblOperationParameter (OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, QuerryChooseParameter, ValueType, StringLength) VALUES (9034, 1, 'Speed', 2, 1, 50, 2, 10, NULL, 1, 0), (9034, 2, 'Feed', 2, 1, 50, 2, 5, NULL, NULL, 0)")
        Try
            Using W As New MainWindow
                ' Parameter 1 becomes type 4 with a value list; the value is typed in the text box type 4 shows.
                W.Dialog = Sub(F)
                               ' W.Dialog is called once per dialog: first for the parameter form,
                               ' then, while that form is open, for the value-list form that
                               ' bttEditSelection brings up, which the Else branch answers.
                               If TypeOf F Is MES4.SetupParameter Then
                                   Dim Parameter As MES4.SetupParameter = CType(F, MES4.SetupParameter)
                                   ' Type 4 is the parameter type inserted above; with it chosen
                                   ' and the value list checked, the form offers the selection
                                   ' editor and the value text box.
                                   Parameter.cbType.SelectedValue = 4
                                   Parameter.chkValueList.Checked = True
                                   Parameter.bttEditSelection.PerformClick()
                                   Parameter.txtValue.Text = "25"
                                   Parameter.bttOk.PerformClick()
                               Else
                                   ' The nested form's first text box takes the selection query,
                                   ' and its accept button closes it with that query.
                                   F.Controls.OfType(Of TextBox)().First().Text = "SELECT 20 AS ValueMember, 'twenty' AS DisplayMember"
                                   CType(F.AcceptButton, Button).PerformClick()
                               End If
                           End Sub
                W.OpenNode("Operations")
                Dim Operations As MES4.ShowOperations = W.Run(Function() MES4.My.MyProject.Forms.ShowOperations)
                Dim Value As String() = W.Run(Function()
                                                  Operations.tvOperations.SelectedNode = Operations.tvOperations.Nodes("1").Nodes("9034")
                                                  Operations.bttEdit.PerformClick()
                                                  Operations.bttEditParameter.PerformClick()
                                                  ' Sub-items 5 and 6 of the first list row hold the
                                                  ' value and the query just entered, read before
                                                  ' anything is saved.
                                                  Return {Operations.lvParameter.Items(0).SubItems(5).Text, Operations.lvParameter.Items(0).SubItems(6).Text}
                                              End Function)
                Assert.Equal({"25", "SELECT 20 AS ValueMember, 'twenty' AS DisplayMember"}, Value)

                ' Saving meets the empty value type of parameter 2: nothing is written or deleted.
                Assert.IsType(Of FormatException)(Assert.Throws(Of Reflection.TargetInvocationException)(Sub() W.Run(Sub() Operations.bttSave.PerformClick())).InnerException)
                Assert.Empty(W.Boxes)
            End Using
            ' Read after the window has closed: both rows still carry their seeded values, so the
            ' 25 typed for parameter 1 was not written and neither row was removed.
            Dim Parameters As DataTable = Sql("SELECT ParameterNo, Parameter FROM tblOperationParameter WHERE OpNo = 9034 ORDER BY ParameterNo")
            Assert.Equal("1/10 2/5", String.Join(" ", Parameters.Rows.Cast(Of DataRow).Select(Function(r) r("ParameterNo") & "/" & r("Parameter"))))
        Finally
            Sql("DELETE FROM tblOperationParameter WHERE OpNo = 9034")
            Sql("DELETE FROM tblResourceOperation WHERE OpNo = 9034")
            Sql("DELETE FROM tblOperation WHERE OpNo = 9034")
            ' Parameter type 4 goes last, after the operation rows that were set up alongside it.
            Sql("DELETE FROM tblParameterTypes WHERE Type = 4")
        End Try
    End Sub

    <Fact>
    Public Sub DeletingAfterAddWithNoOperationChosenDeletesNothing()
        Using W As New MainWindow
            W.OpenNode("Operations")
            W.Run(Sub()
                      Dim Operations As MES4.ShowOperations = MES4.My.MyProject.Forms.ShowOperations
                      ' Operation 510 under node 1 is selected before Add, so the check below
                      ' shows that Delete did not act on it.
                      Operations.tvOperations.SelectedNode = Operations.tvOperations.Nodes("1").Nodes("510")
                      ' Add clears the selection, so Delete has no operation to delete.
                      Operations.bttAddOperation.PerformClick()
                      Operations.bttDelOperation.PerformClick()
                  End Sub)
            Assert.Empty(W.Boxes)
        End Using
        ' Operation 510 is not inserted by this test and must still exist, once, after the window
        ' closes.
        Assert.Equal(1, Sql("SELECT OpNo FROM tblOperation WHERE OpNo = 510").Rows.Count)
    End Sub

    <Fact>
    Public Sub ParameterAndResourceOperationOkReadClearedNumbersAsZero()
        Using W As New MainWindow
            ' The parameter's high limit and value cleared, its low limit typed with Shift held on the last digit;
            ' the operation's working time cleared, a unit typed into its energy field, which takes letters.
            Dim Taken As Integer() = W.Run(Function()
                                               ' Both forms are built directly rather than through
                                               ' a view, and Using disposes them once their
                                               ' properties have been read.
                                               Using Parameter As New MES4.SetupParameter(510, 1, 50, 1, 2, "Depth", 10, "", 1), Operation As New MES4.SetupResOp(0, 0, 0, True, New ArrayList, 0, 0)
                                                   Parameter.Show()
                                                   Parameter.txtHighLimit.Text = ""
                                                   ' Expected back as 2, so only the digits of the
                                                   ' typed text count.
                                                   Parameter.txtLowLimit.Text = "2%"
                                                   Parameter.txtValue.Text = ""
                                                   Parameter.bttOk.PerformClick()
                                                   Operation.Show()
                                                   Operation.txtWorkingTime.Text = ""
                                                   Operation.txtOffsetTime.Text = "30"
                                                   Operation.txtElectricEnergy.Text = "kW"
                                                   Operation.txtCompressedAir.Text = "4"
                                                   Operation.bttOk.PerformClick()
                                                   Return {Parameter.HighLimit, Parameter.LowLimit, Parameter.Value, Operation.WorkingTime, Operation.OffsetTime, Operation.ElectricEnergy, Operation.CompressedAir}
                                               End Using
                                           End Function)
            ' Traced in order: high limit "" gives 0, low limit "2%" gives 2, value "" gives 0,
            ' working time "" gives 0, offset "30" gives 30, energy "kW" gives 0 and air "4" gives
            ' 4.
            Assert.Equal({0, 2, 0, 0, 30, 0, 4}, Taken)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub ResourceOperationDialogEndsWhenNoOperationIsLeft()
        Using W As New MainWindow
            ' Every dialog is taken to be a SetupResOp and confirmed as it stands; any other form
            ' would fail the cast.
            W.Dialog = Sub(F) CType(F, MES4.SetupResOp).bttOk.PerformClick()
            W.OpenNode("Resources")
            Dim Listed As String() = W.Run(Function()
                                               Dim Resources As MES4.ShowResources = MES4.My.MyProject.Forms.ShowResources
                                               ' Resource 1 is edited, so the add button offers the
                                               ' operations it does not have yet.
                                               Resources.tvRescource.SelectedNode = Resources.tvRescource.Nodes("1")
                                               Resources.bttEdit.PerformClick()
                                               ' The store has 210 and 211: the first Ok adds 510, the last one left, the second finds none.
                                               Resources.bttAddOperation.PerformClick()
                                               Resources.bttAddOperation.PerformClick()
                                               Return Resources.lvOperations.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                                           End Function)
            ' 510 is listed once, so the second add added nothing, and W.Errors must be empty as
            ' well as W.Boxes.
            Assert.Equal({"210", "211", "510"}, Listed)
            Assert.Empty(W.Errors)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub NewResourceIsSavedWithTheEnergyAndAirOfItsOperation()
        Try
            Using W As New MainWindow
                ' Each SetupResOp dialog gets energy 3 and air 4, the values later read back from
                ' tblResourceOperation.
                W.Dialog = Sub(F)
                               Dim Operation As MES4.SetupResOp = CType(F, MES4.SetupResOp)
                               Operation.txtElectricEnergy.Text = "3"
                               Operation.txtCompressedAir.Text = "4"
                               Operation.bttOk.PerformClick()
                           End Sub
                W.OpenNode("Resources")
                Dim Shown As String = W.Run(Function()
                                                Dim Resources As MES4.ShowResources = MES4.My.MyProject.Forms.ShowResources
                                                ' A blank resource is started, given id 9041 and a
                                                ' name, and gets one operation through the dialog
                                                ' before it is saved.
                                                Resources.bttAddResource.PerformClick()
                                                Resources.txtResourceId.Text = "9041"
                                                Resources.txtResourceName.Text = "Test cell"
                                                Resources.bttAddOperation.PerformClick()
                                                Resources.bttSave.PerformClick()
                                                ' After the save, the tree's selected node is
                                                ' expected to be the new resource, named by its id.
                                                Return Resources.tvRescource.SelectedNode.Name
                                            End Function)
                Assert.Equal("9041", Shown)
                Assert.Empty(W.Boxes)
            End Using
            ' Row 0 is the operation row of the new resource; its two values joined give "3/4"
            ' when the dialog's entries were stored.
            Dim Stored As DataRow = Sql("SELECT ElectricEnergy, CompressedAir FROM tblResourceOperation WHERE ResourceID = 9041").Rows(0)
            Assert.Equal("3/4", Stored("ElectricEnergy") & "/" & Stored("CompressedAir"))
        Finally
            Sql("DELETE FROM tblResourceOperation WHERE ResourceID = 9041")
            ' Rows for 9041 are cleared from the three tables that may hold them, the resource
            ' itself last.
            Sql("DELETE FROM tblTopology WHERE SourceId = 9041")
            Sql("DELETE FROM tblResource WHERE ResourceID = 9041")
        End Try
    End Sub

    <Fact>
    Public Sub WorkplanWithoutTypeIsNotSaved()
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (9039, 'Test plan', 1, 'Test', 0, 0)")
        ' Plan 9039 has one step with one parameter, so the checks after closing can show that
        ' none of the three rows changed or vanished.
        Sql("INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES (9039, 10, 'Drill', 510, 0, True, 0, 0, 1, 2, 0, False)")
        Sql("INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType) VALUES (9039, 10, 1, 10, 2)")
        Try
            Using W As New MainWindow
                W.OpenNode("WorkPlans")
                W.Run(Sub()
                          Dim Plans As MES4.ShowWorkplans = MES4.My.MyProject.Forms.ShowWorkplans
                          Plans.lvWorkplan.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9039").Selected = True
                          Plans.bttEdit.PerformClick()
                          ' Index -1 clears the type box, so no work plan type is chosen when Save
                          ' is pressed.
                          Plans.cbWpType.SelectedIndex = -1
                          Plans.bttSave.PerformClick()
                      End Sub)
                Assert.Equal({"Please choose a work plan type."}, W.Boxes)
            End Using
            ' The seeded description and the single step row and parameter row are all still there
            ' after the refused save.
            Assert.Equal("Test plan", Sql("SELECT Description FROM tblWorkPlanDef WHERE WPNo = 9039").Rows(0)("Description"))
            Assert.Equal(1, Sql("SELECT StepNo FROM tblStepDef WHERE WPNo = 9039").Rows.Count)
            Assert.Equal(1, Sql("SELECT ParameterNo FROM tblStepParameterDef WHERE WPNo = 9039").Rows.Count)
        Finally
            Sql("DELETE FROM tblStepParameterDef WHERE WPNo = 9039")
            Sql("DELETE FROM tblStepDef WHERE WPNo = 9039")
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 9039")
        End Try
    End Sub

    ''' <summary>
    ''' A new plan under the taken number 9078 is refused. In plan 9078 a step added with the number of another step is
    ''' reported and the plan stays open; saved again under a free number, it is there.
    ''' </summary>
    <Fact>
    Public Sub WorkplanStepNotSavedIsReported()
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (9078, 'Test plan', 1, 'Test', 0, 0)")
        ' Plan 9078 already has steps 10 and 20, so a step added with number 20 collides with a
        ' stored one.
        Sql("INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES (9078, 10, 'Feed', 210, 20, True, 0, 0, 1, 1, 0, False), (9078, 20, 'Drill', 510, 0, False, 0, 0, 1, 2, 0, False)")
        Try
            Using W As New MainWindow
                W.OpenNode("WorkPlans")
                W.Run(Sub()
                          Dim Plans As MES4.ShowWorkplans = MES4.My.MyProject.Forms.ShowWorkplans
                          ' A new plan is started under the taken number 9078; its current step
                          ' row gets next step 0, and saving it brings the first message box.
                          Plans.bttAddWorkplan.PerformClick()
                          Plans.txtWPNo.Text = "9078"
                          Plans.txtWpShort.Text = "New"
                          Plans.txtWpDescription.Text = "New plan"
                          CType(Plans.dgvSteps.DataSource, BindingSource).Current("NextStepNo") = 0
                          Plans.bttSave.PerformClick()
                          ' The stored 9078 is then opened, and a step is added and numbered 20,
                          ' which brings the second box; renumbered 30, it is saved again.
                          Plans.lvWorkplan.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9078").Selected = True
                          Plans.bttEdit.PerformClick()
                          Plans.bttAddStep.PerformClick()
                          Dim Added As DataRowView = CType(Plans.dgvSteps.DataSource, BindingSource).Current
                          Added("StepNo") = 20
                          Added("NextStepNo") = 0
                          Plans.bttSave.PerformClick()
                          Added("StepNo") = 30
                          Plans.bttSave.PerformClick()
                      End Sub)
                ' Exactly two boxes: the last save, of step 30, passes without one.
                Assert.Equal({"The work plan could not be saved under number 9078.", "Not saved: step 20. Please change the work plan and save it again."}, W.Boxes)
            End Using
            ' The description "Test plan" shows the refused new plan wrote nothing over 9078;
            ' steps 10, 20 and 30 show that the last save kept both old steps and added 30.
            Assert.Equal("Test plan 10 20 30", Sql("SELECT Description FROM tblWorkPlanDef WHERE WPNo = 9078").Rows(0)("Description") & " " & String.Join(" ", Sql("SELECT StepNo FROM tblStepDef WHERE WPNo = 9078 ORDER BY StepNo").Rows.Cast(Of DataRow).Select(Function(r) r("StepNo"))))
        Finally
            Sql("DELETE FROM tblStepDef WHERE WPNo = 9078")
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 9078")
        End Try
    End Sub

    ''' <summary>A parameter without value is reported and the plan stays open; saved again with a value, it is there.</summary>
    <Fact>
    Public Sub WorkplanParameterNotSavedIsReported()
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (9093, 'Test plan', 1, 'Test', 0, 0)")
        Sql("INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES (9093, 10, 'Drill', 510, 0, True, 0, 0, 1, 2, 0, False)")
        ' The parameter is seeded with a NULL value, which the first save reports.
        Sql("INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType) VALUES (9093, 10, 1, NULL, 2)")
        Try
            Using W As New MainWindow
                W.OpenNode("WorkPlans")
                W.Run(Sub()
                          Dim Plans As MES4.ShowWorkplans = MES4.My.MyProject.Forms.ShowWorkplans
                          Plans.lvWorkplan.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9093").Selected = True
                          Plans.bttEdit.PerformClick()
                          ' The first save reports parameter 1 of step 10; the plan is still open
                          ' for editing, so 12 can be set on the bound row and saved.
                          Plans.bttSave.PerformClick()
                          CType(Plans.dgvParameter.DataSource, BindingSource).Current("Parameter") = 12
                          Plans.bttSave.PerformClick()
                      End Sub)
                Assert.Equal({"Not saved: parameter 1 of step 10. Please change the work plan and save it again."}, W.Boxes)
            End Using
            ' The value 12 in the table shows that the second save went through after the report.
            Assert.Equal(12, Sql("SELECT Parameter FROM tblStepParameterDef WHERE WPNo = 9093 AND StepNo = 10 AND ParameterNo = 1").Rows(0)("Parameter"))
        Finally
            Sql("DELETE FROM tblStepParameterDef WHERE WPNo = 9093")
            Sql("DELETE FROM tblStepDef WHERE WPNo = 9093")
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 9093")
        End Try
    End Sub

    ''' <summary>In plan 9046 step 10 is typed over as 15 and step 20 is deleted: saved, step 15 keeps the parameter and step 20 is gone.</summary>
    <Fact>
    Public Sub RenumberedStepKeepsItsParametersAndDeletedStepIsGone()
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (9046, 'Test plan', 1, 'Test', 0, 0)")
        ' Step 10 carries the only parameter; step 20 has none and is the one deleted.
        Sql("INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES (9046, 10, 'Drill', 510, 0, True, 0, 0, 1, 2, 0, False), (9046, 20, 'Feed', 210, 0, False, 0, 0, 1, 1, 0, False)")
        Sql("INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType) VALUES (9046, 10, 1, 10, 2)")
        Try
            Using W As New MainWindow
                W.OpenNode("WorkPlans")
                W.Run(Sub()
                          Dim Plans As MES4.ShowWorkplans = MES4.My.MyProject.Forms.ShowWorkplans
                          Plans.lvWorkplan.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9046").Selected = True
                          Plans.bttEdit.PerformClick()
                          Dim Steps As BindingSource = CType(Plans.dgvSteps.DataSource, BindingSource)
                          ' Find gives the row index of a step number, and setting Position makes
                          ' that row current.
                          Steps.Position = Steps.Find("StepNo", 10)
                          ' The new number is typed into the step text box while it has focus,
                          ' focus then moves to the grid, and the bound row is also set to 15.
                          Plans.txtStepNo.Focus()
                          Plans.txtStepNo.Text = "15"
                          Plans.dgvSteps.Focus()
                          Steps.Current("StepNo") = 15
                          Steps.Position = Steps.Find("StepNo", 20)
                          ' Delete acts on the current row, which is step 20 at this point.
                          Plans.bttDelStep.PerformClick()
                          Plans.bttSave.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            ' Single requires exactly one step row and one parameter row for the plan; both carry
            ' 15, so the parameter followed its step and step 20 is gone.
            Assert.Equal(15, Sql("SELECT StepNo FROM tblStepDef WHERE WPNo = 9046").Rows.Cast(Of DataRow).Single()("StepNo"))
            Assert.Equal(15, Sql("SELECT StepNo FROM tblStepParameterDef WHERE WPNo = 9046").Rows.Cast(Of DataRow).Single()("StepNo"))
        Finally
            Sql("DELETE FROM tblStepParameterDef WHERE WPNo = 9046")
            Sql("DELETE FROM tblStepDef WHERE WPNo = 9046")
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 9046")
        End Try
    End Sub

    ''' <summary>Delete, pressed after starting a new plan while plan 9047 is selected, asks for the plan it deletes.</summary>
    <Fact>
    Public Sub DeleteAsksForTheSelectedPlan()
        Sql("INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (9047, 'Test plan', 1, 'Test', 0, 0)")
        Try
            Using W As New MainWindow
                W.OpenNode("WorkPlans")
                W.Run(Sub()
                          Dim Plans As MES4.ShowWorkplans = MES4.My.MyProject.Forms.ShowWorkplans
                          ' 9047 is selected before Add starts a new plan; the question from
                          ' Delete still has to name 9047.
                          Plans.lvWorkplan.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9047").Selected = True
                          Plans.bttAddWorkplan.PerformClick()
                          Plans.bttDelWorkplan.PerformClick()
                      End Sub)
                Assert.Equal({"Are you sure you want to delete the work plan with Number 9047?"}, W.Boxes)
            End Using
            ' The row is gone, so the deletion went ahead once the question had been asked.
            Assert.Equal(0, Sql("SELECT WPNo FROM tblWorkPlanDef WHERE WPNo = 9047").Rows.Count)
        Finally
            ' The seed is deleted again here in case a step failed before the plan was removed.
            Sql("DELETE FROM tblWorkPlanDef WHERE WPNo = 9047")
        End Try
    End Sub
End Class
