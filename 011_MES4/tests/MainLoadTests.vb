' Starts the program's Main through MainWindow, which shows it on its own UI thread, reads its
' controls through Run, and closes it when the Using block ends. Closing fails the test if an
' exception reached the UI thread. Results are checked against database rows through Sql or
' against Configuration/Config.xml once Main has closed.
Imports MES4.Tests.MainWindow

''' <summary>
''' Main on the database stand-in, behind the licence check: its start-up and its closing.
''' </summary>
Public Class MainLoadTests
    <Fact>
    Public Sub MainLoadsTreeResourceStatesViewsAndUserRole()
        ' The view file must exist before Main starts, so that loading lists it; Finally deletes
        ' it even when the window fails to start.
        Dim ViewFile As String = Path.Combine(WorkDirectory.ViewFolder, "Shift.xml")
        File.WriteAllText(ViewFile, "<NewDataSet />")
        Try
            Using W As New MainWindow
                ' Controls are read through Run because they belong to the UI thread.
                Dim Role As String = W.Run(Function() W.Form.ToolStripStatusLabel3.Text)
                Dim Views As String() = W.Run(Function() W.Form.lbView.Items.Cast(Of Object).Select(Function(v) v.ToString()).ToArray())
                Assert.True(W.Run(Function() W.Form.tvMainMenu.Nodes.Count) > 0)
                ' MainWindow starts as user 2 by default, so the status bar should show the role
                ' of UserLevel 2.
                Dim Expected As DataRow = Sql("SELECT RoleName FROM tblUserControl WHERE UserLevel = 2").Rows(0)
                Dim Resources As Integer = Sql("SELECT ResourceID FROM tblResource WHERE ResourceID > 0").Rows.Count
                Assert.Equal(CStr(Expected("RoleName")), Role)
                Assert.Equal(New String() {"Shift"}, Views)
                ' One machine state row is expected for each resource whose ResourceID is above 0.
                Assert.Equal(Resources, MES4.Main.dtMachineStates.Rows.Count)
                Assert.Empty(W.Boxes)
            End Using
        Finally
            File.Delete(ViewFile)
        End Try
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgramOnceAndWritesTheNextOrderNumber()
        Using W As New MainWindow
            W.OpenNode("Customers")
            ' As an order made in this session moves it on.
            Dim NextONo As Integer = W.Run(Function()
                                               ' Moved on the UI thread, where Main keeps
                                               ' dtConfigONo; 5 stands for orders made in this
                                               ' session.
                                               MES4.Main.dtConfigONo.Rows(0)("nextONo") += 5
                                               Return CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                                           End Function)
            W.Run(Sub() W.Form.ExitToolStripMenuItem.PerformClick())
            ' Close only waits if the menu's Exit left the form undisposed, then asserts no
            ' exception reached the UI thread.
            W.Close()
            Dim Config As New MES4.dsConfig
            Config.ReadXml("Configuration/Config.xml")
            ' Exit must have written the moved number and kept the port MainWindow wrote.
            Assert.Equal(NextONo, CInt(Config.Tables("ConfigONo").Rows(0)("nextONo")))
            Assert.Equal(W.Port1, CInt(Config.Tables("Config").Rows(0)("Port1")))
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub ReloadWithAResourceAddedAfterTheStartKeepsRunning()
        ' One above the highest ResourceID, so the new resource cannot clash with a seeded one.
        Dim ID As Integer = CInt(Sql("SELECT Max(ResourceID) AS LastID FROM tblResource").Rows(0)("LastID")) + 1
        Using W As New MainWindow
            ' Added after the start, as the DB viewer or another station adds it.
            Sql("INSERT INTO tblResource (ResourceID, ResourceName, Description, PlcType, IP, Picture) VALUES (" & ID & ", 'Press', 'Press station', 1, '127.0.0.1', '')")
            Try
                ' Reload has to cope with a resource that Main did not see at start; Close then
                ' fails on any UI-thread exception.
                W.Run(Sub() W.Form.ReloadToolStripMenuItem.PerformClick())
                W.Close()
                Assert.Empty(W.Boxes)
            Finally
                Sql("DELETE FROM tblResource WHERE ResourceID = " & ID)
            End Try
        End Using
    End Sub
End Class
