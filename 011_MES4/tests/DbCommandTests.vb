' Checks that SQL in the program's own dialect runs through DbCommand, using the shared Sql helper
' from MainWindow, which opens a DbCommand, runs one statement, closes it and fails the test if no
' table comes back. The first two tests pass text straight to SqlCommand. They cover string
' joining with & and +, date literals, DateDiff, DateAdd, IIf, a join inside UPDATE and an INSERT
' fed by a SELECT. The last two tests drive DbCommand by hand through Open, SqlCommand or
' getTables, then Close. Order 9001 is cleared from the child tables first, then from tblOrder.
Imports MES4.Tests.MainWindow

''' <summary>
''' DbCommand on the database stand-in: the program's SQL dialect through SqlCommand, the table editor's
''' WriteChanges and getTables. Orders 9001.. belong to these tests; seeded rows are restored.
''' </summary>
Public Class DbCommandTests
    Public Sub New()
        ' xUnit builds a new instance for every test, so this runs before each one; Sql also calls
        ' it on its own.
        AccessDbStandIn.EnsureStarted()
    End Sub

    <Fact>
    Public Sub SelectsInTheProgramsDialect()
        ' ORDER BY CNo puts the lowest customer number above 0 in row 0, so customer 1 gives "1 |
        ' Berger Tools" through & and "Anna Berger" through +.
        Dim dt As DataTable = Sql("SELECT tblCustomer.CNo, [CNo] & ' | ' & [Company] AS DisplayedName, tblCustomer.[FirstName] + ' ' +  tblCustomer.[LastName] AS Name FROM tblCustomer WHERE CNo > 0 ORDER BY CNo;")
        Assert.Equal("1 | Berger Tools", dt.Rows(0)("DisplayedName"))
        Assert.Equal("Anna Berger", dt.Rows(0)("Name"))

        ' Both bounds are date literals, one month-first with slashes and one year-first with
        ' dashes. TOP 1 with End DESC keeps the order that finished last inside the window, which
        ' is 902.
        dt = Sql("SELECT TOP 1 tblFinOrder.ONo, tblFinOrder.Enabled FROM tblFinOrder WHERE (((tblFinOrder.End)<=#1/15/2024 09:30:00#) AND ((tblFinOrder.End)>=#2024-01-15 08:00:00#)) ORDER BY tblFinOrder.End DESC")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(902, dt.Rows(0)("ONo"))
        Assert.Equal(True, dt.Rows(0)("Enabled"))

        ' The comma makes a cross join, and tblChartDef.Default=1 keeps a single chart row, so row
        ' 0 is step 20 of order 901. Its End lies 120 seconds after its Start.
        dt = Sql("SELECT DateDiff('s',[Start],[End]) AS Diff, tblChartDef.[Default] FROM tblFinStep, tblChartDef WHERE tblFinStep.ONo=901 AND tblFinStep.StepNo=20 AND tblChartDef.Default=1")
        Assert.Equal(120L, CLng(dt.Rows(0)("Diff")))
    End Sub

    <Fact>
    Public Sub WritesAnOrderInTheProgramsDialect()
        ' Clears any order 9001 left by an earlier failed run, deleting positions and steps before
        ' the order.
        For Each t As String In {"tblFinStep", "tblStep", "tblOrderPos", "tblOrder"}
            Sql("DELETE * FROM " & t & " WHERE ONo=9001")
        Next
        Dim planned As Date = New Date(2024, 3, 1, 14, 30, 0)
        Sql("INSERT INTO tblOrder(ONo, PlanedStart, PlanedEnd, CNo, State, Enabled, Release) VALUES(9001, '" & planned & "', '" & planned & "', 1, 0, " & True & ",  DateAdd('s'," & -30 & " , '" & planned & "' ) )")
        Sql("INSERT INTO tblOrderPos (ONo, OPos, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, PNo, [Error], subOrderBlocked) VALUES (9001, 1, 1, 10, 0, 0, 1, 210, 10, False, False)")
        Sql("INSERT INTO tblStep (WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ResourceID) VALUES (1, 10, 9001, 1, 'Feed part', 210, 20, True, 1)")
        Sql("UPDATE tblOrderPos SET tblOrderPos.State = 10, tblOrderPos.Start = IIf([tblOrderPos]![State]=0,NOW(), tblOrderPos.Start) WHERE tblOrderPos.ONo=9001 AND tblOrderPos.OPos=1;")
        ' Copies the start time to the step through the join on both ONo and OPos.
        Sql("UPDATE tblStep INNER JOIN tblOrderPos ON (tblStep.OPos = tblOrderPos.OPos) AND (tblStep.ONo = tblOrderPos.ONo) SET tblStep.Start = tblOrderPos.Start WHERE (((tblOrderPos.ONo)=9001));")
        Sql("Insert Into tblFinStep (ONo) Select * FROM tblStep WHERE ONo=9001")

        Dim order As DataRow = Sql("SELECT * FROM qrOrder WHERE ONo=9001").Rows(0)
        Assert.Equal(planned.AddSeconds(-30), order("Release"))
        Assert.Equal("Berger Tools", order("Company"))
        ' State 10, set above, shows as "started" in the saved query qrOrderPos.
        Assert.Equal("started", Sql("SELECT * FROM qrOrderPos WHERE ONo=9001").Rows(0)("StateShort"))
        Dim finStep As DataRow = Sql("SELECT * FROM tblFinStep WHERE ONo=9001").Rows(0)
        Assert.Equal(True, finStep("FirstStep"))
        Assert.False(IsDBNull(finStep("Start")))

        ' Teardown also checks each delete took effect, so the next run starts without 9001.
        For Each t As String In {"tblFinStep", "tblStep", "tblOrderPos", "tblOrder"}
            Sql("DELETE * FROM " & t & " WHERE ONo=9001")
            Assert.Equal(0, Sql("SELECT * FROM " & t & " WHERE ONo=9001").Rows.Count)
        Next
    End Sub

    <Fact>
    Public Sub WriteChangesSavesAnEditedRowWithAReservedWordColumn()
        Dim db As New DbCommand
        db.Open()
        Dim dt As DataTable = db.SqlCommand("SELECT * FROM tblChartDef")
        Dim row As DataRow = dt.Select("ChartNo = 1")(0)
        row("Default") = 2
        row("Description") = "Depth in mm"
        ' The DataTable and this SELECT go together, so the column Default, a reserved word, must
        ' survive the write.
        Dim saved As Boolean = db.WriteChanges(dt, "SELECT * FROM tblChartDef")
        db.Close()

        ' Reads back before the seeded values are restored, and restores before asserting, so
        ' chart 1 is put back even when an assertion fails.
        Dim check As DataTable = Sql("SELECT [Default], Description FROM tblChartDef WHERE ChartNo=1")
        Sql("UPDATE tblChartDef SET [Default] = 1, Description = 'Drilling depth' WHERE ChartNo=1")
        Assert.True(saved)
        Assert.Equal(2, check.Rows(0)("Default"))
        Assert.Equal("Depth in mm", check.Rows(0)("Description"))
    End Sub

    <Fact>
    Public Sub GetTablesListsTablesAndSavedQueries()
        Dim db As New DbCommand
        db.Open()
        Dim tables As DataTable = db.getTables()
        db.Close()

        ' Names are lower-cased so the checks ignore case, and system tables are left out, so
        ' saved queries such as qrorderpos count along with tables.
        Dim names As List(Of String) = tables.Select("TABLE_TYPE <> 'SYSTEM TABLE'").Select(Function(r) r("TABLE_NAME").ToString().ToLower()).ToList()
        Assert.Contains("tblorder", names)
        Assert.Contains("tblmachinereport", names)
        Assert.Contains("qrorderpos", names)
        ' Exactly 54 tables and saved queries; any object added to or removed from the schema
        ' changes this count.
        Assert.Equal(54, names.Count)
    End Sub
End Class
