' Drives Main's buffer and utility screens through MainWindow: each test opens a tree node, acts
' on Main's UI thread through W.Run, and then checks the controls and the database rows. Rows a
' test needs are inserted by SQL before the window opens and deleted in a Finally, so the seeded
' data is unchanged for the next test. StorePart and RemoveStoredPart are such a pair for the
' store shelf. RightClickRow opens a grid's context menu on one row so that its menu items act on
' that row. Most tests end by asserting that W.Boxes is empty, meaning no message box showed.
Imports MES4.Tests.MainWindow

''' <summary>
''' Buffers and utilities through Main: the buffer dialog, the buffer view with its watch window
''' and position editor, the utilities view and their configuration.
''' </summary>
Public Class BufferTests
    ''' <summary>The cell at Column of the row of the grid where Found holds, right-clicked.</summary>
    Private Shared Sub RightClickRow(ByVal Grid As DataGridView, ByVal Found As Func(Of DataGridViewRow, Boolean), Optional ByVal Column As Integer = 0)
        ' First throws if no row satisfies Found, so a missing row fails the test here instead of
        ' clicking on the wrong row. The rectangle is the part of the cell on screen, and it is
        ' empty if the row is scrolled out of view.
        Dim Cell As Drawing.Rectangle = Grid.GetCellDisplayRectangle(Column, Grid.Rows.Cast(Of DataGridViewRow).First(Found).Index, False)
        ' Two pixels in from the cell's top-left corner, so the click lands inside the cell rather
        ' than on its border.
        RightClick(Grid, Cell.X + 2, Cell.Y + 2)
    End Sub

    ''' <summary>
    ''' Puts a new part (Picture: its picture as SQL, a quoted path or NULL) on a new last position of the store
    ''' shelf (resource 1, buffer 1) with this pallet and box; returns the part's number and the position.
    ''' </summary>
    Private Shared Function StorePart(ByVal Description As String, ByVal Picture As String, ByVal PalletID As Integer, ByVal BoxID As Integer) As Integer()
        ' Takes the next free part number from the current maximum; for example, a highest PNo of
        ' 40 gives 41. This needs at least one part in tblParts, because Max of no rows is NULL
        ' and CInt of it throws.
        Dim PNo As Integer = CInt(Sql("SELECT Max(PNo) AS LastPNo FROM tblParts").Rows(0)("LastPNo")) + 1
        ' The new position goes after the shelf's last one, so existing positions and their order
        ' stay untouched.
        Dim BufPos As Integer = CInt(Sql("SELECT Max(BufPos) AS LastPos FROM tblBufferPos WHERE ResourceId = 1 AND BufNo = 1").Rows(0)("LastPos")) + 1
        ' Picture is concatenated as raw SQL, so the caller passes a quoted literal or NULL.
        ' Description is put between single quotes, so it must contain none itself.
        Sql("INSERT INTO tblParts (PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES (" & PNo & ", 0, '" & Description & "', " & Picture & ", 0, 0, 0, 0, 1)")
        ' The position is not booked and has type, zone and part group 0, with no order; only the
        ' part, pallet and box vary by caller.
        Sql("INSERT INTO tblBufferPos (ResourceId, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, Type, Zone, PNoGroup, Booked) VALUES (1, 1, " & BufPos & ", " & PNo & ", 0, 0, " & PalletID & ", " & BoxID & ", 0, 0, 0, False)")
        ' Callers read index 0 as the part number and index 1 as the position.
        Return {PNo, BufPos}
    End Function

    ''' <summary>Removes the position and the part that StorePart made.</summary>
    Private Shared Sub RemoveStoredPart(ByVal PNo As Integer, ByVal BufPos As Integer)
        ' Both deletes use exactly the values StorePart returned, so only the two rows it added
        ' are removed.
        Sql("DELETE FROM tblBufferPos WHERE ResourceId = 1 AND BufNo = 1 AND BufPos = " & BufPos)
        Sql("DELETE FROM tblParts WHERE PNo = " & PNo)
    End Sub

    <Fact>
    Public Sub SetupBufferOkWithEmptyNumbersGivesZero()
        Using W As New MainWindow
            ' Everything touching the dialog runs inside W.Run, on Main's UI thread, and returns
            ' plain numbers for the assertions.
            Dim Taken As Integer() = W.Run(Function()
                                               Dim Positions As New DataTable
                                               For Each Name As String In {"BufNo", "BufPos", "Type", "Zone", "PNoGroup"}
                                                   Positions.Columns.Add(Name, GetType(Integer))
                                               Next
                                               ' One existing position for the dialog: buffer 3,
                                               ' position 1, type 10, in the same columns as the
                                               ' dsResource table.
                                               Positions.Rows.Add(3, 1, 10, 0, 0)
                                               Dim Ok = Function(BufferNo As String, BeltNo As String) As Integer()
                                                            Using Dialog As New MES4.SetupBuffer(3, "Output", 10, Positions, 2)
                                                                Dialog.Show()
                                                                Dialog.txtBufferNo.Text = BufferNo
                                                                Dialog.txtBeltNo.Text = BeltNo
                                                                ' The number of positions cleared before they are changed.
                                                                Dialog.txtPositions.Text = ""
                                                                ' With the count cleared, changing the positions
                                                                ' leaves the grid with no rows; Left records that
                                                                ' count before OK.
                                                                Dialog.bttChangePositions.PerformClick()
                                                                Dim Left As Integer = Dialog.dgvBuffer.Rows.Count
                                                                Dialog.bttOk.PerformClick()
                                                                Return {Dialog.BufferNo, Dialog.BeltNo, Left}
                                                            End Using
                                                        End Function
                                               ' The first call leaves the buffer number empty, and
                                               ' the second leaves the belt number empty; their
                                               ' three results each are joined in order.
                                               Return Ok("", "2").Concat(Ok("3", "")).ToArray()
                                           End Function)
            ' Buffer number 0: the caller keeps its buffers as they were; no belt number: belt 0; no number of positions: none.
            Assert.Equal({0, 2, 0, 3, 0, 0}, Taken)
            ' Empty number fields are taken as 0 silently, without a message box.
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    ''' <summary>A buffer of type 10 added to a resource in its edit mode shows "to AGV" and keeps that type when edited.</summary>
    <Fact>
    Public Sub BufferToTheAgvKeepsItsTypeWhenEdited()
        Using W As New MainWindow
            ' Answers each SetupBuffer that opens. Only the new buffer has an empty description,
            ' so the type is set to 10 on adding only. The later edit leaves the type as the
            ' dialog shows it, which is what the test checks.
            W.Dialog = Sub(Dialog)
                           Dim Setup As MES4.SetupBuffer = CType(Dialog, MES4.SetupBuffer)
                           If Setup.txtDescription.Text = "" Then Setup.cbType.SelectedValue = 10
                           Setup.txtDescription.Text = "Output"
                           Setup.bttOk.PerformClick()
                       End Sub
            W.OpenNode("Resources")
            Dim Types As String() = W.Run(Function()
                                              Dim Resources As MES4.ShowResources = MES4.My.MyProject.Forms.ShowResources
                                              Resources.tvRescource.SelectedNode = Resources.tvRescource.Nodes("1")
                                              ' Edit mode first; the buffer buttons act on the
                                              ' resource that is selected in it.
                                              Resources.bttEdit.PerformClick()
                                              Resources.bttAddBuffer.PerformClick()
                                              ' The added buffer is the list's last item, and
                                              ' sub-item 3 is the text its type is shown as.
                                              Dim Added As ListViewItem = Resources.lvBuffers.Items(Resources.lvBuffers.Items.Count - 1)
                                              Dim Shown As String = Added.SubItems(3).Text
                                              Added.Selected = True
                                              Resources.bttEditBuffer.PerformClick()
                                              Return {Shown, Added.SubItems(3).Text}
                                          End Function)
            Assert.Equal({"to AGV", "to AGV"}, Types)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub ClearingTwoFifoPositionsRemovesJustThose()
        ' The drilling station's fifo (resource 2, buffer 1, type 2) gets three parts after its position 1.
        For Each Position As Integer() In {New Integer() {2, 1}, New Integer() {3, 10}, New Integer() {4, 11}}
            ' Positions 2, 3 and 4 get parts 1, 10 and 11. Position 1 is seeded with part 0, as
            ' the final assertion shows.
            Sql("INSERT INTO tblBufferPos (ResourceId, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, Type, Zone, PNoGroup, Booked) VALUES (2, 1, " & Position(0) & ", " & Position(1) & ", 0, 0, 0, 0, 0, 0, 0, False)")
        Next
        ' The Finally removes every position after 1 even if the test fails midway, returning the
        ' fifo to its seeded single position.
        Try
            Using W As New MainWindow
                W.OpenNode("Buffers")
                W.Run(Sub()
                          Dim Buffers As MES4.ShowBuffer = MES4.My.MyProject.Forms.ShowBuffer
                          Buffers.tvBuffers.SelectedNode = Buffers.tvBuffers.Nodes("2").Nodes("1")
                          ' Positions 3 and then 2 selected, both cleared in one action.
                          Buffers.dgvBuffer.Rows(2).Selected = True
                          ' The grid lists positions in order from position 1 at row 0, so rows 2
                          ' and 1 are positions 3 and 2; both stay selected, and the menu action
                          ' covers the whole selection.
                          Buffers.dgvBuffer.Rows(1).Selected = True
                          ' The right-click lands on position 2's row, which is one of the
                          ' selected rows.
                          RightClickRow(Buffers.dgvBuffer, Function(r) CInt(r.Cells("BufPos").Value) = 2)
                          Buffers.ClearToolStripMenuItem.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            ' The fifo moved up: the part of position 4 is now at position 2.
            Assert.Equal("1:0 2:11", String.Join(" ", Sql("SELECT BufPos, PNo FROM tblBufferPos WHERE ResourceId = 2 AND BufNo = 1 ORDER BY BufPos").Rows.Cast(Of DataRow).Select(Function(r) r("BufPos") & ":" & r("PNo"))))
        Finally
            ' Deletes whatever positions remain after position 1, whether or not the clear ran.
            Sql("DELETE FROM tblBufferPos WHERE ResourceId = 2 AND BufNo = 1 AND BufPos > 1")
        End Try
    End Sub

    <Fact>
    Public Sub BufferViewReloadsWhenPositionsAreGone()
        For Each Position As Integer In {2, 3}
            Sql("INSERT INTO tblBufferPos (ResourceId, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, Type, Zone, PNoGroup, Booked) VALUES (2, 1, " & Position & ", 0, 0, 0, 0, 0, 0, 0, 0, False)")
        Next
        Try
            Using W As New MainWindow
                W.OpenNode("Buffers")
                ' The view is fetched once on the UI thread and then reused in later W.Run calls.
                Dim Buffers As MES4.ShowBuffer = W.Run(Function() MES4.My.MyProject.Forms.ShowBuffer)
                W.Run(Sub()
                          Buffers.tvBuffers.SelectedNode = Buffers.tvBuffers.Nodes("2").Nodes("1")
                          ' Position 3 is selected; after the delete below, that row no longer
                          ' exists when the view reloads.
                          Buffers.dgvBuffer.Rows(2).Selected = True
                      End Sub)
                ' Another client removed the last two positions; Main's refresh reloads the view.
                Sql("DELETE FROM tblBufferPos WHERE ResourceId = 2 AND BufNo = 1 AND BufPos > 1")
                Dim Shown As Object() = W.Run(Function()
                                                  ' Sets the flag Main's refresh sets on a database
                                                  ' change, then calls the reload directly instead of
                                                  ' waiting for the timer.
                                                  W.Form.bDbChangeBuffer = True
                                                  Buffers.autoReload()
                                                  Return New Object() {Buffers.dgvBuffer.RowCount, W.Form.bDbChangeBuffer}
                                              End Function)
                ' One row, position 1, remains, and the reload cleared the flag it was started by.
                Assert.Equal(New Object() {1, False}, Shown)
                Assert.Empty(W.Boxes)
            End Using
        Finally
            Sql("DELETE FROM tblBufferPos WHERE ResourceId = 2 AND BufNo = 1 AND BufPos > 1")
        End Try
    End Sub

    <Fact>
    Public Sub BufferViewWithNothingChosenLetsTheNextReloadStart()
        Using W As New MainWindow
            W.OpenNode("Buffers")
            Dim Waiting As Boolean = W.Run(Function()
                                               ' No resource or buffer is selected in the view. The
                                               ' flag must still be cleared, or Main would never
                                               ' start another reload.
                                               W.Form.bDbChangeBuffer = True
                                               MES4.My.MyProject.Forms.ShowBuffer.autoReload()
                                               Return W.Form.bDbChangeBuffer
                                           End Function)
            ' Main starts the next reload only once this one has cleared the flag.
            Assert.False(Waiting)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub FillWorksOnABoxThatShowsNoPositions()
        ' Box 2 of box type 91 has no positions, so its positions grid stays empty.
        Sql("INSERT INTO tblBox (BoxPNo, BoxID, ONo, OPos) VALUES (91, 2, 0, 0)")
        ' The Finally deletes only the box inserted above, even if the fill fails.
        Try
            Using W As New MainWindow
                W.OpenNode("UtilitiesShow")
                ' Cancels the fill dialog so that only its load runs.
                W.Dialog = Sub(Dialog) CType(Dialog, MES4.EditUtilityAllPos).bttCancel.PerformClick()
                W.Run(Sub()
                          Dim Utilities As MES4.ShowUtilities = MES4.My.MyProject.Forms.ShowUtilities
                          ' Folder node 9 and box type node 91; the grid then lists that type's
                          ' boxes, among them box 2.
                          Utilities.tvUtilitys.SelectedNode = Utilities.tvUtilitys.Nodes("9").Nodes("91")
                          RightClickRow(Utilities.dgvUtility, Function(r) CInt(r.Cells("BoxID").Value) = 2)
                          Utilities.FillToolStripMenuItem.PerformClick()
                      End Sub)
                ' Only the dialog's load reports that the box has no positions to read.
                Assert.Single(W.Boxes)
            End Using
        Finally
            Sql("DELETE FROM tblBox WHERE BoxPNo = 91 AND BoxID = 2")
        End Try
    End Sub

    ''' <summary>
    ''' A part whose picture file is lost, in the store shelf (resource 1, buffer 1): the buffer view and
    ''' its watch window show the position, and release the pictures of a load when they reload.
    ''' </summary>
    <Fact>
    Public Sub BufferViewsShowALostPictureAndReleaseOldOnes()
        ' The picture is given as a quoted relative path whose file does not exist, and the view
        ' must still show the row.
        Dim Stored As Integer() = StorePart("Blank, picture lost", "'Pictures/Lost.png'", 0, 0)
        Dim PNo As Integer = Stored(0), BufPos As Integer = Stored(1)
        Try
            Using W As New MainWindow
                W.OpenNode("Buffers")
                Dim Buffers As MES4.ShowBuffer = W.Run(Function() MES4.My.MyProject.Forms.ShowBuffer)
                Dim Watch As MES4.BufferWatchWindow = W.Run(Function()
                                                                ' The buffer's node right-clicked (which shows the buffer), then its watch window.
                                                                Dim Node As TreeNode = Buffers.tvBuffers.Nodes("1").Nodes("1")
                                                                ' The parent is expanded first, since Bounds of a
                                                                ' node inside a collapsed parent does not give a
                                                                ' visible spot to click.
                                                                Node.Parent.Expand()
                                                                RightClick(Buffers.tvBuffers, Node.Bounds.X + 2, Node.Bounds.Y + 2)
                                                                ' The right-click left the context menu open; it is
                                                                ' closed before its watch window item is clicked
                                                                ' directly.
                                                                Buffers.cmsTreeView.Close()
                                                                Buffers.ToWatchWindowToolStripMenuItem.PerformClick()
                                                                ' Single throws unless exactly one watch window is
                                                                ' open among Main's children.
                                                                Return W.Form.MdiChildren.OfType(Of MES4.BufferWatchWindow)().Single()
                                                            End Function)
                ' Returns no pictures while the grid is disabled or lacks the image column.
                ' WaitFor therefore keeps polling until a load has finished, instead of reading a
                ' half-built grid.
                Dim Pictures = Function(Grid As DataGridView) W.Run(Function() If(Grid.Enabled AndAlso Grid.Columns.Contains("MyImageColumn"), Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.Cells("MyImageColumn").Value, Drawing.Image)).ToArray(), New Drawing.Image() {}))
                Dim Positions As Integer = Sql("SELECT BufPos FROM tblBufferPos WHERE ResourceId = 1 AND BufNo = 1").Rows.Count
                Assert.Equal(Positions, Pictures(Buffers.dgvBuffer).Length)
                ' The watch window loads on its own, so its grid is polled until it shows one
                ' picture per shelf position.
                WaitFor(Function() Pictures(Watch.dgvBuffer).Length = Positions, "the watch window does not show the buffer")

                ' A change in the database reloads both: the pictures they showed are released.
                Dim Shown As Drawing.Image() = Pictures(Buffers.dgvBuffer).Concat(Pictures(Watch.dgvBuffer)).ToArray()
                ' The flag Main's refresh checks, which makes both views reload.
                MES4.Main.bDBChanges = True
                ' Waits until neither grid shows any of the images captured before, meaning both
                ' have loaded new ones.
                WaitFor(Function() Not Pictures(Buffers.dgvBuffer).Concat(Pictures(Watch.dgvBuffer)).Intersect(Shown).Any(), "the views do not reload")
                Dim Released As Boolean() = W.Run(Function() Shown.Select(Function(Picture)
                                                                               Try
                                                                                   ' A live image has a Width of at least 0, so this
                                                                                   ' returns False. A disposed System.Drawing image
                                                                                   ' throws ArgumentException when its Width is read,
                                                                                   ' which counts as released.
                                                                                   Return Picture.Width < 0
                                                                               Catch ex As ArgumentException
                                                                                   Return True
                                                                               End Try
                                                                           End Function).ToArray())
                Assert.All(Released, Sub(Picture) Assert.True(Picture))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            ' Runs even if a wait above timed out, so the shelf keeps no extra position.
            RemoveStoredPart(PNo, BufPos)
        End Try
    End Sub

    <Fact>
    Public Sub EditingAPositionWhosePartHasNoPictureKeepsPalletAndBox()
        ' Pallet 7 and box 5 are values the position editor must carry through unchanged, while
        ' the part has no picture (NULL).
        Dim Stored As Integer() = StorePart("Blank, no picture", "NULL", 7, 5)
        Dim PNo As Integer = Stored(0), BufPos As Integer = Stored(1)
        Try
            Using W As New MainWindow
                W.OpenNode("Buffers")
                ' OK is pressed with nothing changed, so any difference in the row afterwards
                ' comes from the editor itself.
                W.Dialog = Sub(Dialog) CType(Dialog, MES4.EditBufferPos).bttOk.PerformClick()
                W.Run(Sub()
                          Dim Buffers As MES4.ShowBuffer = MES4.My.MyProject.Forms.ShowBuffer
                          Buffers.tvBuffers.SelectedNode = Buffers.tvBuffers.Nodes("1").Nodes("1")
                          RightClickRow(Buffers.dgvBuffer, Function(r) CInt(r.Cells("BufPos").Value) = BufPos)
                          Buffers.EditToolStripMenuItem.PerformClick()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            ' Read after the window is disposed, so the saved row is what the editor wrote.
            Dim Position As DataRow = Sql("SELECT PNo, PalletID, BoxID FROM tblBufferPos WHERE ResourceId = 1 AND BufNo = 1 AND BufPos = " & BufPos).Rows(0)
            Assert.Equal({PNo, 7, 5}, {CInt(Position("PNo")), CInt(Position("PalletID")), CInt(Position("BoxID"))})
        Finally
            RemoveStoredPart(PNo, BufPos)
        End Try
    End Sub

    <Fact>
    Public Sub UtilityConfigurationSavesCountsThatAreNoNumberAsZero()
        ' A box type of its own, with one box of two positions.
        Dim PNo As Integer = CInt(Sql("SELECT Max(PNo) AS LastPNo FROM tblParts").Rows(0)("LastPNo")) + 1
        Sql("INSERT INTO tblParts (PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES (" & PNo & ", 9, 'Small box', '', 0, 0, 0, 0, 1)")
        ' A definition with one box of two positions, as the comment above says; saving with the
        ' "." entries must turn both counts to 0.
        Sql("INSERT INTO tblBoxDef (BoxPNo, Count, PosCount) VALUES (" & PNo & ", 1, 2)")
        Try
            Using W As New MainWindow
                W.OpenNode("UtilitiesConfig")
                Dim Shown As String() = W.Run(Function()
                                                  Dim Config As MES4.ConfigUtilities = MES4.My.MyProject.Forms.ConfigUtilities
                                                  Config.tvUtilitys.SelectedNode = Config.tvUtilitys.Nodes("9").Nodes(CStr(PNo))
                                                  Config.bttEdit.PerformClick()
                                                  ' "." is not a number; both fields get it, and
                                                  ' saving must show and store 0 for each.
                                                  Config.txtCount.Text = "."
                                                  Config.txtPositions.Text = "."
                                                  Config.bttSave.PerformClick()
                                                  Return {Config.txtCount.Text, Config.txtPositions.Text}
                                              End Function)
                Assert.Equal({"0", "0"}, Shown)
                Assert.Empty(W.Boxes)
            End Using
            ' The stored counts are read back after Main has closed, checking the database and not
            ' only the text boxes.
            Dim Definition As DataRow = Sql("SELECT Count, PosCount FROM tblBoxDef WHERE BoxPNo = " & PNo).Rows(0)
            Assert.Equal({0, 0}, {CInt(Definition("Count")), CInt(Definition("PosCount"))})
        Finally
            ' Saving may have made boxes or box positions for this type. These are deleted before
            ' the definition and the part they belong to.
            Sql("DELETE FROM tblBoxPos WHERE BoxPNo = " & PNo)
            Sql("DELETE FROM tblBox WHERE BoxPNo = " & PNo)
            Sql("DELETE FROM tblBoxDef WHERE BoxPNo = " & PNo)
            Sql("DELETE FROM tblParts WHERE PNo = " & PNo)
        End Try
    End Sub
End Class
