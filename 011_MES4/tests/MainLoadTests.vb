''' <summary>
''' Main's start-up on the database stand-in, behind the licence check (the test creates Main
''' directly, as StartScreen does once the check has passed). Main_Load shows a message box on any
''' error, so a load that does not finish in time is an error box.
''' </summary>
Public Class MainLoadTests
    Implements IDisposable

    Private ReadOnly OldDirectory As String = Environment.CurrentDirectory
    Private ReadOnly WorkDirectory As String = Path.Combine(Path.GetTempPath(), "mes4main-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly ViewFile As String = Path.Combine(Windows.Forms.Application.StartupPath, "InitData", "View", "Shift.xml")

    Public Sub New()
        AccessDbStandIn.EnsureStarted()
        ' Main reads Configuration\ and Pictures\ relative to the current directory, and writes
        ' Config.xml back when it closes.
        ProgramData.CopyTo(WorkDirectory)
        Environment.CurrentDirectory = WorkDirectory
        Directory.CreateDirectory(Path.GetDirectoryName(ViewFile))
        File.WriteAllText(ViewFile, "<NewDataSet />")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = OldDirectory
        Directory.Delete(WorkDirectory, True)
        File.Delete(ViewFile)
    End Sub

    <Fact>
    Public Sub MainLoadsTreeResourceStatesViewsAndUserRole()
        Dim Role As String = Nothing, Views As New List(Of String), TreeNodes As Integer, ResourceStates As Integer
        Dim Load As Task = Task.Run(
            Sub()
                Using MainForm As New MES4.Main
                    MainForm.Show()
                    Role = MainForm.ToolStripStatusLabel3.Text
                    For Each Item As Object In MainForm.lbView.Items
                        Views.Add(Item.ToString)
                    Next
                    TreeNodes = MainForm.tvMainMenu.Nodes.Count
                    ResourceStates = MES4.Main.dtMachineStates.Rows.Count
                    ' What Main_FormClosing stops (its Application.Exit re-enters FormClosing under Mono).
                    MainForm.TcpMessageHandling.endFiFo()
                    MainForm.EventServer.CloseTcpServer()
                    MainForm.CyclicServer.CloseTcpServer()
                End Using
            End Sub)
        Assert.True(Load.Wait(TimeSpan.FromSeconds(60)), "Main's load shows an error box")
        Dim Db As New MES4.DbCommand
        Db.Open()
        Dim Expected As DataRow = Db.SqlCommand("SELECT RoleName FROM tblUserControl WHERE UserLevel = 2").Rows(0)
        Dim Resources As Integer = Db.SqlCommand("SELECT ResourceID FROM tblResource WHERE ResourceID > 0").Rows.Count
        Db.Close()
        Assert.Equal(CStr(Expected("RoleName")), Role)
        Assert.Equal(New String() {"Shift"}, Views.ToArray())
        Assert.True(TreeNodes > 0)
        Assert.Equal(Resources, ResourceStates)
    End Sub
End Class
