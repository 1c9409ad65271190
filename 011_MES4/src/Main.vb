''' <summary>
''' Acts as the MDI main window of the program. On load it reads Configuration\Config.xml, can
''' compact the database, clears order tables if configured, starts the message fifo and two TCP
''' servers, builds the machine-state tables and restores a saved window layout. Data from the event
''' server is queued in the shared qMessages under a lock, and data that Fifo raises through
''' SendData is sent back out through the same server. Timers reload open views whenever bDBChanges
''' is set, update the message counter, run cyclic task handling and generate cyclic orders. On
''' close, only the nextONo value is written back into the config file.
''' </summary>
Public Class Main
    Public Shared bShowMessagesBusy As Boolean = False
    ''' <summary>
    ''' While this is set, the tTaskHandling timer skips StartCyclicTaskHandling. It has no As
    ''' clause, so it is an Object that holds a Boolean.
    ''' </summary>
    Public Shared bAutohandling = False
    ''' <summary>
    ''' Re-entrancy guard for AutomaticRefreshUI. That method sets it on entry and clears it on
    ''' exit, so a call that arrives during a running cycle returns without doing anything.
    ''' </summary>
    Public Shared bBusyCycle As Boolean = False

    ''' <summary>
    ''' Set at load from the CommunicateOnStart config column.
    ''' </summary>
    Public Shared FifoActive As Boolean = True
    ''' <summary>
    ''' Request flag for a view reload. Opening windows, the Reload menu and the end of Main_Load
    ''' set it. AutomaticRefreshUI clears it on the next cycle and reloads the open views.
    ''' </summary>
    Public Shared bDBChanges As Boolean = False
    ''' <summary>
    ''' AutomaticRefreshUI resets this to False on every call. It becomes True only in a cycle that
    ''' found bDBChanges set.
    ''' </summary>
    Public Shared bAutoResfreshDetailes As Boolean = False
    Public Shared func As New Functions
    Public Event RefreshUi()
    ''' <summary>
    ''' Filled once at load from dbCmd.getDestination.
    ''' </summary>
    Dim DbLocation As String
    Dim Task As New TaskHandling
    ''' <summary>
    ''' WithEvents lets DataReceived and SendData2Tcp bind to this server's events through Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents EventServer As New TcpIp
    Public WithEvents TcpMessageHandling As New Fifo
    ''' <summary>
    ''' Second server, started on Port2 with Clients2 clients after the event server is already
    ''' running.
    ''' </summary>
    Public CyclicServer As New TcpIpServerStates
    ''' <summary>
    ''' True only while DataReceived is adding an entry to qMessages.
    ''' </summary>
    Public bBusy As Boolean = False
    Dim dsConfiguration As New dsConfig
    ''' <summary>
    ''' The ConfigONo table of the loaded config dataset, not a copy. Clearing dsConfiguration
    ''' therefore empties it too, which is why FormClosing reads nextONo before calling Clear.
    ''' </summary>
    Public Shared dtConfigONo As Data.DataTable
    ''' <summary>
    ''' Filled by DataReceived inside SyncLock on this queue, so the queue object itself serves as
    ''' the lock.
    ''' </summary>
    Public Shared qMessages As New Queue(Of TcpIpStream)
    Public Shared bsConfigONo As New BindingSource
    ''' <summary>
    ''' Holds the same Port1 value that the event server is started with.
    ''' </summary>
    Public Shared ServerPort As Integer
    ''' <summary>
    ''' Built from the current culture's short date pattern and long time pattern. In de-DE, for
    ''' example, this gives "dd.MM.yyyy HH:mm:ss".
    ''' </summary>
    Public Shared DateTimeFormat As String

    ''' <summary>
    ''' One row per resource with ResourceID &gt; 0, in ID order. Every integer state column starts
    ''' at 0.
    ''' </summary>
    Public Shared dtMachineStatesRaw As Data.DataTable
    Public Shared startTime As Date
    ''' <summary>
    ''' Rebuilt from scratch by createTblWindowPos each time the layout is saved.
    ''' </summary>
    Private dtTblWindows As Data.DataTable
    ''' <summary>
    ''' Created empty by CreateWindowTable at start. DefaultLayoutToolStripMenuItem_Click empties it
    ''' again.
    ''' </summary>
    Public Shared dtWindowsPos As Data.DataTable
    ''' <summary>
    ''' The Message table of a new Messages dataset. DataReceived(strMessage) appends rows in the
    ''' order time, resource, text, level, so this order must match the table's columns.
    ''' </summary>
    Public Shared dtMessages As Data.DataTable
    ''' <summary>
    ''' Incremented once per message. tRefreshUi_Tick compares the status text with this count to
    ''' detect new messages.
    ''' </summary>
    Public Shared MessageCount As Integer
    Public Shared bLogfile As Boolean = False
    ''' <summary>
    ''' The default of 4 is replaced by the config User column at load and by UserLogin.
    ''' activateUserRights matches it against the UserRights values, and the order-entry windows
    ''' require it to be greater than 0.
    ''' </summary>
    Public Shared ActualUserRights As Integer = 4
    ''' <summary>
    ''' Loaded at start by joining tblResource with tblBookedBufMsg. If that query throws, the
    ''' exception is swallowed and this field stays Nothing.
    ''' </summary>
    Public Shared dtBookedBuf As Data.DataTable
    ''' <summary>
    ''' AutomaticRefreshUI reloads ShowBuffer only while this flag is False. This class only ever
    ''' sets it to True.
    ''' </summary>
    Public bDbChangeBuffer As Boolean = False
    Public bDbChangeActualOrder As Boolean = False
    Public bDbChangePlanedOrder As Boolean = False
    Public bDbChangeFinishedOrder As Boolean = False
    Public bDbChangeUtility As Boolean = False
    ''' <summary>
    ''' Display version of the machine states, with a bitmap in each state column.
    ''' CreateMachineStatetable replaces it at load.
    ''' </summary>
    Public Shared dtMachineStates As New DataTable
    Public Shared bStateBusy As Boolean = False
    ''' <summary>
    ''' Lowest level among the messages received so far, where 4 means none. tRefreshUi_Tick uses it
    ''' directly as an index into ilMessages.
    ''' </summary>
    Public Shared MessageLevel As Integer = 4

    ''' <summary>
    ''' One unit of received TCP data as it is passed from the event server into qMessages.
    ''' </summary>
    Public Structure TcpIpStream
        Dim Address As String
        Dim Header As Byte()
        Dim Data As Byte()
        Dim strData As String
        Dim bSimple As Boolean
    End Structure

    ''' <summary>
    ''' Every later step reads the config, so it is loaded first. If it cannot be read, Me.Close
    ''' does not stop this method. The code below still runs, and the first access to the Config
    ''' table then throws into the outer Catch, which shows the exception text.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim dbCmd As New DbCommand
            Try
                dsConfiguration.ReadXml("Configuration\Config.xml")
            Catch ex As Exception
                MsgBox("Wrong config file! Please replace it with a correct file")
                Me.Close()
            End Try

            ' Compaction runs before any dbCmd.Open in this method. A failure only shows a
            ' warning, and start-up continues.
            If CBool(dsConfiguration.Tables("Config").Rows(0).Item("RepairDatabase")) = True Then

                Try
                    dbCmd.CompactAndEncrypt(dsConfiguration.Tables("Config").Rows(0).Item("dbPath").ToString)
                Catch ex As Exception
                    MsgBox("Pack and repair of the data base was not possible.", MsgBoxStyle.Exclamation)
                End Try
            End If
            Dim dfi = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            ' For en-US this gives "M/d/yyyy h:mm:ss tt".
            DateTimeFormat = dfi.ShortDatePattern & " " & dfi.LongTimePattern
            Dim Mv As New Messages
            dtMessages = Mv.Tables("Message")
            ' The fifo's database side is initialised before its handling starts. Both happen
            ' before either TCP server is started further down.
            TcpMessageHandling.InitFifoDB()
            TcpMessageHandling.StartFifoHandling()
            ServerPort = CInt(dsConfiguration.Tables("Config").Rows(0).Item("Port1"))
            Dim port1 As Integer = CInt(dsConfiguration.Tables("Config").Rows(0).Item("Port1"))
            Dim clients1 As Integer = CInt(dsConfiguration.Tables("Config").Rows(0).Item("Clients1"))
            Dim port2 As Integer = CInt(dsConfiguration.Tables("Config").Rows(0).Item("Port2"))
            Dim clients2 As Integer = CInt(dsConfiguration.Tables("Config").Rows(0).Item("Clients2"))
            Dim StartWindows As String = CStr(dsConfiguration.Tables("Config").Rows(0).Item("StartWindows"))
            ' Timer.Interval is in milliseconds, so a RefreshTime of 500 refreshes the UI about
            ' twice a second.
            tRefreshUi.Interval = CInt(dsConfiguration.Tables("Config").Rows(0).Item("RefreshTime"))
            ActualUserRights = CInt(dsConfiguration.Tables("Config").Rows(0).Item("User"))

            dtConfigONo = dsConfiguration.Tables("ConfigONo")
            bsConfigONo.DataSource = dtConfigONo
            FifoActive = CBool(dsConfiguration.Tables("Config").Rows(0).Item("CommunicateOnStart"))
            ' When logging is on, LogMessage.csv in the working directory is deleted at each
            ' start, so every run begins a new log.
            If CBool(dsConfiguration.Tables("Config").Rows(0).Item("Logfile")) = True Then
                Dim LogFile As String = "LogMessage.csv"
                If System.IO.File.Exists(LogFile) Then System.IO.File.Delete(LogFile)
            End If
            bLogfile = CBool(dsConfiguration.Tables("Config").Rows(0).Item("Logfile"))
            ' A single connection serves the queries below up to dbCmd.Close, after the
            ' user-rights lookup.
            dbCmd.Open()
            DbLocation = dbCmd.getDestination

            Try
                ' If the query throws, the empty Catch keeps start-up going and dtBookedBuf stays
                ' Nothing.
                dtBookedBuf = dbCmd.SqlCommand("SELECT tblBookedBufMsg.*, tblResource.PlcType, tblResource.IP FROM tblResource INNER JOIN tblBookedBufMsg ON tblResource.ResourceID = tblBookedBufMsg.resResource;")
            Catch ex As Exception

            End Try
            ' The menu check is set from GenOrdersActive first, because actGenericOrders reads
            ' that check to write the Active column of every tblAutomaticOrder row.
            If CBool(dsConfiguration.Tables("Config").Rows(0)("GenOrdersActive")) = True Then GenericOrdersActiveToolStripMenuItem.Checked = True Else GenericOrdersActiveToolStripMenuItem.Checked = False
            actGenericOrders()
            ' Clears the finished-order tables for ONo > 0 in this order: step parameters, steps,
            ' orders, positions. The machine and parts reports are then emptied completely,
            ' because those statements have no WHERE clause.
            If CBool(dsConfiguration.Tables("Config").Rows(0)("DeleteOrderFin")) = True Then
                Dim DelFSqlFinSP As String = "DELETE FROM tblFinStepParameter WHERE ONo > 0 "
                Dim DelFSqlStepFin As String = "DELETE FROM tblFinStep WHERE ONo > 0 "
                Dim DelFSqlPosFin As String = "DELETE FROM tblFinOrderPos WHERE ONo > 0 "
                Dim DelFSqlFin As String = "DELETE FROM tblFinOrder WHERE ONo > 0 "
                dbCmd.SqlCommand(DelFSqlFinSP)
                dbCmd.SqlCommand(DelFSqlStepFin)
                dbCmd.SqlCommand(DelFSqlFin)
                dbCmd.SqlCommand(DelFSqlPosFin)
                Dim DelFSqlMReport As String = "DELETE FROM tblMachineReport"
                dbCmd.SqlCommand(DelFSqlMReport)
                Dim DelFSqlPReport As String = "DELETE FROM tblPartsReport"
                dbCmd.SqlCommand(DelFSqlPReport)
            End If
            ' Does the same for the current orders: step parameters, steps, orders, then
            ' positions, each for ONo > 0.
            If CBool(dsConfiguration.Tables("Config").Rows(0)("DeleteOrders")) = True Then
                Dim DelFSqlStepParams As String = "DELETE FROM tblStepParameter WHERE ONo > 0 "
                Dim DelFSqlStep As String = "DELETE FROM tblStep WHERE ONo > 0 "
                Dim DelFSqlPos As String = "DELETE FROM tblOrderPos WHERE ONo > 0 "
                Dim DelFSqlCO As String = "DELETE FROM tblOrder WHERE ONo > 0 "
                dbCmd.SqlCommand(DelFSqlStepParams)
                dbCmd.SqlCommand(DelFSqlStep)
                dbCmd.SqlCommand(DelFSqlCO)
                dbCmd.SqlCommand(DelFSqlPos)
            End If

            ' The level is concatenated into the SQL. If no row matches, Rows(0) further down
            ' throws into the outer Catch, and no TCP server gets started.
            Dim dtUserRights As DataTable = dbCmd.SqlCommand("SELECT * FROM tblUserControl WHERE UserLevel = " & ActualUserRights)
            dbCmd.Close()
            ' Runs after the shared connection is closed. actGenericOrders has already called it
            ' once above.
            func.InitTablesForOrders()
            ToolStripStatusLabel3.Text = CStr(dtUserRights.Rows(0).Item("RoleName"))
            activateUserRights()
            startTime = Now
            ' The event server is started before the machine-state tables exist. The cyclic server
            ' is started only after both tables are built.
            EventServer.StartTcpServer(clients1, port1)
            CreateMachineStatetable()
            CreateMachineStatetableRaw()
            CyclicServer.StartTcpServer(clients2, port2)
            CreateWindowTable()
            Dim dsWindows As New DataSet
            Dim dtTblWindow As New DataTable
            ' An empty StartWindows skips restoring a layout. Otherwise each row of the file's
            ' first table opens one window through ShowFormByName.
            If Not StartWindows = "" Then
                dsWindows.ReadXml(StartWindows)
                dtTblWindow = dsWindows.Tables(0)
                For Each dtRow As DataRow In dtTblWindow.Rows
                    ShowFormByName(CStr(dtRow.Item("Name")), CInt(dtRow.Item("Height")), CInt(dtRow.Item("Width")), CInt(dtRow.Item("X")), CInt(dtRow.Item("Y")))
                Next
            End If
            loadViews()
            ' Setting the flag here makes the first tRefreshUi tick load every view that was
            ' opened above.
            bDBChanges = True
            ' Cyclic order generation starts only now, after the order tables and the database
            ' clean-up are done.
            tCyclicOrders.Enabled = True
            Dim StartMessage As New clMessage
            StartMessage.WriteMessage(0, "MES4 started", 3)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Lists each file in InitData\View by the part of its name before the first dot. "Line.A.xml"
    ''' is listed as "Line", and lbView_SelectedIndexChanged then opens "Line.xml".
    ''' </summary>
    Sub loadViews()
        Dim DirInfo As New System.IO.DirectoryInfo(Application.StartupPath & "\InitData\View")
        Dim Files() As System.IO.FileInfo
        Files = DirInfo.GetFiles
        lbView.Items.Clear()
        For Each fiFile As System.IO.FileInfo In Files
            Dim FileName As String() = fiFile.Name.Split("."c)
            lbView.Items.Add(FileName(0))
        Next
    End Sub

    ''' <summary>
    ''' Builds the empty window-position table with a string Name column and integer Height, Width,
    ''' X and Y columns.
    ''' </summary>
    Public Sub CreateWindowTable()
        Dim Name As New DataColumn("Name")
        Name.DataType = GetType(String)
        Dim Height As New DataColumn("Height")
        Height.DataType = GetType(Integer)
        Dim Width As New DataColumn("Width")
        Width.DataType = GetType(Integer)
        Dim X As New DataColumn("X")
        X.DataType = GetType(Integer)
        Dim Y As New DataColumn("Y")
        Y.DataType = GetType(Integer)
        dtWindowsPos = New DataTable
        dtWindowsPos.Columns.Add(Name)
        dtWindowsPos.Columns.Add(Height)
        dtWindowsPos.Columns.Add(Width)
        dtWindowsPos.Columns.Add(X)
        dtWindowsPos.Columns.Add(Y)
    End Sub

    ''' <summary>
    ''' A message as handed to newMessage. MLevel becomes part of the shared MessageLevel.
    ''' </summary>
    Structure strMessage
        Dim ResourceID As Integer
        Dim Data As String
        Dim MLevel As Integer
    End Structure
    Public Delegate Sub addMessage()
    ''' <summary>
    ''' Wraps DataReceived and drops any exception. sender and e are not used.
    ''' </summary>
    Public Sub newMessage(ByVal sender As Object, ByVal e As EventArgs, Message As strMessage)
        Try
            DataReceived(Message)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Overloads the TCP handler of the same name by parameter type. MessageLevel keeps the minimum
    ''' level seen: levels 3 and then 1 leave it at 1, and a later 2 does not raise it.
    ''' </summary>
    Public Sub DataReceived(Message As strMessage)
        Dim Time As Date = Now
        Main.dtMessages.Rows.Add(Time, Message.ResourceID, Message.Data, Message.MLevel)
        MessageCount += 1
        If Message.MLevel < MessageLevel Then MessageLevel = Message.MLevel
    End Sub

    ''' <summary>
    ''' Builds the numeric state table from every resource with ResourceID &gt; 0. Each row is the
    ''' ID followed by eight zeros, one for each state column added above.
    ''' </summary>
    Private Sub CreateMachineStatetableRaw()
        Dim ResourceID As New DataColumn("ID")
        ResourceID.DataType = GetType(Integer)
        Dim MESMode As New DataColumn("MESMode")
        MESMode.DataType = GetType(Integer)
        Dim AutomaticMode As New DataColumn("AutomaticMode")
        AutomaticMode.DataType = GetType(Integer)
        Dim ManualMode As New DataColumn("ManualMode")
        ManualMode.DataType = GetType(Integer)
        Dim Busy As New DataColumn("Busy")
        Busy.DataType = GetType(Integer)
        Dim Reset As New DataColumn("Reset")
        Reset.DataType = GetType(Integer)
        Dim ErrorL0 As New DataColumn("ErrorL0")
        ErrorL0.DataType = GetType(Integer)
        Dim ErrorL1 As New DataColumn("ErrorL1")
        ErrorL1.DataType = GetType(Integer)
        Dim ErrorL2 As New DataColumn("ErrorL2")
        ErrorL2.DataType = GetType(Integer)

        dtMachineStatesRaw = New DataTable
        dtMachineStatesRaw.Columns.Add(ResourceID)
        dtMachineStatesRaw.Columns.Add(MESMode)
        dtMachineStatesRaw.Columns.Add(AutomaticMode)
        dtMachineStatesRaw.Columns.Add(ManualMode)
        dtMachineStatesRaw.Columns.Add(Busy)
        dtMachineStatesRaw.Columns.Add(Reset)
        dtMachineStatesRaw.Columns.Add(ErrorL0)
        dtMachineStatesRaw.Columns.Add(ErrorL1)
        dtMachineStatesRaw.Columns.Add(ErrorL2)


        Dim dbCmd As New DbCommand
        dbCmd.Open()
        ' The connection is closed before the loop, so rows are added only from the returned
        ' in-memory table.
        Dim dt As DataTable = dbCmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.IP, tblResource.Picture FROM tblResource WHERE (((tblResource.ResourceID)>0)) ORDER BY ResourceID;")
        dbCmd.Close()
        For Each dtRow As DataRow In dt.Rows

            dtMachineStatesRaw.Rows.Add(dtRow.Item("ResourceID"), 0, 0, 0, 0, 0, 0, 0, 0)
        Next

    End Sub

    ''' <summary>
    ''' Builds the displayed machine-state table. Each resource row gets a picture resized to 40
    ''' pixels high, its ID, name and IP, a red image for MESMode and Connected, and grey for the
    ''' seven other states. All rows share the same picRed and picGrey Image objects.
    ''' </summary>
    Private Sub CreateMachineStatetable()
        Dim PicColumn As New DataColumn("Picture")
        PicColumn.DataType = GetType(System.Drawing.Bitmap)
        Dim ResourceID As New DataColumn("ID")
        ResourceID.DataType = GetType(Integer)
        Dim Name As New DataColumn("Name")
        Name.DataType = GetType(String)
        Dim MESMode As New DataColumn("MESMode")
        MESMode.DataType = GetType(System.Drawing.Bitmap)
        Dim AutomaticMode As New DataColumn("AutomaticMode")
        AutomaticMode.DataType = GetType(System.Drawing.Bitmap)
        Dim ManualMode As New DataColumn("ManualMode")
        ManualMode.DataType = GetType(System.Drawing.Bitmap)
        Dim Busy As New DataColumn("Busy")
        Busy.DataType = GetType(System.Drawing.Bitmap)
        Dim Reset As New DataColumn("Reset")
        Reset.DataType = GetType(System.Drawing.Bitmap)
        Dim ErrorL0 As New DataColumn("ErrorL0")
        ErrorL0.DataType = GetType(System.Drawing.Bitmap)
        Dim ErrorL1 As New DataColumn("ErrorL1")
        ErrorL1.DataType = GetType(System.Drawing.Bitmap)
        Dim ErrorL2 As New DataColumn("ErrorL2")
        ErrorL2.DataType = GetType(System.Drawing.Bitmap)
        Dim IPC As New DataColumn("IP")
        IPC.DataType = GetType(String)
        Dim Connected As New DataColumn("Connected")
        Connected.DataType = GetType(System.Drawing.Bitmap)
        dtMachineStates = New DataTable
        dtMachineStates.Columns.Add(PicColumn)
        dtMachineStates.Columns.Add(ResourceID)
        dtMachineStates.Columns.Add(Name)
        dtMachineStates.Columns.Add(MESMode)
        dtMachineStates.Columns.Add(AutomaticMode)
        dtMachineStates.Columns.Add(ManualMode)
        dtMachineStates.Columns.Add(Busy)
        dtMachineStates.Columns.Add(Reset)
        dtMachineStates.Columns.Add(ErrorL0)
        dtMachineStates.Columns.Add(ErrorL1)
        dtMachineStates.Columns.Add(ErrorL2)
        dtMachineStates.Columns.Add(IPC)
        dtMachineStates.Columns.Add(Connected)


        Dim dbCmd As New DbCommand
        dbCmd.Open()
        Dim dt As DataTable = dbCmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.IP, tblResource.Picture FROM tblResource WHERE (((tblResource.ResourceID)>0)) ORDER BY ResourceID;")
        dbCmd.Close()

        ' The default images are loaded relative to the working directory. If one is missing, the
        ' exception leaves this method and reaches the Catch in Main_Load.
        Dim picGrey As Image = Image.FromFile("Pictures/Default/grey.png")
        Dim picRed As Image = Image.FromFile("Pictures/Default/red.png")
        Dim Tools As New Tools
        For Each dtRow As DataRow In dt.Rows
            Dim pic As Image
            Try
                ' CStr of a DBNull Picture throws just like a missing file does. Both cases fall
                ' back to Empty.png.
                pic = Image.FromFile(CStr(dtRow.Item("Picture")))
            Catch ex As Exception
                pic = Image.FromFile("Pictures/Default/Empty.png")
            End Try
            Dim picResized As Image = Tools.PicResizeByHeight(pic, 40)
            dtMachineStates.Rows.Add(picResized, dtRow.Item("ResourceID"), dtRow.Item("ResourceName"), picRed, picGrey, picGrey, picGrey, picGrey, picGrey, picGrey, picGrey, dtRow.Item("IP"), picRed)
        Next
    End Sub
    ''' <summary>
    ''' Re-reads the resources and reloads their pictures with the same Empty.png fallback and
    ''' 40-pixel height that CreateMachineStatetable uses.
    ''' </summary>
    Private Sub refreshPicturesMachinestates()
        Dim dbCmd As New DbCommand
        Dim Tools As New Tools
        dbCmd.Open()
        Dim dt As DataTable = dbCmd.SqlCommand("SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.Description, tblResource.IP, tblResource.Picture FROM tblResource WHERE (((tblResource.ResourceID)>0)) ORDER BY ResourceID;")
        dbCmd.Close()
        For Each dtRow As DataRow In dt.Rows
            Dim pic As Image
            Try
                pic = Image.FromFile(CStr(dtRow.Item("Picture")))
            Catch ex As Exception
                pic = Image.FromFile("Pictures/Default/Empty.png")
            End Try
            Dim picResized As Image = Tools.PicResizeByHeight(pic, 40)
            ' Only the picture and name of a resource with a row in dtMachineStates are refreshed;
            ' the state images are kept. A resource added after the start has no row and is skipped.
            Dim dtRows() As DataRow = dtMachineStates.Select("ID=" & dtRow.Item("ResourceID"))
            If dtRows.Length > 0 Then
                dtRows(0).Item("Picture") = picResized
                dtRows(0).Item("Name") = dtRow.Item("ResourceName")
            End If
        Next

    End Sub
    Private Sub DBEditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DBEditorToolStripMenuItem.Click
        DbEditor.Show()
        DbEditor.Focus()
    End Sub

    Private bClosing As Boolean = False
    ''' <summary>
    ''' Shuts down the fifo and then both servers. It then re-reads Config.xml from disk and writes
    ''' only nextONo into it. Any other edits made to the file while the program ran are kept, and
    ''' the values read at load are not written back.
    ''' </summary>
    Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Mono's Application.Exit below raises FormClosing again: the program closes once.
        If bClosing Then Return
        bClosing = True
        Cursor.Current = Cursors.WaitCursor
        Try
            TcpMessageHandling.endFiFo()
            EventServer.CloseTcpServer()
            CyclicServer.CloseTcpServer()
            ' Read before Clear, because Clear empties dtConfigONo together with the rest of
            ' dsConfiguration.
            Dim lastOno As Integer = CInt(dtConfigONo.Rows(0)("nextONo"))
            dsConfiguration.Clear()
            dsConfiguration.ReadXml("Configuration\Config.xml")
            dsConfiguration.Tables("ConfigONo").Rows(0).Item("nextONo") = lastOno
            dsConfiguration.WriteXml("Configuration\Config.xml")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Mono's Application.Exit disposes Main before the windows inside it: they close first.
        closeMdiForms()
        ' Runs even when saving the config failed, because the Catch above only shows the message.
        Application.Exit()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Event-server handler. It only adds the data to qMessages under the queue lock. If adding
    ''' fails, an error message with level 2 is written instead.
    ''' </summary>
    Public Sub DataReceived(sender As Object, e As EventArgs, Data As TcpIpStream) Handles EventServer.DataReceived
        Try
            bBusy = True
            SyncLock qMessages
                Main.qMessages.Enqueue(Data)
            End SyncLock
            bBusy = False
        Catch ex As Exception
            Dim ErrorMessage As New clMessage
            ErrorMessage.WriteMessage(0, "Error on write in fifo: " & ex.Message, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Data the fifo raises through SendData always goes out through EventServer, never through
    ''' CyclicServer.
    ''' </summary>
    Public Sub SendData2Tcp(sender As Object, e As EventArgs, Data As Byte(), Address As String) Handles TcpMessageHandling.SendData
        EventServer.SendStream(Data, Address)
    End Sub


    Private Sub ConfigSQLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigSQLToolStripMenuItem.Click
        ConfigSql.Show()
        ConfigSql.Focus()
    End Sub

    ''' <summary>
    ''' Reloads each view that is created whenever bDBChanges was set, setting that view's bDbChange
    ''' flag before its reload. Exceptions are swallowed, and bBusyCycle is cleared after the Try,
    ''' so a failed cycle does not block later ones.
    ''' </summary>
    Private Sub AutomaticRefreshUI()
        bAutoResfreshDetailes = False
        If Not bBusyCycle Then
            bBusyCycle = True
            Try
                If bDBChanges Then
                    bDBChanges = False
                    bAutoResfreshDetailes = True
                    If ShowActualOrders.Created Then
                        bDbChangeActualOrder = True
                        ShowActualOrders.startLoadData()
                    End If
                    If ShowPlanedOrders.Created Then
                        bDbChangePlanedOrder = True
                        ShowPlanedOrders.startLoadData()
                    End If

                    ' And is not short-circuiting, so both operands are evaluated. The buffer view
                    ' is reloaded only while bDbChangeBuffer is still False.
                    If ShowBuffer.Created And bDbChangeBuffer = False Then
                        bDbChangeBuffer = True
                        ShowBuffer.autoReload()

                    End If
                    If ShowUtilities.Created Then
                        bDbChangeUtility = True
                        ShowUtilities.autoReload()
                    End If

                End If
            Catch ex As Exception

            End Try
            bBusyCycle = False
        End If
    End Sub
    
    Private Sub tRefreshUi_Tick(sender As Object, e As EventArgs) Handles tRefreshUi.Tick
        ' The timer is stopped while it works, so ticks do not pile up during a long reload or
        ' while the error box is open. It resumes only after that.
        tRefreshUi.Enabled = False
        Try
            AutomaticRefreshUI()
            ' The label text serves as the last-seen count. The icon and the log are refreshed
            ' only when "| Messages: n" changes. With a count of 0, the level goes back to 4.
            If Not mCount.Text = " | Messages: " & MessageCount Then
                mCount.Text = " | Messages: " & MessageCount
                If MessageCount = 0 Then MessageLevel = 4
                MLevel.Image = ilMessages.Images(MessageLevel)
                If MessageLog.Created Then MessageLog.reload()
            End If
        Catch ex As Exception
            MsgBox("AutomaticRefreshUI " & vbNewLine & ex.ToString)
        End Try

        tRefreshUi.Enabled = True
    End Sub
    Protected Sub tTaskHandling_Tick(sender As Object, e As EventArgs) Handles tTaskHandling.Tick
        ' Stopped during the call, as in tRefreshUi_Tick. A shown error box keeps it stopped until
        ' the box is closed.
        tTaskHandling.Enabled = False
        If Not bAutohandling Then
            Try
                Task.StartCyclicTaskHandling()
            Catch ex As Exception
                MsgBox("StartCyclicTaskHandling " & vbNewLine & ex.ToString)
            End Try
        End If
        tTaskHandling.Enabled = True
    End Sub

    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click
        Options.Show()
        Options.Focus()
    End Sub


    ''' <summary>
    ''' Refreshes the resource pictures and names, then runs a refresh cycle at once instead of
    ''' waiting for the next tick.
    ''' </summary>
    Private Sub ReloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReloadToolStripMenuItem.Click
        bDBChanges = True
        refreshPicturesMachinestates()
        AutomaticRefreshUI()
    End Sub

    Private Sub tCyclicOrders_Tick(sender As Object, e As EventArgs) Handles tCyclicOrders.Tick
        ' Stopped during generation, so a slow GenerateOrdersCyclic call or an open error box
        ' cannot start a second run.
        tCyclicOrders.Enabled = False
        Try
            func.GenerateOrdersCyclic(True)
        Catch ex As Exception
            MsgBox("GenCyclicOrders " & vbNewLine & ex.ToString)
        End Try
        tCyclicOrders.Enabled = True
    End Sub

    Private Sub PLCSimToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PLCSimToolStripMenuItem.Click
        PlcSim.Show()
        PlcSim.Focus()
    End Sub
    ''' <summary>
    ''' Maps a tree node's Name to a child form and shows it inside this MDI window. NewOrder,
    ''' ProdOrder and CustomerOrder need ActualUserRights &gt; 0. Only the order, buffer and parts
    ''' views set bDBChanges to get an immediate load. A name with no matching case does nothing.
    ''' </summary>
    Private Sub openWindow(ByVal selNode As TreeNode)
        If Not (selNode Is Nothing) Then
            ' Wählen Sie eine Funktion, die der Textknoten darstellt 
            Select Case selNode.Name.ToString()
                Case "ActualOrders"
                    ShowActualOrders.TopLevel = False
                    ShowActualOrders.MdiParent = Me
                    ShowActualOrders.BringToFront()
                    bDBChanges = True
                    ShowActualOrders.Activate()
                    ShowActualOrders.Show()
                    MenuIconRefresh()

                Case "Buffers"
                    ShowBuffer.TopLevel = False
                    ShowBuffer.MdiParent = Me
                    ShowBuffer.BringToFront()
                    bDBChanges = True
                    ShowBuffer.Activate()
                    ShowBuffer.Show()
                    MenuIconRefresh()

                Case "PlanedOrders"
                    ShowPlanedOrders.TopLevel = False
                    ShowPlanedOrders.MdiParent = Me
                    ShowPlanedOrders.BringToFront()
                    bDBChanges = True
                    ShowPlanedOrders.Activate()
                    ShowPlanedOrders.Show()
                    MenuIconRefresh()

                Case "NewOrder"
                    If ActualUserRights > 0 Then
                        SetNewOrder.TopLevel = False
                        SetNewOrder.MdiParent = Me
                        SetNewOrder.BringToFront()
                        bDBChanges = True
                        SetNewOrder.Activate()
                        SetNewOrder.Show()
                        MenuIconRefresh()
                    Else
                        MessageBox.Show("This option is not available with the actual user rights", "advice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                Case "ProdOrder"
                    If ActualUserRights > 0 Then
                        SetNewProdOrder.TopLevel = False
                        SetNewProdOrder.MdiParent = Me
                        SetNewProdOrder.BringToFront()
                        bDBChanges = True
                        SetNewProdOrder.Activate()
                        SetNewProdOrder.Show()
                        MenuIconRefresh()
                    Else
                        MessageBox.Show("This option is not available with the actual user rights", "advice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case "CustomerOrder"
                    If ActualUserRights > 0 Then
                        SetNewCustomerOrder.TopLevel = False
                        SetNewCustomerOrder.MdiParent = Me
                        SetNewCustomerOrder.BringToFront()
                        bDBChanges = True
                        SetNewCustomerOrder.Activate()
                        SetNewCustomerOrder.Show()
                        MenuIconRefresh()
                    Else
                        MessageBox.Show("This option is not available with the actual user rights", "advice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case "Resources"
                    ShowResources.TopLevel = False
                    ShowResources.MdiParent = Me
                    ShowResources.BringToFront()
                    ShowResources.Show()
                    MenuIconRefresh()
                Case "Operations"
                    ShowOperations.TopLevel = False
                    ShowOperations.MdiParent = Me
                    ShowOperations.BringToFront()
                    ShowOperations.Show()
                    MenuIconRefresh()
                Case "WorkPlans"
                    ShowWorkplans.TopLevel = False
                    ShowWorkplans.MdiParent = Me
                    ShowWorkplans.BringToFront()
                    ShowWorkplans.Show()
                    MenuIconRefresh()

                Case "Parts"
                    ShowParts.TopLevel = False
                    ShowParts.MdiParent = Me
                    ShowParts.BringToFront()
                    bDBChanges = True
                    ShowParts.Activate()
                    ShowParts.Show()
                    MenuIconRefresh()

                Case "UtilitiesConfig"
                    ConfigUtilities.TopLevel = False
                    ConfigUtilities.MdiParent = Me
                    ConfigUtilities.BringToFront()
                    ConfigUtilities.Show()
                    MenuIconRefresh()

                Case "UtilitiesShow"
                    ShowUtilities.TopLevel = False
                    ShowUtilities.MdiParent = Me
                    ShowUtilities.BringToFront()
                    ShowUtilities.Show()
                    MenuIconRefresh()

                Case "ShowResources"
                    ShowResourcesStates.TopLevel = False
                    ShowResourcesStates.MdiParent = Me
                    ShowResourcesStates.BringToFront()
                    ShowResourcesStates.Show()
                    MenuIconRefresh()

                Case "Efficiency"
                    EfficiencyReport.TopLevel = False
                    EfficiencyReport.MdiParent = Me
                    EfficiencyReport.BringToFront()
                    EfficiencyReport.Show()
                    MenuIconRefresh()
                Case "OEE"
                    OEE_Report.TopLevel = False
                    OEE_Report.MdiParent = Me
                    OEE_Report.BringToFront()
                    OEE_Report.Show()
                    MenuIconRefresh()

                Case "SPC"
                    MeasuredCharts.TopLevel = False
                    MeasuredCharts.MdiParent = Me
                    MeasuredCharts.BringToFront()
                    MeasuredCharts.Show()
                    MenuIconRefresh()

                Case "FinishedOrders"
                    ShowFinishedOrders.TopLevel = False
                    ShowFinishedOrders.MdiParent = Me
                    ShowFinishedOrders.BringToFront()
                    ShowFinishedOrders.Show()
                    MenuIconRefresh()

                Case "PNoGroups"
                    ShowPNoGroups.TopLevel = False
                    ShowPNoGroups.MdiParent = Me
                    ShowPNoGroups.BringToFront()
                    ShowPNoGroups.Show()
                    MenuIconRefresh()
                Case "Customers"
                    ShowCustomer.TopLevel = False
                    ShowCustomer.MdiParent = Me
                    ShowCustomer.BringToFront()
                    ShowCustomer.Show()
                    MenuIconRefresh()

            End Select
            ' Runs for every node, including names that match no case.
            Me.MenuStrip1.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Shows the active child's icon on the first menu item, but only when that item's type name is
    ''' SystemMenuItem. The strip height is restored after setting the image, so a larger icon
    ''' bitmap does not change the strip height. A child without an icon shows the program icon
    ''' instead.
    ''' </summary>
    Public Sub MenuIconRefresh()
        If MenuStrip1.Items(0).GetType.Name = "SystemMenuItem" Then
            If ActiveMdiChild IsNot Nothing Then
                MenuStrip1.SuspendLayout()
                If ActiveMdiChild.Icon IsNot Nothing Then
                    Dim Size As Integer = MenuStrip1.Height
                    MenuStrip1.Items(0).Image = ActiveMdiChild.Icon.ToBitmap
                    MenuStrip1.Height = Size
                Else
                    MenuStrip1.Items(0).Image = My.Resources.MES4.ToBitmap
                End If
                MenuStrip1.ResumeLayout()
            End If
        End If
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseAllToolStripMenuItem.Click
        closeMdiForms()
    End Sub
    ''' <summary>
    ''' Walks the array that MdiChildren returns, so closing a child does not change the sequence
    ''' being walked.
    ''' </summary>
    Private Sub closeMdiForms()
        For Each childForm As Form In Me.MdiChildren
            childForm.Close()
        Next
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub


    Private Sub tvMainMenu_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvMainMenu.NodeMouseClick

        ' Rufen Sie den Knoten ab, auf den am diesem Standort geklickt wurde 
        Dim selNode As TreeNode = tvMainMenu.GetNodeAt(e.X, e.Y)
        ' Top-level nodes only expand or collapse. Any node with a parent opens its window through
        ' openWindow.
        If selNode.Parent Is Nothing Then
            If selNode.IsExpanded Then
                selNode.Collapse()
            Else
                selNode.Expand()
            End If

        Else
            openWindow(selNode)
        End If

    End Sub

    ''' <summary>
    ''' Only an OK result closes the open windows and reapplies the role label and menu rights.
    ''' Cancelling leaves everything as it was.
    ''' </summary>
    Private Sub ChangeUserToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangeUserToolStripMenuItem.Click
        UserLogin.ShowDialog()
        If UserLogin.DialogResult = DialogResult.OK Then
            closeMdiForms()
            showUserRole()
            activateUserRights()
        End If
    End Sub
    ''' <summary>
    ''' Looks up RoleName for the current level. If no row matches, Rows(0) throws.
    ''' </summary>
    Private Sub showUserRole()
        Dim dbcmd As New DbCommand
        dbcmd.Open()
        Dim dtUserRights As DataTable = dbcmd.SqlCommand("SELECT * FROM tblUserControl WHERE UserLevel = " & ActualUserRights)
        dbcmd.Close()
        ToolStripStatusLabel3.Text = CStr(dtUserRights.Rows(0).Item("RoleName"))
    End Sub

    ''' <summary>
    ''' Kein_Zugriff and Lesen disable the same six items. Schreiben enables everything except the
    ''' DB editor and the SQL config. Admin enables all six. Any other value leaves the items as
    ''' they are.
    ''' </summary>
    Private Sub activateUserRights()
        Select Case ActualUserRights
            Case UserRights.Kein_Zugriff
                DBEditorToolStripMenuItem.Enabled = False
                ConfigSQLToolStripMenuItem.Enabled = False
                PLCSimToolStripMenuItem.Enabled = False
                SettingsToolStripMenuItem.Enabled = False
                ConnectionsToolStripMenuItem.Enabled = False
                GenericOrdersActiveToolStripMenuItem.Enabled = False
            Case UserRights.Lesen
                DBEditorToolStripMenuItem.Enabled = False
                ConfigSQLToolStripMenuItem.Enabled = False
                PLCSimToolStripMenuItem.Enabled = False
                SettingsToolStripMenuItem.Enabled = False
                ConnectionsToolStripMenuItem.Enabled = False
                GenericOrdersActiveToolStripMenuItem.Enabled = False
            Case UserRights.Schreiben
                DBEditorToolStripMenuItem.Enabled = False
                ConfigSQLToolStripMenuItem.Enabled = False
                PLCSimToolStripMenuItem.Enabled = True
                SettingsToolStripMenuItem.Enabled = True
                ConnectionsToolStripMenuItem.Enabled = True
                GenericOrdersActiveToolStripMenuItem.Enabled = True
            Case UserRights.Admin
                DBEditorToolStripMenuItem.Enabled = True
                ConfigSQLToolStripMenuItem.Enabled = True
                PLCSimToolStripMenuItem.Enabled = True
                SettingsToolStripMenuItem.Enabled = True
                ConnectionsToolStripMenuItem.Enabled = True
                GenericOrdersActiveToolStripMenuItem.Enabled = True
        End Select

    End Sub
    ''' <summary>
    ''' Stores each open child's Name, height, width and position in column order. The dialog starts
    ''' in InitData\View, so a file saved there is listed by loadViews at the next start. The table
    ''' is named WindowCollection and is read back as the file's first table.
    ''' </summary>
    Private Sub SaveWindowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveWindowsToolStripMenuItem.Click
        createTblWindowPos()
        For Each win As Form In Me.MdiChildren
            dtTblWindows.Rows.Add(win.Name, win.Size.Height, win.Size.Width, win.Location.X, win.Location.Y)
        Next
        sfdWindows.InitialDirectory = Application.StartupPath & "\InitData\View"
        sfdWindows.Filter = " (*.xml)|*.xml"
        sfdWindows.FileName = "WindowCollection"
        dtTblWindows.TableName = "WindowCollection"
        Dim dsWindows As New DataSet("Windows")
        dsWindows.EnforceConstraints = False
        dsWindows.Tables.Add(dtTblWindows)
        If sfdWindows.ShowDialog = Windows.Forms.DialogResult.OK Then
            dsWindows.WriteXml(sfdWindows.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Builds a new table with the Name, Height, Width, X and Y columns for each save.
    ''' </summary>
    Private Sub createTblWindowPos()
        Dim Name As New DataColumn("Name")
        Name.DataType = GetType(String)
        Dim Height As New DataColumn("Height")
        Height.DataType = GetType(Integer)
        Dim Width As New DataColumn("Width")
        Width.DataType = GetType(Integer)
        Dim X As New DataColumn("X")
        Width.DataType = GetType(Integer)
        Dim Y As New DataColumn("Y")
        Width.DataType = GetType(Integer)
        dtTblWindows = New DataTable
        dtTblWindows.Columns.Add(Name)
        dtTblWindows.Columns.Add(Height)
        dtTblWindows.Columns.Add(Width)
        dtTblWindows.Columns.Add(X)
        dtTblWindows.Columns.Add(Y)
    End Sub

    ''' <summary>
    ''' Closes every open child before the windows from the chosen file are opened, so the loaded
    ''' layout replaces the current one.
    ''' </summary>
    Private Sub LoadWindowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadWindowsToolStripMenuItem.Click
        Dim dsWindows As New DataSet
        Dim dtTblWindow As New DataTable
        ofdWindows.InitialDirectory = Application.StartupPath & "\InitData\View"
        ofdWindows.Filter = " (*.xml)|*.xml"
        If ofdWindows.ShowDialog = Windows.Forms.DialogResult.OK Then
            dsWindows.ReadXml(ofdWindows.FileName)
            dtTblWindow = dsWindows.Tables(0)
            For Each win As Form In Me.MdiChildren
                win.Close()
            Next
            For Each dtRow As DataRow In dtTblWindow.Rows
                ShowFormByName(CStr(dtRow.Item("Name")), CInt(dtRow.Item("Height")), CInt(dtRow.Item("Width")), CInt(dtRow.Item("X")), CInt(dtRow.Item("Y")))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Callers pass the row's Height as Width and its Width as Height, and Size is then built as
    ''' New Size(Height, Width). A row with Height 300 and Width 500 therefore gives a window 500
    ''' wide and 300 high. Location and Size are set after Show, and names with no matching case are
    ''' ignored.
    ''' </summary>
    Sub ShowFormByName(ByVal FormName As String, ByVal Width As Integer, ByVal Height As Integer, ByVal X As Integer, ByVal Y As Integer)

        Select Case FormName
            Case "ShowActualOrders"
                ShowActualOrders.TopLevel = False
                ShowActualOrders.MdiParent = Me
                ShowActualOrders.BringToFront()
                bDBChanges = True
                ShowActualOrders.Activate()
                ShowActualOrders.Show()
                ShowActualOrders.Location = New Point(X, Y)
                ShowActualOrders.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowBuffer"
                ShowBuffer.TopLevel = False
                ShowBuffer.MdiParent = Me
                ShowBuffer.BringToFront()
                bDBChanges = True
                ShowBuffer.Activate()
                ShowBuffer.Show()
                ShowBuffer.Location = New Point(X, Y)
                ShowBuffer.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowPlanedOrders"
                ShowPlanedOrders.TopLevel = False
                ShowPlanedOrders.MdiParent = Me
                ShowPlanedOrders.BringToFront()
                bDBChanges = True
                ShowPlanedOrders.Activate()
                ShowPlanedOrders.Show()
                ShowPlanedOrders.Location = New Point(X, Y)
                ShowPlanedOrders.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "SetNewOrder"
                If ActualUserRights > 0 Then
                    SetNewOrder.TopLevel = False
                    SetNewOrder.MdiParent = Me
                    SetNewOrder.BringToFront()
                    bDBChanges = True
                    SetNewOrder.Activate()
                    SetNewOrder.Show()
                    SetNewOrder.Location = New Point(X, Y)
                    SetNewOrder.Size = New Size(Height, Width)
                    MenuIconRefresh()
                Else
                    MessageBox.Show("This option is not available with the actual user rights", "advice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Case "SetNewCustomerOrder"
                If ActualUserRights > 0 Then
                    SetNewCustomerOrder.TopLevel = False
                    SetNewCustomerOrder.MdiParent = Me
                    SetNewCustomerOrder.BringToFront()
                    bDBChanges = True
                    SetNewCustomerOrder.Activate()
                    SetNewCustomerOrder.Show()
                    SetNewCustomerOrder.Location = New Point(X, Y)
                    SetNewCustomerOrder.Size = New Size(Height, Width)
                    MenuIconRefresh()
                Else
                    MessageBox.Show("This option is not available with the actual user rights", "advice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Case "SetNewProdOrder"
                If ActualUserRights > 0 Then
                    SetNewProdOrder.TopLevel = False
                    SetNewProdOrder.MdiParent = Me
                    SetNewProdOrder.BringToFront()
                    bDBChanges = True
                    SetNewProdOrder.Activate()
                    SetNewProdOrder.Show()
                    SetNewProdOrder.Location = New Point(X, Y)
                    SetNewProdOrder.Size = New Size(Height, Width)
                    MenuIconRefresh()
                Else
                    MessageBox.Show("This option is not available with the actual user rights", "advice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Case "ShowResources"
                ShowResources.TopLevel = False
                ShowResources.MdiParent = Me
                ShowResources.BringToFront()
                ShowResources.Show()
                ShowResources.Location = New Point(X, Y)
                ShowResources.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowOperations"
                ShowOperations.TopLevel = False
                ShowOperations.MdiParent = Me
                ShowOperations.BringToFront()
                ShowOperations.Show()
                ShowOperations.Location = New Point(X, Y)
                ShowOperations.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowWorkplans"
                ShowWorkplans.TopLevel = False
                ShowWorkplans.MdiParent = Me
                ShowWorkplans.BringToFront()
                ShowWorkplans.Show()
                ShowWorkplans.Location = New Point(X, Y)
                ShowWorkplans.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowParts"
                ShowParts.TopLevel = False
                ShowParts.MdiParent = Me
                ShowParts.BringToFront()
                bDBChanges = True
                ShowParts.Activate()
                ShowParts.Show()
                ShowParts.Location = New Point(X, Y)
                ShowParts.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ConfigUtilities"
                ConfigUtilities.TopLevel = False
                ConfigUtilities.MdiParent = Me
                ConfigUtilities.BringToFront()
                ConfigUtilities.Show()
                ConfigUtilities.Location = New Point(X, Y)
                ConfigUtilities.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowUtilities"
                ShowUtilities.TopLevel = False
                ShowUtilities.MdiParent = Me
                ShowUtilities.BringToFront()
                ShowUtilities.Show()
                ShowUtilities.Location = New Point(X, Y)
                ShowUtilities.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowResourcesStates"
                ShowResourcesStates.TopLevel = False
                ShowResourcesStates.MdiParent = Me
                ShowResourcesStates.BringToFront()
                ShowResourcesStates.Show()
                ShowResourcesStates.Location = New Point(X, Y)
                ShowResourcesStates.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "EfficiencyReport"
                EfficiencyReport.TopLevel = False
                EfficiencyReport.MdiParent = Me
                EfficiencyReport.BringToFront()
                EfficiencyReport.Show()
                EfficiencyReport.Location = New Point(X, Y)
                EfficiencyReport.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "Groups"
                ShowPNoGroups.TopLevel = False
                ShowPNoGroups.MdiParent = Me
                ShowPNoGroups.BringToFront()
                ShowPNoGroups.Show()
                ShowPNoGroups.Location = New Point(X, Y)
                ShowPNoGroups.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowFinishedOrders"
                ShowFinishedOrders.TopLevel = False
                ShowFinishedOrders.MdiParent = Me
                ShowFinishedOrders.BringToFront()
                ShowFinishedOrders.Show()
                ShowFinishedOrders.Location = New Point(X, Y)
                ShowFinishedOrders.Size = New Size(Height, Width)
                MenuIconRefresh()
            Case "ShowCustomer"
                ShowCustomer.TopLevel = False
                ShowCustomer.MdiParent = Me
                ShowCustomer.BringToFront()
                ShowCustomer.Show()
                ShowCustomer.Location = New Point(X, Y)
                ShowCustomer.Size = New Size(Height, Width)
                MenuIconRefresh()
                ' Only the ShowCustomer case clears the tree selection and resumes the menu
                ' layout.
                tvMainMenu.SelectedNode = Nothing
                Me.MenuStrip1.ResumeLayout()
        End Select
    End Sub

    Private Sub ConnectionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConnectionsToolStripMenuItem.Click
        ShowTcpConnections.Show()
        ShowTcpConnections.Focus()
    End Sub

    Private Sub GenericOrdersActiveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenericOrdersActiveToolStripMenuItem.Click
        actGenericOrders()
    End Sub
    ''' <summary>
    ''' Writes Active for every tblAutomaticOrder row from the current menu check. It then
    ''' reinitialises the fifo's database side and the order tables after the update.
    ''' </summary>
    Private Sub actGenericOrders()
        If Not GenericOrdersActiveToolStripMenuItem.Checked Then
            Dim dbcmd As New DbCommand
            dbcmd.Open()
            dbcmd.SqlCommand("UPDATE tblAutomaticOrder SET Active=FALSE")
            dbcmd.Close()
        Else
            Dim dbcmd As New DbCommand
            dbcmd.Open()
            dbcmd.SqlCommand("UPDATE tblAutomaticOrder SET Active=TRUE")
            dbcmd.Close()
        End If
        TcpMessageHandling.InitFifoDB()
        func.InitTablesForOrders()
    End Sub

    Private Sub SetGenericOrdersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetGenericOrdersToolStripMenuItem.Click
        GenericOrders.TopLevel = False
        GenericOrders.MdiParent = Me
        GenericOrders.BringToFront()
        bDBChanges = True
        GenericOrders.Activate()
        GenericOrders.Show()
        MenuIconRefresh()
    End Sub

    ''' <summary>
    ''' InitOrderManagement runs before Disposition on a new OrderManagement instance for each
    ''' click.
    ''' </summary>
    Private Sub DispositionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DispositionToolStripMenuItem.Click
        Dim orMng As New OrderManagement
        orMng.InitOrderManagement()
        orMng.Disposition()
    End Sub

    ''' <summary>
    ''' Opens the message log the same way MLevel_Click does.
    ''' </summary>
    Private Sub mCount_Click(sender As Object, e As EventArgs) Handles mCount.Click
        MessageLog.TopLevel = False
        MessageLog.MdiParent = Me
        MessageLog.BringToFront()
        bDBChanges = True
        MessageLog.Activate()
        MessageLog.Show()
        MenuIconRefresh()
    End Sub

    Private Sub MLevel_Click(sender As Object, e As EventArgs) Handles MLevel.Click
        MessageLog.TopLevel = False
        MessageLog.MdiParent = Me
        MessageLog.BringToFront()
        bDBChanges = True
        MessageLog.Activate()
        MessageLog.Show()
        MenuIconRefresh()
    End Sub

    ''' <summary>
    ''' Closes every child and empties dtWindowsPos, but does not touch saved layout files.
    ''' </summary>
    Private Sub DefaultLayoutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DefaultLayoutToolStripMenuItem.Click
        closeMdiForms()
        dtWindowsPos.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Swaps the layout for the selected view file. Any failure is ignored, such as a missing file
    ''' or SelectedItem being Nothing, in which case the ToString call throws.
    ''' </summary>
    Private Sub lbView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbView.SelectedIndexChanged
        Dim dsWindows As New DataSet
        Dim dtTblWindow As New DataTable
        Try
            dsWindows.ReadXml(Application.StartupPath & "\InitData\View\" & lbView.SelectedItem.ToString & ".xml")
            dtTblWindow = dsWindows.Tables(0)
            For Each win As Form In Me.MdiChildren
                win.Close()
            Next
            For Each dtRow As DataRow In dtTblWindow.Rows
                ShowFormByName(CStr(dtRow.Item("Name")), CInt(dtRow.Item("Height")), CInt(dtRow.Item("Width")), CInt(dtRow.Item("X")), CInt(dtRow.Item("Y")))
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tvMainMenu_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvMainMenu.AfterSelect
        ' Clears the selection after every select, so no node stays highlighted.
        tvMainMenu.SelectedNode = Nothing
    End Sub

    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem.Click
        MES4Info.Show()
        MES4Info.Focus()
    End Sub

    Private Sub ManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManualToolStripMenuItem.Click
        ' The manual is expected in the Configuration folder next to the executable and is opened
        ' in a Web form.
        Dim filepath As String = (System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\Configuration\E_MES4.pdf")
        Dim manualViewer As New Web(filepath)
        manualViewer.Show()

    End Sub

End Class
