' The licence file data.bin and the configuration are read relative to the current directory, so
' the tests of this assembly run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Start-up of MES4 behind the splash: the licence check, the licence form and the configuration
''' that Main reads. Run under Xvfb (the licence form is a window).
''' </summary>
Public Class StartTests
    Inherits WorkDirectory

    ''' <summary>Runs an action that could open a message box; fails instead of waiting on it.</summary>
    Private Shared Sub RunWithoutWaiting(ByVal Action As Action)
        Dim Run As Task = Task.Run(Action)
        Assert.True(Run.Wait(TimeSpan.FromSeconds(30)), "a message box is waiting")
    End Sub

    <Fact>
    Public Sub LicenceCheckFailsWithoutDataBin()
        Assert.False(File.Exists("data.bin"))
        Assert.False(New MES4.Key().chkActulaLicense())
    End Sub

    <Fact>
    Public Sub LicenceCheckFailsWithForeignKey()
        ' A key of the licence's form (Base64 of IV and cipher text) made for another machine.
        Dim Foreign(63) As Byte
        For i As Integer = 0 To Foreign.Length - 1
            Foreign(i) = CByte((i * 37 + 11) Mod 256)
        Next
        Call New MES4.Key().WriteLicence(Convert.ToBase64String(Foreign))
        Assert.False(New MES4.Key().chkActulaLicense())
    End Sub

    <Fact>
    Public Sub LicenceFormWritesTheTypedKey()
        Using Licence As New MES4.frmLicence
            Licence.Show()
            Licence.txtKey.Text = " ABCD-1234-EFGH "
            Licence.bttOk.PerformClick()
            Assert.False(Licence.Visible)
        End Using
        Using Reader As New BinaryReader(File.OpenRead("data.bin"))
            Assert.Equal("ABCD-1234-EFGH", Reader.ReadString())
        End Using
        Assert.False(New MES4.Key().chkActulaLicense())
    End Sub

    <Fact>
    Public Sub ConfigXmlLoadsWithTheValuesMainReads()
        Dim Configuration As New MES4.dsConfig
        Configuration.ReadXml("Configuration\Config.xml")
        Dim Config As DataRow = Configuration.Tables("Config").Rows(0)
        Assert.Equal(2000, CInt(Config.Item("Port1")))
        Assert.Equal(2001, CInt(Config.Item("Port2")))
        Assert.True(CInt(Config.Item("Clients1")) > 0 AndAlso CInt(Config.Item("Clients2")) > 0)
        Assert.True(CInt(Config.Item("RefreshTime")) > 0)
        Assert.InRange(CInt(Config.Item("User")), 0, 3)
        Assert.Equal("", CStr(Config.Item("StartWindows")))
        Assert.False(CBool(Config.Item("RepairDatabase")))
        Assert.False(CBool(Config.Item("DeleteOrderFin")) Or CBool(Config.Item("DeleteOrders")))
        Dim ConfigONo As DataRow = Configuration.Tables("ConfigONo").Rows(0)
        ' Both spellings of the column are used by the order forms.
        Assert.Equal(CInt(ConfigONo.Item("nextONo")), CInt(ConfigONo.Item("NextONo")))
        Assert.InRange(CInt(ConfigONo.Item("NextONo")), CInt(ConfigONo.Item("minONo")), CInt(ConfigONo.Item("maxONo")))
    End Sub

    <Fact>
    Public Sub TelegramHeadersLoadAsFifoReadsThem()
        Dim HeaderGet As DataTable = New MES4.dsHeader().dtHeader
        HeaderGet.ReadXml("Configuration\HeaderGet.xml")
        Dim HeaderSend As DataTable = New MES4.dsHeader().dtHeader
        HeaderSend.ReadXml("Configuration\HeaderSend.xml")
        ' The answer's header (HeaderSend) goes to an S7 by HeaderGet's fields, which also name what only telegrams carry.
        Assert.InRange(HeaderSend.Rows.Count, 1, HeaderGet.Rows.Count)
        ' Fifo writes the answer's header and PlcSim the telegram's field after field in the order
        ' of the rows, so each address must follow the previous field (Type 1 = 2 bytes, Type 2 =
        ' 4 bytes); PlcSim takes ID 8, 9 and 20 as ONo, OPos and StepNo.
        For Each Header As DataTable In {HeaderGet, HeaderSend}
            Dim Address As Integer = 0
            For Each Row As DataRow In Header.Rows
                Assert.Equal(Address, CInt(Row.Item("CoDeSysV3_Address")))
                Address += If(CInt(Row.Item("Type")) = 2, 4, 2)
            Next
            Assert.Equal({"ONo", "OPos", "StepNo"}, Header.Select("ID = 8 OR ID = 9 OR ID = 20", "ID").Select(Function(r) r.Item("ParameterName").ToString().TrimStart("#"c)).ToArray())
        Next
        Assert.Equal(6, CInt(HeaderGet.Select("ParameterName = '#MClass'")(0).Item("CoDeSysV3_Address")))
    End Sub

    <Fact>
    Public Sub RepairDatabaseCompactsTheFileInPlace()
        File.WriteAllText("mes.db", "data")
        RunWithoutWaiting(Sub() Call New MES4.DbCommand().CompactAndEncrypt(Path.Combine(Folder, "mes.db")))
        Assert.Equal("data", File.ReadAllText("mes.db"))
    End Sub
End Class
