' Runs a TCP server that accepts a fixed number of machine connections, receives four-byte state
' packets from each, and turns changes into database rows and status images. StartTcpServer starts
' two threads: StartServer fills free client slots and gives each one a RecieveStream thread, and
' StateFifo consumes the queue that those threads fill. The receive threads and the FIFO share
' qStates, the slot arrays Client, stream and arrVerbindungenTcp, and the rows of
' Main.dtMachineStates. CloseTcpServer closes the connections, stops the FIFO, then stops the
' listener and waits for the accept thread to finish.
Imports System.Net.Sockets
Imports System.Math
Imports System.Net
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.BitConverter
Public Class TcpIpServerStates

    Private Listener As TcpListener
    Private NetSream As NetworkStream
    Private MainThread As Thread
    ''' <summary>
    ''' Client, stream, arrVerbindungenTcp and t are parallel arrays indexed by slot number. A
    ''' Nothing entry in Client marks a free slot that StartServer fills with the next accepted
    ''' connection.
    ''' </summary>
    Public Shared Client() As TcpClient
    Private Shared stream() As NetworkStream

    Dim Server As TcpListener
    Dim t() As Thread
    ''' <summary>
    ''' Packed into one object so that both values can be handed to StartServer through
    ''' Thread.Start.
    ''' </summary>
    Private Structure ServerData
        Dim Port As Integer
        Dim Clients As Byte
    End Structure

    ''' <summary>
    ''' Data holds one four-byte packet. Bytes 0 and 1 are the resource ID, byte 2 selects their
    ''' byte order and byte 3 carries the state bits.
    ''' </summary>
    Structure StateData
        Dim Data() As Byte
        Dim ActualTimeStamp As DateTime
    End Structure

    Enum TcpIpPackage As Short
        Station = 0
        State = 1
    End Enum


    ''' <summary>
    ''' Every RecieveStream thread fills this queue and StateFifo drains it. All access goes through
    ''' SyncLock on the queue itself.
    ''' </summary>
    Dim qStates As New Queue(Of StateData)
    ''' <summary>
    ''' Set around each enqueue. A producer that finds it set waits in 1 ms steps before taking its
    ''' turn.
    ''' </summary>
    Dim bBusy As Boolean
    Dim FifoThread As Thread
    ''' <summary>
    ''' Cleared by CloseTcpServer to end the StateFifo loop.
    ''' </summary>
    Dim bRunFiFo As Boolean
    Public Shared dtPartielReport As DataTable
    ''' <summary>
    ''' Stays True while StateFifo runs its loop. It turns False only after the loop ends and the
    ''' database is closed, so CloseTcpServer can wait on it.
    ''' </summary>
    Dim bFiFoHandling As Boolean
    Dim Ausgabe As String
    ''' <summary>
    ''' True while StartServer's accept loop runs. CloseTcpServer waits for it to turn False after
    ''' stopping the listener.
    ''' </summary>
    Dim TcpServergestartet As Boolean

    ''' <summary>
    ''' The status rows compare these images by reference, so each one is loaded once and the same
    ''' instance is reused everywhere.
    ''' </summary>
    Dim imgRed As Image
    Dim imgGreen As Image
    Dim imgYellow As Image
    Dim imgGray As Image

    Public Shared arrVerbindungenTcp() As String


    'Define the delegate.
    Public Delegate Sub DataReceivedEventHandler(ByVal sender As Object, ByVal e As EventArgs, Data As Main.TcpIpStream)

    'Define the event.
    Public Event DataReceived As DataReceivedEventHandler

    ''' <summary>
    ''' Loads the status images before any thread can use them. It starts the FIFO consumer before
    ''' the accept thread, so the queue is drained from the first packet on. CByte raises an
    ''' overflow for a client count outside 0 to 255, and that happens outside the Try.
    ''' </summary>
    Public Sub StartTcpServer(ByVal Clients As Integer, ByVal Port As Integer)
        Dim ServerData As New ServerData
        ServerData.Clients = CByte(Clients)
        ServerData.Port = Port

        imgGray = Image.FromFile("Pictures/Default/grey.png")
        imgGreen = Image.FromFile("Pictures/Default/green.png")
        imgYellow = Image.FromFile("Pictures/Default/yellow.png")
        imgRed = Image.FromFile("Pictures/Default/red.png")


        Try

            FifoThread = New Threading.Thread(AddressOf StateFifo)
            FifoThread.Start()

            MainThread = New Thread(AddressOf StartServer)
            MainThread.Start(ServerData)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shutdown follows a fixed order. First, closing each client's stream and socket makes its
    ''' receive loop fail and exit. Then clearing bRunFiFo and waiting on bFiFoHandling lets
    ''' StateFifo finish its current entry and close the database. Only after that is the listener
    ''' stopped.
    ''' </summary>
    Public Sub CloseTcpServer()
        Try
            For i = 0 To arrVerbindungenTcp.Length - 1
                If Not stream(i) Is Nothing Then
                    stream(i).Close()
                End If


                If Not Client(i) Is Nothing Then
                    Client(i).Close()
                End If
            Next

            bRunFiFo = False

            Do While bFiFoHandling
                Threading.Thread.Sleep(1)
            Loop

            ' Stopping the listener makes the blocking AcceptTcpClient in StartServer throw. That
            ' ends its loop and clears TcpServergestartet.
            Server.Stop()

            Do While TcpServergestartet
                Threading.Thread.Sleep(1)
            Loop

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The arrays are sized once to the client count, so index i always refers to the same slot.
    ''' AcceptTcpClient blocks, so the loop fills free slots one at a time in order and moves on
    ''' only when a machine connects.
    ''' </summary>
    Private Sub StartServer(ServerData As ServerData)
        Try
            ReDim Client(ServerData.Clients - 1)
            ReDim stream(ServerData.Clients - 1)
            ReDim t(ServerData.Clients - 1)
            ReDim arrVerbindungenTcp(ServerData.Clients - 1)

            Dim Endpoint As New IPEndPoint(IPAddress.Any, ServerData.Port)
            Server = New TcpListener(Endpoint)
            Server.Start()

            TcpServergestartet = True

            While TcpServergestartet
                Try
                    For i = 0 To ServerData.Clients - 1
                        If Client(i) Is Nothing Then
                            Client(i) = Server.AcceptTcpClient()
                            stream(i) = (Client(i).GetStream())
                            ' The remote endpoint text has the form address:port. It is stored so
                            ' that RecieveStream and SendStream can split off the address before
                            ' the colon.
                            arrVerbindungenTcp(i) = Client(i).Client.RemoteEndPoint.ToString

                            ' Each connection gets its own thread, started with its slot index as
                            ' argument.
                            t(i) = New Threading.Thread(AddressOf RecieveStream)
                            t(i).Start(i)
                        End If
                    Next
                Catch ex As Exception
                    ' Any accept failure ends the accept loop, including the one caused by
                    ' Server.Stop.
                    Exit While
                End Try
                Threading.Thread.Sleep(10)

            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        TcpServergestartet = False

    End Sub

    ''' <summary>
    ''' Reads packets for one connection. It keeps the last packet of each resource in
    ''' dtReceivedData and queues only packets that differ from it. On disconnect it queues an
    ''' all-clear packet for each resource, greys the status row and frees the slot.
    ''' </summary>
    Private Sub RecieveStream(index As Byte)
        Dim StateData As StateData
        Dim actualtime As DateTime = Now

        Try
            ' A read that waits longer than 5000 ms throws. That exits the receive loop and treats
            ' the machine as disconnected.
            Client(index).ReceiveTimeout = 5000
            Dim IP() As String = arrVerbindungenTcp(index).Split(":")
            Dim dr() As DataRow = Nothing


            'Datatable für gelesene Daten
            '-------------------------------------------------------
            Dim dtReceivedData As New DataTable
            Dim ResourceCol As New DataColumn("Resource")
            ResourceCol.DataType = System.Type.GetType("System.Int16")
            dtReceivedData.Columns.Add(ResourceCol)
            Dim DataCol = New DataColumn("Data")
            DataCol.DataType = System.Type.GetType("System.Byte[]")
            dtReceivedData.Columns.Add(DataCol)
            Dim TimeStamp = New DataColumn("Timestamp")
            TimeStamp.DataType = System.Type.GetType("System.DateTime")
            dtReceivedData.Columns.Add(TimeStamp)

            Dim ID As Integer = index

            'Ressourcen mit dem richtigen permanteten TCP Verbindung aus der Datatable selektieren.
            '-----------------------------------------------------------------------------------------
            dr = Main.dtMachineStates.Select("IP like '" & IP(0).ToString & "'")

            If dr.Count > 0 Then
                For Each row In dr
                    Dim newrow As DataRow
                    newrow = dtReceivedData.NewRow
                    newrow.Item("Resource") = row.Item("ID")
                    ' Each resource starts with an all-zero last packet, so its first nonzero
                    ' packet always counts as a change.
                    newrow.Item("Data") = New Byte(3) {}
                    newrow.Item("Timestamp") = Now
                    dtReceivedData.Rows.Add(newrow)
                    If Not row.Item("connected") Is imgGreen Then
                        row.Item("connected") = imgGreen
                    End If
                Next
            End If


            ' Counts consecutive packets whose first two bytes are both zero. Ten in a row end the
            ' connection, and any other packet resets the count.
            Dim Errorcounter As Integer = 0

            While Client(index).Connected

                Try
                    ' The buffer is larger than needed, but only the first four bytes are read and
                    ' used.
                    Dim inData(Client(ID).ReceiveBufferSize) As Byte
                    stream(ID).Read(inData, 0, 4)

                    If (inData(0) <> 0 Or inData(1) <> 0) Then

                        Errorcounter = 0
                        actualtime = Now

                        Dim Data(3) As Byte
                        For i = 0 To 3
                            Data(i) = inData(i)
                        Next

                        StateData.Data = Data


                        StateData.ActualTimeStamp = actualtime

                        Dim Resource As Integer = 0

                        ' Byte 2 tells how to read the ID. With 1 the bytes are used as sent, and
                        ' with 2 they are swapped first. On a little-endian machine, {5, 0, 1, x}
                        ' and {0, 5, 2, x} both give resource 5. Any other value leaves Resource
                        ' at 0.
                        If Data(2) = 1 Then
                            Resource = ToInt16(Data, 0)
                        ElseIf Data(2) = 2 Then
                            Dim dataArr(1) As Byte
                            For i = 0 To 1
                                dataArr((1 - i)) = Data(i)
                            Next
                            Resource = ToInt16(dataArr, 0)
                        End If

                        ' A resource that this connection does not track yields no row, so its
                        ' packet is dropped.
                        Dim dr2 As DataRow() = dtReceivedData.Select("Resource = " & Resource)
                        Dim UpdateNeeded As Boolean = False
                        Dim State As New StateData
                        If dr2.Count > 0 Then

                            Dim _dataArray As Byte() = dr2(0)("Data")

                            ' Compares all four bytes with the last stored packet. At the first
                            ' difference it stores the new packet and timestamp and builds the
                            ' entry to queue, so repeated identical packets produce no database
                            ' rows.
                            For j = 0 To _dataArray.Count - 1

                                If _dataArray(j) <> Data(j) Then
                                    UpdateNeeded = True

                                    dr2(0)("Data") = Data
                                    dr2(0)("TimeStamp") = actualtime

                                    State.ActualTimeStamp = CDate(dr2(0)("TimeStamp"))
                                    State.Data = dr2(0)("Data")

                                    Exit For
                                End If

                            Next


                        End If

                        If UpdateNeeded Then


                            ' Both branches enqueue the same way. The else branch first waits
                            ' until the other thread clears bBusy.
                            If Not bBusy Then
                                bBusy = True
                                SyncLock qStates
                                    qStates.Enqueue(State)
                                End SyncLock
                                bBusy = False
                            Else
                                While bBusy
                                    Thread.Sleep(1)
                                End While
                                bBusy = True
                                SyncLock qStates
                                    qStates.Enqueue(State)
                                End SyncLock
                                bBusy = False
                            End If

                        End If

                    Else
                        Errorcounter += 1
                        If Errorcounter = 10 Then
                            Exit While
                        End If

                    End If

                Catch ex As Exception
                    Exit While
                End Try

                Threading.Thread.Sleep(10)
            End While
            ' After the connection ends, each tracked resource gets a synthetic packet. It holds
            ' the first two bytes BitConverter gives for the ID, byte-order flag 1 and a state
            ' byte of 0, so StateFifo records every bit as cleared. On a little-endian machine, ID
            ' 5 gives {5, 0, 1, 0}.
            For Each row In dr
                Try
                    Dim _Index As Integer = row.Item("ID")
                    Dim dataarray(3) As Byte
                    Dim dr2 As DataRow() = dtReceivedData.Select("Resource = " & _Index)

                    Dim _dataarr() As Byte = BitConverter.GetBytes(_Index)
                    dataarray(0) = _dataarr(0)
                    dataarray(1) = _dataarr(1)
                    dataarray(2) = 1
                    dataarray(3) = 0

                    Dim State As StateData
                    State.Data = dataarray
                    State.ActualTimeStamp = actualtime

                    If Not bBusy Then
                        bBusy = True
                        SyncLock qStates
                            qStates.Enqueue(State)
                        End SyncLock
                        bBusy = False
                    Else
                        While bBusy
                            Thread.Sleep(1)

                        End While
                        bBusy = True
                        SyncLock qStates
                            qStates.Enqueue(State)
                        End SyncLock
                        bBusy = False
                    End If
                Catch ex As Exception

                End Try

            Next

            Try
                If dr.Count > 0 Then

                    ' Columns 3 to 10 are the MES-mode, mode, busy, reset and error indicators
                    ' that StateFifo sets. The connection and MES columns turn red and the rest
                    ' turn grey.
                    For Each row In dr
                        row.Item("connected") = imgRed
                        row.Item(3) = imgRed

                        row.Item(4) = imgGray
                        row.Item(5) = imgGray
                        row.Item(6) = imgGray
                        row.Item(7) = imgGray
                        row.Item(8) = imgGray
                        row.Item(9) = imgGray
                        row.Item(10) = imgGray
                    Next

                End If

            Catch ex As Exception

            End Try
            ' Setting the slot back to Nothing lets StartServer accept a new connection into it.
            stream(index).Close()
            Client(index).Close()
            Client(index) = Nothing
            arrVerbindungenTcp(index) = ""
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Acts as the single consumer of qStates. For each dequeued packet it decodes the resource ID
    ''' and state bits and inserts one row into tblMachineReport. It then updates that resource's
    ''' status images in Main.dtMachineStates and its 0/1 flags in Main.dtMachineStatesRaw, writing
    ''' a message on some transitions.
    ''' </summary>
    Private Sub StateFifo()
        Try
            Dim IDCol As New DataColumn("ID")
            IDCol.DataType = GetType(Integer)
            Dim TimeStampCol As New DataColumn("TimeStamp")
            TimeStampCol.DataType = GetType(DateTime)
            TimeStampCol.ColumnName = "TimeStamp"
            Dim AutomaicModeCol As New DataColumn("AutomaicMode")
            AutomaicModeCol.DataType = GetType(Integer)
            Dim ManualModeCol As New DataColumn("ManualMode")
            ManualModeCol.DataType = GetType(Integer)
            Dim BusyCol As New DataColumn("Busy")
            BusyCol.DataType = GetType(Integer)
            Dim ResetCol As New DataColumn("Reset")
            ResetCol.DataType = GetType(Integer)
            Dim ErrorL0Col As New DataColumn("ErrorL0")
            ErrorL0Col.DataType = GetType(Integer)
            Dim ErrorL1Col As New DataColumn("ErrorL1")
            ErrorL1Col.DataType = GetType(Integer)
            Dim ErrorL2Col As New DataColumn("ErrorL2")
            ErrorL2Col.DataType = GetType(Integer)

            Dim dtMachineReport As New DataTable
            dtMachineReport.TableName = "MachineReport"


            dtMachineReport.Columns.Add(IDCol)
            dtMachineReport.Columns.Add(TimeStampCol)
            dtMachineReport.Columns.Add(AutomaicModeCol)
            dtMachineReport.Columns.Add(ManualModeCol)
            dtMachineReport.Columns.Add(BusyCol)
            dtMachineReport.Columns.Add(ResetCol)
            dtMachineReport.Columns.Add(ErrorL0Col)
            dtMachineReport.Columns.Add(ErrorL1Col)
            dtMachineReport.Columns.Add(ErrorL2Col)



            ' One database connection is opened for the whole life of the loop. It is closed once
            ' bRunFiFo is cleared.
            Dim DB As New DbCommand
            DB.Open()

            bRunFiFo = True
            While bRunFiFo
                bFiFoHandling = True
                Try

                    Dim StateData As StateData
                    ' The front entry is read under the lock. It is removed only if the queue is
                    ' non-empty and the entry has data; otherwise the loop just sleeps.
                    SyncLock qStates
                        StateData = qStates(0)
                    End SyncLock


                    If qStates.Count > 0 And StateData.Data IsNot Nothing Then
                        SyncLock qStates
                            StateData = qStates.Dequeue
                        End SyncLock

                        Dim byteState() As Byte = StateData.Data



                        Dim RessourceID As Integer
                        Dim DateTime As DateTime = StateData.ActualTimeStamp

                        ' Uses the same byte-order rule as RecieveStream. Flag 1 reads bytes 0 and
                        ' 1 as sent, and flag 2 swaps them first.
                        If byteState(2) = 1 Then
                            RessourceID = ToInt16(byteState, 0)
                        ElseIf byteState(2) = 2 Then
                            Dim dataArr(1) As Byte
                            For i = 0 To 1
                                dataArr((1 - i)) = byteState(i)
                            Next
                            RessourceID = ToInt16(dataArr, 0)
                        End If


                        Dim AutomaticModeBit As Boolean
                        Dim ManualModeBit As Boolean
                        Dim BusyBit As Boolean
                        Dim ResetBit As Boolean
                        Dim ErrorLev0 As Boolean
                        Dim ErrorLev1 As Boolean
                        Dim ErrorLev2 As Boolean
                        Dim MesModeBit As Boolean

                        ' GetBits maps bit i of byte 3 to index i, least significant first. For
                        ' example, 133 (binary 10000101) sets automatic mode, busy and MES mode.
                        Dim barr As BitArray = GetBits(byteState(3)) 'Liste die 8 Booleans enthält


                        AutomaticModeBit = barr.Item(0) 'Bit 0 in Liste
                        ManualModeBit = barr.Item(1) 'Bit 1 in Liste
                        BusyBit = barr.Item(2) 'Bit 2 in Liste
                        ResetBit = barr.Item(3) 'Bit 3 in Liste
                        ErrorLev0 = barr.Item(4)  'Bit 4 in Liste
                        ErrorLev1 = barr.Item(5) 'Bit 5 in Liste
                        ErrorLev2 = barr.Item(6) 'Bit 6 in Liste
                        MesModeBit = barr.Item(7) 'Bit 7 in Liste

                        ' Booleans concatenate as their text form. The timestamp uses DateTime's
                        ' default string for the current culture.
                        Dim Sqlstr As String = "INSERT INTO tblMachineReport " &
                            "( [ResourceID], " &
                            "[TimeStamp], " &
                            "[AutomaticMode], " &
                            "[ManualMode], " &
                            "[Busy], " &
                            "[Reset], " &
                            "[ErrorL0], " &
                            "[ErrorL1], " &
                            "[ErrorL2]) " &
                            "VALUES (" & RessourceID & ", '" & DateTime & "', " & AutomaticModeBit & ", " & ManualModeBit & ", " & BusyBit & ", " &
                            ResetBit & ", " & ErrorLev0 & ", " & ErrorLev1 & ", " & ErrorLev2 & ")"

                        DB.SqlCommand(Sqlstr)

                        Dim drRaw As DataRow() = Nothing
                        Dim dr As DataRow() = Nothing


                        ' Only the first matching row in each table is updated.
                        If dr Is Nothing Then
                            dr = Main.dtMachineStates.Select("ID =" & RessourceID)
                        End If
                        If dr.Count > 0 Then
                            If drRaw Is Nothing Then
                                drRaw = Main.dtMachineStatesRaw.Select("ID =" & RessourceID)
                            End If

                            If drRaw.Count = 0 Then
                                drRaw = Main.dtMachineStatesRaw.Select("ID =" & RessourceID)
                            End If

                            If (drRaw(0)("ID") <> RessourceID) Then
                                drRaw = Main.dtMachineStatesRaw.Select("ID =" & RessourceID)
                            End If

                            ' Images are compared by reference, so each branch fires only on a
                            ' transition. The image and raw flag change once when a bit turns on
                            ' or off, and messages are written only at that moment, not on every
                            ' packet.
                            If MesModeBit And dr(0)(3) IsNot imgGreen Then
                                dr(0)(3) = imgGreen
                                drRaw(0)("MESMode") = 1
                            ElseIf Not MesModeBit And dr(0)(3) Is imgGreen Then
                                dr(0)(3) = imgRed
                                drRaw(0)("MESMode") = 0
                                Dim message As New clMessage
                                message.WriteMessage(RessourceID, "Resource " & RessourceID & " is not in MES mode!", 2)
                            End If

                            If AutomaticModeBit And dr(0)(4) IsNot imgGreen Then
                                dr(0)(4) = imgGreen
                                drRaw(0)("AutomaticMode") = 1
                            ElseIf Not AutomaticModeBit And dr(0)(4) Is imgGreen Then
                                dr(0)(4) = imgGray
                                drRaw(0)("AutomaticMode") = 0
                            End If

                            If ManualModeBit And dr(0)(5) IsNot imgGreen Then
                                dr(0)(5) = imgGreen
                                drRaw(0)("ManualMode") = 1
                            ElseIf Not ManualModeBit And dr(0)(5) Is imgGreen Then
                                dr(0)(5) = imgGray
                                drRaw(0)("ManualMode") = 0
                            End If

                            ' Busy and reset are shown in yellow, while the two mode bits are
                            ' shown in green.
                            If BusyBit And dr(0)(6) IsNot imgYellow Then
                                dr(0)(6) = imgYellow
                                drRaw(0)("Busy") = 1

                            ElseIf Not BusyBit And dr(0)(6) Is imgYellow Then
                                dr(0)(6) = imgGray
                                drRaw(0)("Busy") = 0
                            End If

                            If ResetBit And dr(0)(7) IsNot imgYellow Then
                                dr(0)(7) = imgYellow
                                drRaw(0)("Reset") = 1
                            ElseIf Not ResetBit And dr(0)(7) Is imgYellow Then
                                dr(0)(7) = imgGray
                                drRaw(0)("Reset") = 0
                            End If

                            ' Error levels 0 and 1 turn their indicator red and write a message
                            ' with the matching level.
                            If ErrorLev0 And dr(0)(8) IsNot imgRed Then
                                dr(0)(8) = imgRed
                                drRaw(0)("ErrorL0") = 1
                                Dim message As New clMessage
                                message.WriteMessage(RessourceID, "Error Level 0", 0)
                            ElseIf Not ErrorLev0 And dr(0)(8) Is imgRed Then
                                drRaw(0)("ErrorL0") = 0
                                dr(0)(8) = imgGray
                            End If

                            If ErrorLev1 And dr(0)(9) IsNot imgRed Then
                                dr(0)(9) = imgRed
                                drRaw(0)("ErrorL1") = 1
                                Dim message As New clMessage
                                message.WriteMessage(RessourceID, "Error Level 1", 1)
                            ElseIf Not ErrorLev1 And dr(0)(9) Is imgRed Then
                                drRaw(0)("ErrorL1") = 0
                                dr(0)(9) = imgGray
                            End If

                            ' Error level 2 uses yellow and the level-2 message "Warning".
                            If ErrorLev2 And dr(0)(10) IsNot imgYellow Then
                                dr(0)(10) = imgYellow
                                Dim message As New clMessage
                                message.WriteMessage(RessourceID, "Warning", 2)
                                drRaw(0)("ErrorL2") = 1
                            ElseIf Not ErrorLev2 And dr(0)(10) Is imgYellow Then
                                drRaw(0)("ErrorL2") = 0
                                dr(0)(10) = imgGray
                            End If
                        End If



                    Else
                        Thread.Sleep(1)
                    End If
                Catch ex As Exception

                End Try
                Thread.Sleep(1)
            End While

            DB.Close()


            bFiFoHandling = False
        Catch ex As Exception
            MessageBox.Show("Fifo Cyclic States canceld Port 2001" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' A BitArray built from a one-byte array puts the least significant bit at index 0.
    ''' </summary>
    Public Function GetBits(ByVal arg As Byte) As BitArray
        Dim byteArr(0) As Byte
        byteArr(0) = arg
        Return New BitArray(byteArr)
    End Function
    ''' <summary>
    ''' Writes the bytes to the first slot whose address, without the port, equals Address. Nothing
    ''' is sent if no slot matches, and a write failure is swallowed.
    ''' </summary>
    Public Sub SendStream(ByVal SendArr() As Byte, ByVal Address As String)
        Try
            For i = 0 To arrVerbindungenTcp.Length - 1
                Dim _Address As String = arrVerbindungenTcp(i).Split(":")(0)
                If _Address = Address Then
                    NetSream = Client(i).GetStream
                    NetSream.Write(SendArr, 0, SendArr.Length)
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub


End Class
