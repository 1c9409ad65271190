' Tests master data and window handling through the live Main window that MainWindow shows. Each
' test makes the rows it needs with Sql, drives forms by clicking inside Run on the UI thread, and
' checks the database or Config.xml through Sql once the Using block has closed Main. Finally
' blocks put seeded rows back, so later tests see the same data. Most tests end with Boxes empty,
' meaning no message box came up. Dialogs are answered by setting W.Dialog before the click that
' opens them.
Imports MES4.Tests.MainWindow

''' <summary>
''' Master data, settings and windows through Main: a customer and parts, the DB viewer, the
''' options, window layouts, the resource states and utilities views.
''' </summary>
Public Class MasterDataTests
    <Fact>
    Public Sub AddsACustomerAndParts()
        ' One above the highest part number, so new parts cannot clash; CInt fails if tblParts is
        ' empty, because Max then returns null.
        Dim PNo As Integer = CInt(Sql("SELECT Max(PNo) AS LastPNo FROM tblParts").Rows(0)("LastPNo")) + 1
        Dim CNo As Integer
        Using W As New MainWindow
            W.OpenNode("Customers")
            ' The number is read from the form after OK, so the test uses whichever number the
            ' form gave the customer.
            CNo = W.Run(Function()
                            Dim Customers As MES4.ShowCustomer = MES4.My.MyProject.Forms.ShowCustomer
                            Customers.bttNewCustomer.PerformClick()
                            Customers.CompanyTextBox.Text = "Lange Drives"
                            Customers.LastNameTextBox.Text = "Lange"
                            Customers.bttOk.PerformClick()
                            Return CInt(Customers.CNoTextBox.Text)
                        End Function)
            W.OpenNode("Parts")
            W.Run(Sub()
                      Dim Parts As MES4.ShowParts = MES4.My.MyProject.Forms.ShowParts
                      ' No node selected: the part takes the first type.
                      Parts.tvParts.SelectedNode = Nothing
                      Parts.bttAddPart.PerformClick()
                      Parts.txtPNo.Text = CStr(PNo)
                      Parts.txtDescription.Text = "Spare blank"
                      Parts.bttSave.PerformClick()
                      ' A type node selected: the part takes that type.
                      Parts.tvParts.SelectedNode = Parts.tvParts.Nodes("3")
                      Parts.bttAddPart.PerformClick()
                      Parts.txtPNo.Text = CStr(PNo + 1)
                      Parts.txtDescription.Text = "Housing drilled twice"
                      Parts.cbWorkPlan.SelectedValue = 1
                      Parts.bttSave.PerformClick()
                  End Sub)
            Assert.Empty(W.Boxes)
        End Using
        Try
            ' Checked after the Using block, so Main has closed and every write is done.
            Assert.Equal("Lange Drives", Sql("SELECT Company FROM tblCustomer WHERE CNo = " & CNo).Rows(0)("Company"))
            Dim Parts As DataTable = Sql("SELECT PNo, Type, WPNo FROM tblParts WHERE PNo >= " & PNo & " ORDER BY PNo")
            ' Sorted by PNo: the first part has type 0 and work plan 0, the second has type 3 and
            ' work plan 1.
            Assert.Equal("0/0 3/1", String.Join(" ", Parts.Rows.Cast(Of DataRow).Select(Function(r) r("Type") & "/" & r("WPNo"))))
        Finally
            ' Deleting from PNo upwards removes both parts, even if the second save fails.
            Sql("DELETE FROM tblCustomer WHERE CNo = " & CNo)
            Sql("DELETE FROM tblParts WHERE PNo >= " & PNo)
        End Try
    End Sub

    <Fact>
    Public Sub NewPartTakesNoGroupsOrStockValuesOfThePartShownBefore()
        Dim PNo As Integer = CInt(Sql("SELECT Max(PNo) AS LastPNo FROM tblParts").Rows(0)("LastPNo")) + 1
        Try
            Using W As New MainWindow
                W.OpenNode("Parts")
                W.Run(Sub()
                          Dim Parts As MES4.ShowParts = MES4.My.MyProject.Forms.ShowParts
                          ' Part 1 is in group 1, with MRP type 1, safety stock 2 and lot size 1.
                          Parts.tvParts.SelectedNode = Parts.tvParts.Nodes("0").Nodes("1")
                          Parts.bttAddPart.PerformClick()
                          Parts.txtPNo.Text = CStr(PNo)
                          Parts.txtDescription.Text = "Cover blank"
                          Parts.bttSave.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            Dim Part As DataRow = Sql("SELECT MrpType, SafetyStock, LotSize FROM tblParts WHERE PNo = " & PNo).Rows(0)
            ' MrpType, SafetyStock, LotSize and the number of group rows must all be 0, none taken
            ' from part 1.
            Assert.Equal("0/0/0/0", Part("MrpType") & "/" & Part("SafetyStock") & "/" & Part("LotSize") & "/" & Sql("SELECT Id FROM tblPNoGroup WHERE PNo = " & PNo).Rows.Count)
        Finally
            ' Group rows go before the part itself.
            Sql("DELETE FROM tblPNoGroup WHERE PNo = " & PNo)
            Sql("DELETE FROM tblParts WHERE PNo = " & PNo)
        End Try
    End Sub

    <Fact>
    Public Sub PartsShowTheBillOfMaterialsOfTheirWorkPlan()
        Dim PNo As Integer = CInt(Sql("SELECT Max(PNo) AS LastPNo FROM tblParts").Rows(0)("LastPNo")) + 1
        ' Work plan 1 takes a housing blank (part 1) at its drilling step; a second part is made by it.
        Sql("INSERT INTO tblOperationParameter (OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, ValueType, StringLength) VALUES (510, 2, 'Blank', 2, 0, 100, 2, 0, 3, 0)")
        Sql("INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType) VALUES (1, 20, 2, 1, 2)")
        ' A type 3 part on work plan 1, so it appears under node "3" next to part 10 and shares
        ' its bill of materials.
        Sql("INSERT INTO tblParts (PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES (" & PNo & ", 3, 'Housing drilled again', '', 1, 0, 0, 0, 1)")
        Try
            Using W As New MainWindow
                W.OpenNode("Parts")
                Dim Shown As Integer() = W.Run(Function()
                                                   Dim Parts As MES4.ShowParts = MES4.My.MyProject.Forms.ShowParts
                                                   ' Part 11 (work plan 4), part 10 (work plan 1), then the second part of work plan 1.
                                                   Return {"11", "10", CStr(PNo)}.Select(Function(Part)
                                                                                             ' Each selection refills the list, and the count is
                                                                                             ' read at once on the same thread.
                                                                                             Parts.tvParts.SelectedNode = Parts.tvParts.Nodes("3").Nodes(Part)
                                                                                             Return Parts.lvBillOfMaterials.Items.Count
                                                                                         End Function).ToArray()
                                               End Function)
                ' The bill follows the work plan, not the part: part 11 on plan 4 lists nothing,
                ' and both plan 1 parts list the blank.
                Assert.Equal({0, 1, 1}, Shown)
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' Removed in the reverse order of creation, part first, then step link, then
            ' parameter.
            Sql("DELETE FROM tblParts WHERE PNo = " & PNo)
            Sql("DELETE FROM tblStepParameterDef WHERE WPNo = 1 AND ParameterNo = 2")
            Sql("DELETE FROM tblOperationParameter WHERE OpNo = 510 AND ParameterNo = 2")
        End Try
    End Sub

    <Fact>
    Public Sub NewCustomerStartsTheFirstOfAnEmptyTable()
        ' Keeps every customer so the table can be rebuilt once the test ends.
        Dim Customers As DataTable = Sql("SELECT * FROM tblCustomer")
        Sql("DELETE FROM tblCustomer")
        Try
            Using W As New MainWindow
                W.OpenNode("Customers")
                Dim Proposed As String = W.Run(Function()
                                                   Dim Form As MES4.ShowCustomer = MES4.My.MyProject.Forms.ShowCustomer
                                                   Form.bttNewCustomer.PerformClick()
                                                   Dim CNo As String = Form.CNoTextBox.Text
                                                   Form.CompanyTextBox.Text = "First Drives"
                                                   Form.bttOk.PerformClick()
                                                   Return CNo
                                               End Function)
                ' With the table empty, the number proposed for a new customer is 1.
                Assert.Equal("1", Proposed)
                Assert.Empty(W.Boxes)
            End Using
            Assert.Equal("First Drives", Sql("SELECT Company FROM tblCustomer WHERE CNo = 1").Rows(0)("Company"))
        Finally
            Sql("DELETE FROM tblCustomer")
            For Each Row As DataRow In Customers.Rows
                ' Every row is written back with its CNo. Apostrophes are doubled, E-Mail needs
                ' brackets for its hyphen, and a null value comes back as empty text through
                ' ToString.
                Sql("INSERT INTO tblCustomer (CNo, FirstName, LastName, Address, Phone, [E-Mail], Company) VALUES (" & Row("CNo") & ", '" &
                    String.Join("', '", {"FirstName", "LastName", "Address", "Phone", "E-Mail", "Company"}.Select(Function(c) Replace(Row(c).ToString, "'", "''"))) & "')")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub DbViewerSavesAnEditedCell()
        ' The original phone number, restored in Finally.
        Dim Phone As String = CStr(Sql("SELECT Phone FROM tblCustomer WHERE CNo = 2").Rows(0)("Phone"))
        Try
            ' Started as user 3, where the other tests use the default 2.
            Using W As New MainWindow(3)
                W.Run(Sub()
                          W.Form.DBEditorToolStripMenuItem.PerformClick()
                          Dim Viewer As MES4.DbEditor = MES4.My.MyProject.Forms.DbEditor
                          ' The list holds table names in lower case.
                          Viewer.lsTables.SelectedItem = "tblcustomer"
                          ' The row is found by its CNo value, not by its position in the grid.
                          Viewer.dgvTable.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("CNo").Value) = 2).Cells("Phone").Value = "0100 2099"
                          Viewer.bttWriteDB.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            Assert.Equal("0100 2099", Sql("SELECT Phone FROM tblCustomer WHERE CNo = 2").Rows(0)("Phone"))
        Finally
            Sql("UPDATE tblCustomer SET Phone = '" & Phone & "' WHERE CNo = 2")
        End Try
    End Sub

    <Fact>
    Public Sub DbViewerWritesNothingWithNoTableChosen()
        Using W As New MainWindow(3)
            W.Run(Sub()
                      W.Form.DBEditorToolStripMenuItem.PerformClick()
                      ' No table chosen: writing must raise neither a message box nor an exception
                      ' on the UI thread, which Close checks.
                      MES4.My.MyProject.Forms.DbEditor.bttWriteDB.PerformClick()
                  End Sub)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsSaveConfigXml()
        Using W As New MainWindow
            Dim Shown As Object = W.Run(Function()
                                            W.Form.SettingsToolStripMenuItem.PerformClick()
                                            Dim Settings As MES4.Options = MES4.My.MyProject.Forms.Options
                                            ' The user read before any change, which should be 2
                                            ' as MainWindow wrote it.
                                            Dim User As Object = Settings.cbUser.SelectedValue
                                            Settings.cbUser.SelectedValue = 1
                                            ' A cleared refresh time is refused with a message, the window stays.
                                            Settings.txtRefreshTime.Text = ""
                                            ' The first OK is refused with one box; the second OK
                                            ' gives the box at index 1.
                                            Settings.bttOk.PerformClick()
                                            Settings.txtRefreshTime.Text = "750"
                                            Settings.bttOk.PerformClick()
                                            Return User
                                        End Function)
            ' The start user of Config.xml (2) was shown.
            Assert.Equal(2, Shown)
            ' The new refresh time takes effect at once on Main's timer.
            Assert.Equal(750, W.Run(Function() W.Form.tRefreshUi.Interval))
            Assert.Equal(2, W.Boxes.Count)
            Assert.Equal("please restart the software", W.Boxes(1))
            Dim Config As New MES4.dsConfig
            Config.ReadXml("Configuration/Config.xml")
            ' The file must hold both the user and the refresh time from the second OK.
            Assert.Equal(1, CInt(Config.Tables("Config").Rows(0)("User")))
            Assert.Equal(750, CInt(Config.Tables("Config").Rows(0)("RefreshTime")))
        End Using
    End Sub

    <Fact>
    Public Sub ResourceStatesShowTheLampsAsPictures()
        Using W As New MainWindow
            W.OpenNode("ShowResources")
            ' The lamp column shows images, not values.
            Assert.IsType(Of DataGridViewImageColumn)(W.Run(Function() MES4.My.MyProject.Forms.ShowResourcesStates.dgvStates.Columns("MESMode")))
        End Using
    End Sub

    <Fact>
    Public Sub ResourceStatesOpenNoWebPageBelowTheRows()
        Using W As New MainWindow
            W.OpenNode("ShowResources")
            W.Run(Sub()
                      Dim States As MES4.ShowResourcesStates = MES4.My.MyProject.Forms.ShowResourcesStates
                      ' A right click below the rows of the fresh window offers the item with no address.
                      RightClick(States.dgvStates, 5, States.dgvStates.Height - 3)
                      States.OpenWebPageToolStripMenuItem.PerformClick()
                  End Sub)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub ResourceStatesHandTheWebPageToTheDefaultBrowser()
        Dim SearchPath As String = Environment.GetEnvironmentVariable("PATH")
        Sql("UPDATE tblResource SET WebPage = 'http://127.0.0.1:9/drilling', DefaultBrowser = True WHERE ResourceID = 2")
        Try
            Using W As New MainWindow
                ' The system's viewer: it writes down the address it is given.
                File.WriteAllText("xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > opened.tmp && mv opened.tmp opened" & vbLf)
                Process.Start("chmod", "+x xdg-open").WaitForExit()
                ' The work folder comes first in PATH, so this script is found before any other
                ' xdg-open; Finally restores PATH.
                Environment.SetEnvironmentVariable("PATH", W.Folder & ":" & SearchPath)
                W.OpenNode("ShowResources")
                W.Run(Sub()
                          Dim States As MES4.ShowResourcesStates = MES4.My.MyProject.Forms.ShowResourcesStates
                          ' Column 2 of the row whose ID is 2, so the right click lands on
                          ' resource 2 and its web page.
                          Dim Cell As Drawing.Rectangle = States.dgvStates.GetCellDisplayRectangle(2, States.dgvStates.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("ID").Value) = 2).Index, False)
                          RightClick(States.dgvStates, Cell.X + 2, Cell.Y + 2)
                          States.OpenWebPageToolStripMenuItem.PerformClick()
                      End Sub)
                ' The viewer runs as a separate process, so its file is polled for.
                WaitFor(Function() File.Exists("opened"), "the page is not handed to the viewer")
                Assert.Equal("http://127.0.0.1:9/drilling", File.ReadAllText("opened").Trim())
                ' Its window, which has nothing to show, closed.
                Assert.Empty(W.Run(Function() W.Form.MdiChildren.OfType(Of MES4.Web)().ToArray()))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", SearchPath)
            Sql("UPDATE tblResource SET WebPage = '', DefaultBrowser = False WHERE ResourceID = 2")
        End Try
    End Sub

    <Fact>
    Public Sub UtilitiesShowTheFillCountOfABox()
        Using W As New MainWindow
            W.OpenNode("UtilitiesShow")
            Dim Filled As Object = W.Run(Function()
                                             Dim Utilities As MES4.ShowUtilities = MES4.My.MyProject.Forms.ShowUtilities
                                             Utilities.tvUtilitys.SelectedNode = Utilities.tvUtilitys.Nodes("9").Nodes("91")
                                             ' Cell 3 of the first row shows filled positions over
                                             ' all positions.
                                             Return Utilities.dgvUtility.Rows(0).Cells(3).Value
                                         End Function)
            ' Box 1 of box type 91: none of its 4 positions filled.
            Assert.Equal("0/4", Filled)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub UtilitiesViewCloses()
        Using W As New MainWindow
            W.OpenNode("UtilitiesShow")
            W.Run(Sub()
                      Dim Utilities As MES4.ShowUtilities = MES4.My.MyProject.Forms.ShowUtilities
                      Utilities.tvUtilitys.SelectedNode = Utilities.tvUtilitys.Nodes("9").Nodes("91")
                      ' Closed while a node is selected, which must not raise an exception.
                      Utilities.Close()
                  End Sub)
            Assert.Empty(W.Run(Function() W.Form.MdiChildren))
            ' Checked here as well as in Close, so the failure points at the closing of this view.
            Assert.Empty(W.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub WindowLayoutIsSavedAndLoaded()
        Using W As New MainWindow
            Dim Layout As String = Path.Combine(W.Folder, "Layout.xml")
            ' Both the save dialog and the open dialog are answered with the same file, so the
            ' load reads what the save wrote.
            W.AnswerFileDialogs(Layout, W.Form.sfdWindows, W.Form.ofdWindows)
            W.OpenNode("Customers")
            W.OpenNode("Parts")
            W.Run(Sub() W.Form.SaveWindowsToolStripMenuItem.PerformClick())
            W.Run(Sub() W.Form.CloseAllToolStripMenuItem.PerformClick())
            ' Closing all must leave no MDI child before the load.
            Assert.Equal(0, W.Run(Function() W.Form.MdiChildren.Length))
            W.Run(Sub() W.Form.LoadWindowsToolStripMenuItem.PerformClick())
            ' Names are sorted, so the order in which the windows reopen does not matter.
            Assert.Equal({"ShowCustomer", "ShowParts"}, W.Run(Function() W.Form.MdiChildren.Select(Function(f) f.Name).OrderBy(Function(n) n).ToArray()))
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub PartGroupSaveWritesOnlyTheEditedGroup()
        ' A second group holding part 11, next to the seeded group 1 with parts 1 and 10.
        Sql("INSERT INTO tblPNoGroupDef (Id, Description) VALUES (2, 'Covers')")
        Sql("INSERT INTO tblPNoGroup (Id, PNo) VALUES (2, 11)")
        Try
            Using W As New MainWindow
                ' Groups lies below Parts, inside Master Data.
                W.Run(Sub() W.Form.tvMainMenu.Nodes.Find("Parts", True)(0).Parent.Expand())
                W.OpenNode("PNoGroups")
                Dim Ok As Boolean
                ' Upper-cases the description and then presses OK or Cancel by the value of Ok
                ' when the dialog is answered; Ok is set just before each click that opens one.
                W.Dialog = Sub(Dialog)
                               Dim Edit As MES4.EditPNoGroups = CType(Dialog, MES4.EditPNoGroups)
                               Edit.txtDescription.Text = Edit.txtDescription.Text.ToUpper()
                               If Ok Then Edit.bttOk.PerformClick() Else Edit.bttCancel.PerformClick()
                           End Sub
                ' Fetched on the UI thread and then used in later Run calls.
                Dim Groups As MES4.ShowPNoGroups = W.Run(Function() MES4.My.MyProject.Forms.ShowPNoGroups)
                ' Group 1 edited, then Add or Edit cancelled, then Save.
                For Each Cancelled As Button In {Groups.bttAddPart, Groups.bttEdit}
                    W.Run(Sub()
                              Groups.lvGroups.SelectedItems.Clear()
                              Groups.lvGroups.Items(0).Selected = True
                              Ok = True
                              Groups.bttEdit.PerformClick()
                              Ok = False
                              Cancelled.PerformClick()
                              Groups.bttSave.PerformClick()
                          End Sub)
                Next
                ' Group 1 edited, then group 2 shown, then Save.
                W.Run(Sub()
                          Groups.lvGroups.SelectedItems.Clear()
                          Groups.lvGroups.Items(0).Selected = True
                          Ok = True
                          Groups.bttEdit.PerformClick()
                          Groups.lvGroups.SelectedItems.Clear()
                          Groups.lvGroups.Items(1).Selected = True
                          Groups.bttSave.PerformClick()
                      End Sub)
                ' Group 2 edited and saved; the saved list has no group selected to edit.
                Dim Editable As Boolean = W.Run(Function()
                                                    Groups.bttEdit.PerformClick()
                                                    Groups.bttSave.PerformClick()
                                                    Groups.bttEdit.PerformClick()
                                                    Return Groups.bttEdit.Enabled
                                                End Function)
                Assert.False(Editable)
                Assert.Empty(W.Boxes)
            End Using
            Dim Members As DataTable = Sql("SELECT Id, PNo FROM tblPNoGroup ORDER BY Id, PNo")
            ' Membership is unchanged: parts 1 and 10 in group 1, part 11 in group 2.
            Assert.Equal("1/1 1/10 2/11", String.Join(" ", Members.Rows.Cast(Of DataRow).Select(Function(r) r("Id") & "/" & r("PNo"))))
            Dim Names As DataTable = Sql("SELECT Id, Description FROM tblPNoGroupDef ORDER BY Id")
            ' Group 1 keeps its name, since each of its edits was followed by a cancelled dialog
            ' or a switch to group 2 before Save; only group 2 is saved in upper case.
            Assert.Equal("1/Housings 2/COVERS", String.Join(" ", Names.Rows.Cast(Of DataRow).Select(Function(r) r("Id") & "/" & r("Description"))))
        Finally
            ' Puts back the seeded state: group 1, named Housings, with parts 1 and 10.
            Sql("DELETE FROM tblPNoGroupDef WHERE Id <> 1")
            Sql("UPDATE tblPNoGroupDef SET Description = 'Housings' WHERE Id = 1")
            Sql("DELETE FROM tblPNoGroup")
            Sql("INSERT INTO tblPNoGroup (Id, PNo) VALUES (1, 1), (1, 10)")
        End Try
    End Sub

    <Fact>
    Public Sub PartGroupEditClosesWhenTheSelectionIsCleared()
        Using W As New MainWindow
            W.Run(Sub() W.Form.tvMainMenu.Nodes.Find("Parts", True)(0).Parent.Expand())
            W.OpenNode("PNoGroups")
            Dim Editable As Boolean = W.Run(Function()
                                                Dim Groups As MES4.ShowPNoGroups = MES4.My.MyProject.Forms.ShowPNoGroups
                                                Groups.lvGroups.Items(0).Selected = True
                                                ' Selecting a row and then clearing the selection
                                                ' must leave Edit with nothing to open.
                                                Groups.lvGroups.SelectedItems.Clear()
                                                Groups.bttEdit.PerformClick()
                                                Return Groups.bttEdit.Enabled
                                            End Function)
            Assert.False(Editable)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub GroupDialogTakesTheIdOfANewGroup()
        Using W As New MainWindow
            Dim Taken As Object() = W.Run(Function()
                                              ' A dialog made for a new group, with id 0 and no
                                              ' description.
                                              Using Dialog As New MES4.EditPNoGroups(Nothing, 0, "")
                                                  ' Shown modelessly, so it does not block this call
                                                  ' and the timer does not answer it, which it only
                                                  ' does for modal dialogs.
                                                  Dialog.Show()
                                                  Dim Open As Boolean = Dialog.txtGrpId.Enabled
                                                  Dialog.txtGrpId.Text = "7"
                                                  Dialog.txtDescription.Text = "Covers"
                                                  Dialog.bttOk.PerformClick()
                                                  Return New Object() {Open, Dialog.SendId, Dialog.SendDescription}
                                              End Using
                                          End Function)
            ' The id typed as "7" comes back as the number 7, with the id box open for input.
            Assert.Equal(New Object() {True, 7, "Covers"}, Taken)
            Assert.Empty(W.Boxes)
        End Using
    End Sub
End Class
