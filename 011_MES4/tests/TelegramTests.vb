Imports System.Net.Sockets
Imports MES4.Tests.MainWindow

''' <summary>
''' Telegrams to Main's two servers, as the stations send them: the event server on Port1 answers
''' each telegram (128-byte header, PLC type 1 = little endian) after Fifo has run its definition
''' in tblSqlQuery; the machine-state server on Port2 takes 4-byte state packets.
''' </summary>
Public Class TelegramTests
    ' Header offsets (Configuration\HeaderGet.xml); order creation (101/2, 101/4) reads the quantity at 68 (101/2 the
    ' customer at 56), the next order to a free position (100/101) the buffer of the target positions.
    Private Const Pno As Integer = 36, ResourceID As Integer = 14, ONo As Integer = 16, OPos As Integer = 20, WPNo As Integer = 22, BufNo As Integer = 26, BufPos As Integer = 28, StepNo As Integer = 44, MaxRecords As Integer = 46, CNo As Integer = 56, Quantity As Integer = 68, TargetBufNo As Integer = 68

    ''' <summary>A telegram of a station: the header with these fields, then the data.</summary>
    Private Shared Function NewTelegram(ByVal MClass As Short, ByVal MNo As Short, ByVal Fields As Dictionary(Of Integer, Integer), ByVal Data As Byte()) As Byte()
        Dim Bytes(128 + Data.Length - 1) As Byte
        Bytes(0) = 51 : Bytes(1) = 51 : Bytes(2) = 51 : Bytes(3) = 1
        BitConverter.GetBytes(MClass).CopyTo(Bytes, 6)
        BitConverter.GetBytes(MNo).CopyTo(Bytes, 8)
        BitConverter.GetBytes(CShort(Data.Length)).CopyTo(Bytes, 12)
        For Each Field In Fields
            If Field.Key = ONo OrElse Field.Key = Pno Then
                BitConverter.GetBytes(Field.Value).CopyTo(Bytes, Field.Key)
            Else
                BitConverter.GetBytes(CShort(Field.Value)).CopyTo(Bytes, Field.Key)
            End If
        Next
        Data.CopyTo(Bytes, 128)
        Return Bytes
    End Function

    ''' <summary>Reads the server's answer to a telegram of MClass/MNo: the header, then the data whose length it gives.</summary>
    Private Shared Function ReadAnswer(ByVal Stream As NetworkStream, ByVal MClass As Short, ByVal MNo As Short) As Byte()
        Dim Answer(127) As Byte
        Dim Count As Integer = 0
        While Count < Answer.Length
            Dim Read As Integer = Stream.Read(Answer, Count, Answer.Length - Count)
            Assert.True(Read > 0, "no answer")
            Count += Read
            If Count = 128 Then ReDim Preserve Answer(127 + BitConverter.ToInt16(Answer, 12))
        End While
        Assert.Equal(New Byte() {51, 51, 51, 51}, Answer.Take(4).ToArray())
        Assert.Equal(MClass, BitConverter.ToInt16(Answer, 6))
        Assert.Equal(MNo, BitConverter.ToInt16(Answer, 8))
        Return Answer
    End Function

    ''' <summary>Sends one telegram to the event server and returns the answer.</summary>
    Private Shared Function Send(ByVal Client As TcpClient, ByVal MClass As Short, ByVal MNo As Short, ByVal Fields As Dictionary(Of Integer, Integer), Optional ByVal Data As Byte() = Nothing) As Byte()
        Dim Bytes As Byte() = NewTelegram(MClass, MNo, Fields, If(Data, New Byte() {}))
        Client.GetStream().Write(Bytes, 0, Bytes.Length)
        Return ReadAnswer(Client.GetStream(), MClass, MNo)
    End Function

    Private Shared Function Connect(ByVal Port As Integer) As TcpClient
        Connect = New TcpClient("127.0.0.1", Port)
        Connect.ReceiveTimeout = 30000
    End Function

    <Fact>
    Public Sub PartReportIsWrittenAndAnsweredAndAnUndefinedTelegramGetsErrorState1()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
            Dim Reports As String = "SELECT ID FROM tblPartsReport WHERE ResourceID = 2 AND PNo = 10 AND ErrorID = 1"
            Dim Before As Integer = Sql(Reports).Rows.Count
            Dim Answer As Byte() = Send(Client, 2, 1, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}, {Pno, 10}}, BitConverter.GetBytes(CShort(1)))
            Assert.Equal(0, BitConverter.ToInt16(Answer, 10))
            Assert.Equal(Before + 1, Sql(Reports).Rows.Count)

            Answer = Send(Client, 99, 7, New Dictionary(Of Integer, Integer))
            Assert.Equal(1, BitConverter.ToInt16(Answer, 10))
        End Using
    End Sub

    ''' <summary>A telegram whose definition's SQL fails in the database (a column that tblResource lacks) gets error state 1.</summary>
    <Fact>
    Public Sub TelegramWhoseSqlFailsGetsErrorState1()
        Sql("INSERT INTO tblSqlQuery (MClass, MNo, Short, Description, SqlString, AnswerParameterList, QueryParameterList, MaxRecords) VALUES (2, 11, 'ResourceNote', 'Note of a resource', 'SELECT Note FROM tblResource WHERE ResourceID = #ResourceID', 0, 0, 0)")
        Try
            Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
                Assert.Equal(1S, BitConverter.ToInt16(Send(Client, 2, 11, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}), 10))
            End Using
        Finally
            Sql("DELETE FROM tblSqlQuery WHERE MClass = 2 AND MNo = 11")
        End Try
    End Sub

    <Fact>
    Public Sub StepStartAndEndMoveThePositionAndTheLastEndFinishesTheOrder()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
            ' A production order (customer 0) for one drilled housing (work plan 1: steps 10, 20, 30); the answer names its first step.
            Dim Answer As Byte() = Send(Client, 101, 2, New Dictionary(Of Integer, Integer) From {{Pno, 10}, {WPNo, 1}, {CNo, 0}, {Quantity, 1}})
            Dim Order As Integer = BitConverter.ToInt32(Answer, ONo)
            ' Config.xml keeps the number after it, for the next start of the program.
            Dim Saved As New MES4.dsConfig
            Saved.ReadXml("Configuration/Config.xml")
            Assert.Equal(Order + 1, CInt(Saved.Tables("ConfigONo").Rows(0)("nextONo")))
            Assert.Equal(1, BitConverter.ToInt16(Answer, OPos))
            Assert.Equal(10, BitConverter.ToInt16(Answer, StepNo))
            Dim Position As New Dictionary(Of Integer, Integer) From {{ONo, Order}, {OPos, 1}}
            For Each [Step] As Integer In {10, 20, 30}
                Assert.Equal([Step], CInt(Sql("SELECT StepNo FROM tblOrderPos WHERE ONo = " & Order).Rows(0)("StepNo")))
                Send(Client, 101, 10, Position)
                Assert.False(IsDBNull(Sql("SELECT Start FROM tblStep WHERE ONo = " & Order & " AND StepNo = " & [Step]).Rows(0)("Start")))
                Answer = Send(Client, 101, 20, Position)
                If [Step] < 30 Then Assert.Equal([Step] + 10, BitConverter.ToInt16(Answer, StepNo))
            Next
            Assert.Equal(0, Sql("SELECT ONo FROM tblOrder WHERE ONo = " & Order).Rows.Count)
            Assert.Equal(100, CInt(Sql("SELECT State FROM tblFinOrder WHERE ONo = " & Order).Rows(0)("State")))
            Assert.Equal(3, Sql("SELECT [End] FROM tblFinStep WHERE [End] IS NOT NULL AND ONo = " & Order).Rows.Count)

            ' It is listed among the finished orders, and its details show the position, which finished on resource 0 and operation 0.
            W.OpenNode("FinishedOrders")
            Dim Positions As String() = W.Run(Function()
                                                  Dim Finished As MES4.ShowFinishedOrders = W.Form.MdiChildren.OfType(Of MES4.ShowFinishedOrders)().Single()
                                                  Finished.dtStart.Value = Now.AddHours(-1)
                                                  Finished.dtEnd.Value = Now.AddHours(1)
                                                  Finished.bttLoad.PerformClick()
                                                  ' A right click on the order opens its context menu.
                                                  Dim Node As TreeNode = Finished.tvOrder.Nodes(CStr(Order))
                                                  RightClick(Finished.tvOrder, Node.Bounds.X + 2, Node.Bounds.Y + 2)
                                                  Finished.ShowDetailsToolStripMenuItem.PerformClick()
                                                  Dim Details As MES4.ShowOrderDetails = W.Form.MdiChildren.OfType(Of MES4.ShowOrderDetails)().Single()
                                                  Return Details.tvPos.Nodes(CStr(Order)).Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray()
                                              End Function)
            Assert.Equal({"1"}, Positions)
        End Using
    End Sub

    ''' <summary>Tools › Com.-Simulator sends an order telegram (101/2) with the header fields the handler reads; the order number cleared (Ctrl+0) goes as 0.</summary>
    <Fact>
    Public Sub SimulatorOrderTelegramCreatesTheOrderOfItsQuantity()
        Using W As New MainWindow
            Dim Order As Integer = W.Run(Function()
                                             W.Form.PLCSimToolStripMenuItem.PerformClick()
                                             Dim Simulator As MES4.PlcSim = MES4.My.MyProject.Forms.PlcSim
                                             Simulator.lvMessages.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "101" AndAlso i.SubItems(1).Text = "2").Selected = True
                                             For Each Field As DataGridViewRow In Simulator.dgvSendParameter.Rows
                                                 Select Case CStr(Field.Cells("Parameter").Value)
                                                     Case "#PNo" : Field.Cells("Value").Value = 10
                                                     Case "#WPNo" : Field.Cells("Value").Value = 1
                                                     Case "#Quantity" : Field.Cells("Value").Value = 2
                                                     Case "#ONo"
                                                         Simulator.dgvSendParameter.CurrentCell = Field.Cells("Value")
                                                         GetType(DataGridView).GetMethod("ProcessZeroKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Simulator.dgvSendParameter, {Keys.Control Or Keys.D0})
                                                 End Select
                                             Next
                                             Dim Number As Integer = CInt(MES4.Main.dtConfigONo.Rows(0)("nextONo"))
                                             Simulator.bttSend.PerformClick()
                                             Simulator.Close()
                                             Return Number
                                         End Function)
            Try
                Assert.Equal("1 2", String.Join(" ", Sql("SELECT OPos FROM tblOrderPos WHERE PNo = 10 AND ONo = " & Order & " ORDER BY OPos").Rows.Cast(Of DataRow).Select(Function(r) r("OPos"))))
                Assert.Empty(W.Boxes)
            Finally
                DeleteOrder(Order)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Tools › Com.-Simulator, a message with data selected (2/1, its error ID filled in), then one without (10/1): the
    ''' telegram it sends carries no data (sent here to a station of the test's own).
    ''' </summary>
    <Fact>
    Public Sub SimulatorSendsNoDataOfThePreviouslySelectedMessage()
        Dim Station As New TcpListener(Net.IPAddress.Loopback, 0)
        Station.Start()
        Try
            Using W As New MainWindow
                MES4.Main.ServerPort = CType(Station.LocalEndpoint, Net.IPEndPoint).Port
                Dim Simulator As MES4.PlcSim = W.Run(Function()
                                                         W.Form.PLCSimToolStripMenuItem.PerformClick()
                                                         Dim Form As MES4.PlcSim = MES4.My.MyProject.Forms.PlcSim
                                                         Dim Item = Function(MClass As String, MNo As String) Form.lvMessages.Items.Cast(Of ListViewItem).First(Function(i) i.Text = MClass AndAlso i.SubItems(1).Text = MNo)
                                                         Item("2", "1").Selected = True
                                                         CType(Form.dgvSendData.DataSource, DataTable).Rows(0)("Parameter") = "1"
                                                         Item("2", "1").Selected = False
                                                         Item("10", "1").Selected = True
                                                         Return Form
                                                     End Function)
                Using Connection As TcpClient = Station.AcceptTcpClient()
                    ' The simulator waits for an answer, which closing the connection ends.
                    Dim Sent As Task = Task.Run(Sub() W.Run(Sub() Simulator.bttSend.PerformClick()))
                    Connection.ReceiveTimeout = 30000
                    Dim Telegram(127) As Byte
                    Dim Count As Integer = 0
                    While Count < Telegram.Length
                        Dim Read As Integer = Connection.GetStream().Read(Telegram, Count, Telegram.Length - Count)
                        Assert.True(Read > 0, "no telegram")
                        Count += Read
                    End While
                    Assert.Equal({10S, 1S, 0S}, {BitConverter.ToInt16(Telegram, 6), BitConverter.ToInt16(Telegram, 8), BitConverter.ToInt16(Telegram, 12)})
                    Connection.Close()
                    Assert.True(Sent.Wait(30000), "the simulator does not come back")
                End Using
                W.Run(Sub() Simulator.Close())
                Assert.Empty(W.Boxes)
            End Using
        Finally
            Station.Stop()
        End Try
    End Sub

    ''' <summary>Tools › Com.-Simulator sends a resource's text message (10/10) longer than its text parameter (80): cut to its 81 bytes.</summary>
    <Fact>
    Public Sub SimulatorCutsALongTextToItsParameterLength()
        Dim Message As String = "Coolant low at the drilling station: refill the tank before the next order starts there."
        Using W As New MainWindow
            W.Run(Sub()
                      W.Form.PLCSimToolStripMenuItem.PerformClick()
                      Dim Simulator As MES4.PlcSim = MES4.My.MyProject.Forms.PlcSim
                      Simulator.lvMessages.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "10" AndAlso i.SubItems(1).Text = "10").Selected = True
                      CType(Simulator.dgvSendData.DataSource, DataTable).Rows(0)("Parameter") = Message
                      Simulator.bttSend.PerformClick()
                  End Sub)
            WaitFor(Function() MES4.Main.dtMessages.Select("Text = '" & Message.Substring(0, 81) & "'").Length > 0, "the text is not in the messages")
            W.Run(Sub() MES4.My.MyProject.Forms.PlcSim.Close())
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    ''' <summary>Tools › Com.-Simulator sends a part report (2/1) whose error ID is left empty: as 0.</summary>
    <Fact>
    Public Sub SimulatorSendsAnEmptyDataValueAsZero()
        Using W As New MainWindow
            W.Run(Sub()
                      W.Form.PLCSimToolStripMenuItem.PerformClick()
                      Dim Simulator As MES4.PlcSim = MES4.My.MyProject.Forms.PlcSim
                      Simulator.lvMessages.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "2" AndAlso i.SubItems(1).Text = "1").Selected = True
                      Simulator.dgvSendParameter.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Parameter").Value) = "#PNo").Cells("Value").Value = 9099
                      Simulator.bttSend.PerformClick()
                  End Sub)
            Try
                WaitFor(Function() Sql("SELECT PNo FROM tblPartsReport WHERE PNo = 9099 AND ErrorID = 0").Rows.Count = 1, "the part report is not written")
            Finally
                Sql("DELETE FROM tblPartsReport WHERE PNo = 9099")
            End Try
            W.Run(Sub() MES4.My.MyProject.Forms.PlcSim.Close())
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    ''' <summary>Tools › Config SQL saves a telegram definition that has neither a query nor an answer parameter list.</summary>
    <Fact>
    Public Sub ConfigSqlSavesADefinitionWithoutParameterLists()
        Dim Definition As String = "SELECT Description, AnswerParameterList, QueryParameterList FROM tblSqlQuery WHERE MClass = 10 AND MNo = 1"
        Dim Description As String = CStr(Sql(Definition).Rows(0)("Description"))
        Try
            Using W As New MainWindow(3)
                W.Run(Sub()
                          W.Form.ConfigSQLToolStripMenuItem.PerformClick()
                          Dim Config As MES4.ConfigSql = MES4.My.MyProject.Forms.ConfigSql
                          Config.lvMessages.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "10" AndAlso i.SubItems(1).Text = "1").Selected = True
                          Config.txtDescription.Text = "Report of a resource"
                          Config.bttSave.PerformClick()
                          Config.Close()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            Assert.Equal({"Report of a resource", "0", "0"}, Sql(Definition).Rows(0).ItemArray.Select(Function(v) CStr(v)))
        Finally
            Sql("UPDATE tblSqlQuery SET Description = '" & Description & "' WHERE MClass = 10 AND MNo = 1")
        End Try
    End Sub

    ''' <summary>
    ''' Tools › Config SQL saves a parameter list without the parameter removed from its grid; the other stays, under
    ''' the list's new id 91. A new list 92 keeps the parameter whose list id its grid row leaves empty.
    ''' </summary>
    <Fact>
    Public Sub ConfigSqlSavesAParameterListWithoutTheRemovedParameter()
        Sql("INSERT INTO tblSqlQueryParameterList (ParameterListId, ParameterListName) VALUES (90, 'Pallet')")
        Sql("INSERT INTO tblSqlQueryParameter (ParameterId, ParameterListId, ParameterName, Type, StringLength, CoDeSysV3_Address, Step7_Address) VALUES (1, 90, 'PalletID', 1, 0, 0, 0), (2, 90, 'PalletType', 1, 0, 2, 2)")
        Try
            Using W As New MainWindow(3)
                W.Run(Sub()
                          W.Form.ConfigSQLToolStripMenuItem.PerformClick()
                          Dim Config As MES4.ConfigSql = MES4.My.MyProject.Forms.ConfigSql
                          Config.TabControl1.SelectedTab = Config.TabPage2
                          Config.lvParameters.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "90").Selected = True
                          ' The second row selected, then the Delete key.
                          Config.dgvParameters.Rows(1).Selected = True
                          GetType(DataGridView).GetMethod("ProcessDeleteKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Config.dgvParameters, {Keys.Delete})
                          Config.txtParId.Text = "91"
                          Config.bttSaveParameter.PerformClick()
                          Config.bttAddParList.PerformClick()
                          Config.txtParId.Text = "92"
                          CType(Config.dgvParameters.DataSource, DataTable).Rows.Add(1, DBNull.Value, "BoxID", 1, 0, 0, 0)
                          Config.bttSaveParameter.PerformClick()
                          Config.Close()
                      End Sub)
                Assert.Empty(W.Boxes)
            End Using
            Assert.Equal({"91 PalletID", "92 BoxID"}, Sql("SELECT ParameterListId, ParameterName FROM tblSqlQueryParameter WHERE ParameterListId >= 90 ORDER BY ParameterListId").Rows.Cast(Of DataRow).Select(Function(r) r("ParameterListId") & " " & CStr(r("ParameterName"))))
        Finally
            Sql("DELETE FROM tblSqlQueryParameter WHERE ParameterListId >= 90")
            Sql("DELETE FROM tblSqlQueryParameterList WHERE ParameterListId >= 90")
        End Try
    End Sub

    ''' <summary>
    ''' Tools › Config SQL: a new list 93 saved before any list was chosen (no grid) is saved without parameters; list 90
    ''' saved under the taken id 93, then with its id cleared, is refused with a message, and both lists stay as they were.
    ''' </summary>
    <Fact>
    Public Sub ConfigSqlRefusesAParameterListIdThatIsTakenOrEmpty()
        Sql("INSERT INTO tblSqlQueryParameterList (ParameterListId, ParameterListName) VALUES (90, 'Pallet')")
        Sql("INSERT INTO tblSqlQueryParameter (ParameterId, ParameterListId, ParameterName, Type, StringLength, CoDeSysV3_Address, Step7_Address) VALUES (1, 90, 'PalletID', 1, 0, 0, 0)")
        Try
            Using W As New MainWindow(3)
                W.Run(Sub()
                          W.Form.ConfigSQLToolStripMenuItem.PerformClick()
                          Dim Config As MES4.ConfigSql = MES4.My.MyProject.Forms.ConfigSql
                          Config.TabControl1.SelectedTab = Config.TabPage2
                          Config.txtParId.Text = "93"
                          Config.txtParDescription.Text = "Box"
                          Config.bttSaveParameter.PerformClick()
                          Config.lvParameters.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "90").Selected = True
                          Config.txtParId.Text = "93"
                          Config.bttSaveParameter.PerformClick()
                          Config.txtParId.Text = ""
                          Config.bttSaveParameter.PerformClick()
                          Config.Close()
                      End Sub)
                Assert.Equal(2, W.Boxes.Count)
                Assert.Equal("The parameter list could not be saved under id 93.", W.Boxes(0))
            End Using
            Assert.Equal({"90 Pallet", "93 Box"}, Sql("SELECT ParameterListId, ParameterListName FROM tblSqlQueryParameterList WHERE ParameterListId >= 90 ORDER BY ParameterListId").Rows.Cast(Of DataRow).Select(Function(r) r("ParameterListId") & " " & CStr(r("ParameterListName"))))
            Assert.Equal({"90 PalletID"}, Sql("SELECT ParameterListId, ParameterName FROM tblSqlQueryParameter WHERE ParameterListId >= 90").Rows.Cast(Of DataRow).Select(Function(r) r("ParameterListId") & " " & CStr(r("ParameterName"))))
        Finally
            Sql("DELETE FROM tblSqlQueryParameter WHERE ParameterListId >= 90")
            Sql("DELETE FROM tblSqlQueryParameterList WHERE ParameterListId >= 90")
        End Try
    End Sub

    ''' <summary>
    ''' A telegram definition whose SQL takes a text of the station (string list 4, quoted in the SQL): the text is
    ''' written as the station sent it, from a station with a little-endian controller and from one with a Siemens
    ''' controller (PLC type 2: header and data in S7 byte order, the text an S7 string of 80, its two length bytes first).
    ''' </summary>
    <Fact>
    Public Sub TextParameterOfATelegramIsWrittenAsItIs()
        Sql("INSERT INTO tblSqlQuery (MClass, MNo, Short, Description, SqlString, AnswerParameterList, QueryParameterList, MaxRecords) VALUES (2, 10, 'ResourceText', 'Description of a resource', 'UPDATE tblResource SET Description = ''Text'' WHERE ResourceID = #ResourceID', 0, 4, 0)")
        Sql("INSERT INTO tblResource (ResourceID, ResourceName, Description, PlcType, IP, Picture, ParallelProcessing, WebPage, DefaultBrowser, TopologyType) VALUES (90, 'Press', 'Press with a Siemens controller', 2, '127.0.0.2', 'Pictures/Default/Empty.png', 0, '', 0, 1)")
        Dim Description As String = CStr(Sql("SELECT Description FROM tblResource WHERE ResourceID = 2").Rows(0)("Description"))
        Try
            Using W As New MainWindow, Client As TcpClient = Connect(W.Port1), Siemens As New TcpClient(New Net.IPEndPoint(Net.IPAddress.Parse("127.0.0.2"), 0))
                Dim Station(79) As Byte
                Text.Encoding.UTF8.GetBytes("Operator's drilling station").CopyTo(Station, 0)
                Send(Client, 2, 10, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}, Station)
                Assert.Equal("Operator's drilling station", Sql("SELECT Description FROM tblResource WHERE ResourceID = 2").Rows(0)("Description"))

                Siemens.Connect(Net.IPAddress.Loopback, W.Port1)
                Dim Telegram(128 + 82 - 1) As Byte
                Dim Header As Byte() = {51, 51, 51, 2, 0, 90, 0, 2, 0, 10, 0, 0, 0, 82, 0, 90}
                Header.CopyTo(Telegram, 0)
                Telegram(128) = 80 : Telegram(129) = 10
                Text.Encoding.UTF8.GetBytes("Press worn").CopyTo(Telegram, 130)
                Siemens.GetStream().Write(Telegram, 0, Telegram.Length)
                Dim Answer(127) As Byte
                Dim Count As Integer = 0
                While Count < Answer.Length
                    Dim Read As Task(Of Integer) = Siemens.GetStream().ReadAsync(Answer, Count, Answer.Length - Count)
                    Assert.True(Read.Wait(30000) AndAlso Read.Result > 0, "no answer")
                    Count += Read.Result
                End While
                ' Class 2, number 10, error state 0, no data.
                Assert.Equal(New Byte() {0, 2, 0, 10, 0, 0, 0, 0}, Answer.Skip(6).Take(8).ToArray())
                Assert.StartsWith("Press worn", CStr(Sql("SELECT Description FROM tblResource WHERE ResourceID = 90").Rows(0)("Description")))
                Assert.Empty(W.Boxes)
            End Using
        Finally
            Sql("DELETE FROM tblSqlQuery WHERE MClass = 2 AND MNo = 10")
            Sql("DELETE FROM tblResource WHERE ResourceID = 90")
            Sql("UPDATE tblResource SET Description = '" & Description & "' WHERE ResourceID = 2")
        End Try
    End Sub

    ''' <summary>
    ''' The telegrams Fifo handles itself, each answered from its definition without error: a resource's message and
    ''' state, the AGV's transports, an order created unreleased that is then put on the drilling station's fifo,
    ''' offered there as next order with its step parameters, moved to the store and back, taken off and aborted.
    ''' </summary>
    <Fact>
    Public Sub TelegramsFifoHandlesItselfAreAnsweredAndMoveTheParts()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
            Dim Answered = Function(MClass As Short, MNo As Short, Fields As Dictionary(Of Integer, Integer), Data As Byte()) As Byte()
                               Dim Answer As Byte() = Send(Client, MClass, MNo, Fields, Data)
                               Assert.Equal(0S, BitConverter.ToInt16(Answer, 10))
                               Return Answer
                           End Function
            Dim Buffer = Function(Resource As Integer) String.Join(",", Sql("SELECT ONo FROM tblBufferPos WHERE BufNo = 1 AND ResourceId = " & Resource & " ORDER BY BufPos").Rows.Cast(Of DataRow).Select(Function(r) r("ONo")))
            Answered(10, 10, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}, Text.Encoding.UTF8.GetBytes("Drill worn"))
            Assert.NotEmpty(MES4.Main.dtMessages.Select("Text = 'Drill worn'"))
            Assert.Equal(10, Answered(11, 1, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}, Nothing).Length - 128)
            Assert.Equal(32, Answered(200, 21, New Dictionary(Of Integer, Integer) From {{MaxRecords, 2}}, Nothing).Length - 128)
            Answered(151, 50, New Dictionary(Of Integer, Integer), Nothing)

            Dim Order As Integer = BitConverter.ToInt32(Answered(101, 4, New Dictionary(Of Integer, Integer) From {{Pno, 10}, {WPNo, 1}, {Quantity, 1}}, Nothing), ONo)
            Assert.False(CBool(Sql("SELECT Enabled FROM tblOrder WHERE ONo = " & Order).Rows(0)("Enabled")))
            Dim Position As New Dictionary(Of Integer, Integer) From {{ONo, Order}, {OPos, 1}, {StepNo, 20}}
            Answered(101, 10, Position, Nothing)
            Answered(101, 20, Position, Nothing)
            Answered(101, 1, Position, BitConverter.GetBytes(0)) ' the drilling step's parameter 1: 0, any free position
            Dim Fifo As String = Buffer(2), Store As String = Buffer(1)
            Answered(151, 1, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}, {BufNo, 1}, {Pno, 10}, {ONo, Order}, {OPos, 1}}, Nothing)
            Assert.Equal(Fifo & "," & Order, Buffer(2))
            Sql("INSERT INTO tblStepParameter (WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES (1, 20, " & Order & ", 1, 2, 7)") ' a second parameter of the step
            Dim [Next] As Byte() = Answered(100, 101, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}, {BufNo, 1}, {TargetBufNo, 1}}, Nothing)
            Assert.Equal({Order, 8, 0, 7}, {BitConverter.ToInt32([Next], ONo), [Next].Length - 128, BitConverter.ToInt32([Next], 128), BitConverter.ToInt32([Next], 132)})

            Dim Last As Short = CShort(Fifo.Split(","c).Length + 1)
            Answered(151, 5, New Dictionary(Of Integer, Integer), {2, 0, 1, 0, CByte(Last), 0, 1, 0, 1, 0, 3, 0}) ' fifo (2, 1, Last) to store (1, 1, 3)
            Assert.Equal(Fifo, Buffer(2))
            Assert.EndsWith("," & Order, Buffer(1))
            Answered(151, 5, New Dictionary(Of Integer, Integer), {1, 0, 1, 0, 3, 0, 2, 0, 1, 0, 1, 0})
            Answered(151, 2, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}, {BufNo, 1}, {BufPos, Last}}, Nothing)
            Assert.Equal({Fifo, Store}, {Buffer(2), Buffer(1)})
            Answered(101, 21, Position, Nothing)
            Assert.Empty(W.Boxes)
        End Using
    End Sub

    ''' <summary>A station's telegram that arrives in three pieces (the header split, then the text) is read whole.</summary>
    <Fact>
    Public Sub TelegramInPiecesIsReadWhole()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
            Dim Message As Byte() = NewTelegram(10, 10, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}, Text.Encoding.UTF8.GetBytes("Coolant low"))
            Dim Stream As NetworkStream = Client.GetStream()
            Stream.Write(Message, 0, 64)
            Threading.Thread.Sleep(300)
            Stream.Write(Message, 64, 71)
            Threading.Thread.Sleep(300)
            Stream.Write(Message, 135, Message.Length - 135)
            Assert.Equal(0S, BitConverter.ToInt16(ReadAnswer(Stream, 10, 10), 12))
            Assert.NotEmpty(MES4.Main.dtMessages.Select("Text = 'Coolant low'"))
            ' The next telegram is read as one.
            Assert.Equal(10, Send(Client, 11, 1, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}).Length - 128)
        End Using
    End Sub

    ''' <summary>A telegram queued without the address of its station is dropped with a box, and the next one is answered.</summary>
    <Fact>
    Public Sub TelegramWithoutAddressIsDroppedAndTheNextIsAnswered()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
            W.Form.DataReceived(W.Form, EventArgs.Empty, New MES4.Main.TcpIpStream With {.Header = New Byte(127) {}})
            Assert.Equal(10, Send(Client, 11, 1, New Dictionary(Of Integer, Integer) From {{ResourceID, 2}}).Length - 128)
            Assert.Equal({"Error in Fifo"}, W.Boxes)
        End Using
    End Sub

    ''' <summary>
    ''' Shunt requests (110/1) on the seed's topology, whose positions 1/1 and 2/1 link into each other: the shunt of
    ''' the link out of the source, and 0 for a source outside that loop, which no link reaches.
    ''' </summary>
    <Fact>
    Public Sub ShuntRequestIsAnsweredAlsoForASourceOutsideALoop()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
            Dim Shunt = Function(Source As Byte, Target As Byte) BitConverter.ToInt16(Send(Client, 110, 1, New Dictionary(Of Integer, Integer), {Source, 0, 1, 0, Target, 0, 1, 0}), 128)
            Assert.Equal(1S, Shunt(1, 2))
            Assert.Equal(0S, Shunt(3, 1))
        End Using
    End Sub

    ''' <summary>
    ''' AGV transport request (200/21) for a part on the AGV (buffer type 10) whose next station 93 only station 92
    ''' feeds, which nothing feeds: the docking search ends there unfound (target 0), without a box.
    ''' </summary>
    <Fact>
    Public Sub AgvDockingSearchEndsWithoutABoxWhereNothingFeeds()
        Sql("INSERT INTO tblBuffer (ResourceId, BufNo, Description, Type, BeltNo) VALUES (91, 1, 'AGV', 10, 0)")
        Sql("INSERT INTO tblBufferPos (ResourceId, BufNo, BufPos, PNo, ONo, OPos, [TimeStamp]) VALUES (91, 1, 1, 10, 990, 1, Now())")
        Sql("INSERT INTO tblOrderPos (ONo, OPos, ResourceID, PNo) VALUES (990, 1, 93, 10)")
        Sql("INSERT INTO tblTopology (SourceId, TargetId, ShuntId, SourcePositionId, TargetPositionId) VALUES (92, 93, 1, 1, 1)")
        Try
            Using W As New MainWindow, Client As TcpClient = Connect(W.Port1)
                Dim Answer As Byte() = Send(Client, 200, 21, New Dictionary(Of Integer, Integer) From {{MaxRecords, 1}})
                Assert.Equal({91S, 0S}, {BitConverter.ToInt16(Answer, 128), BitConverter.ToInt16(Answer, 136)})
                Assert.Empty(W.Boxes)
            End Using
        Finally
            Sql("DELETE FROM tblTopology WHERE SourceId = 92")
            Sql("DELETE FROM tblBufferPos WHERE ResourceId = 91")
            Sql("DELETE FROM tblBuffer WHERE ResourceId = 91")
            DeleteOrder(990)
        End Try
    End Sub

    ''' <summary>A telegram server started on a port that is already in use says so in a box.</summary>
    <Fact>
    Public Sub ServerOnAPortInUseSaysSo()
        Using W As New MainWindow
            Dim Server As New MES4.TcpIp
            Server.StartTcpServer(1, W.Port1)
            WaitFor(Function() W.Boxes.Count = 1, "no box")
        End Using
    End Sub

    <Fact>
    Public Sub MachineStatePacketWritesTheMachineReport()
        Using W As New MainWindow, Client As TcpClient = Connect(W.Port2)
            Dim LastID As Object = Sql("SELECT Max(ID) AS LastID FROM tblMachineReport").Rows(0)("LastID")
            ' Resource 2, little endian, automatic mode + busy + MES mode.
            Client.GetStream().Write(New Byte() {2, 0, 1, &H85}, 0, 4)
            Dim Reports As DataTable = Nothing
            WaitFor(Function()
                        Reports = Sql("SELECT * FROM tblMachineReport WHERE ID > " & If(IsDBNull(LastID), 0, LastID))
                        Return Reports.Rows.Count > 0
                    End Function, "no machine report")
            Assert.Equal(1, Reports.Rows.Count)
            Assert.Equal(2, CInt(Reports.Rows(0)("ResourceID")))
            Assert.Equal({True, False, True, False}, {"AutomaticMode", "ManualMode", "Busy", "ErrorL0"}.Select(Function(c) CBool(Reports.Rows(0)(c))).ToArray())
        End Using
    End Sub
End Class
