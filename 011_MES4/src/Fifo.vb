' Converts telegrams between a PC byte layout and a Siemens byte layout, and starts a separate
' thread for FIFO handling. InitFifoDB must run first, because it fills dtHeaderGet, dtSQLQuery
' and dtSQLParameter, which PCToSiemens and SiemensToPC read on every call. Both converters first
' copy the fixed header field by field, reversing the bytes of two- and four-byte fields. They
' then find the message's parameter list by class and number and copy the data area record by
' record. InRange guards each byte copy, so a layout pointing outside either buffer skips those
' bytes instead of throwing.
Imports System.Threading
Imports System.IO.Ports

Partial Public Class Fifo
    ''' <summary>Create New Taskhandling</summary>
    Private newTaskHandling As New TaskHandling

    ''' <summary>Create Main Thread Fifo</summary>
    Private MainThreadFifo As Thread

    ''' <summary>Fifo is running Flag</summary>
    Private bFiFoHandling As Boolean = False

    Private SendBack(1399) As Byte
    Private tblDataType As DataTable
    Private dtSQLParameter As DataTable
    Private dtSQLQuery As DataTable
    Private dtResource As DataTable
    Private dtHeaderGet As DataTable
    Private dtHeaderSend As DataTable
    Private bRefreshUI As Boolean = False
    Private dtAutomaticOrders As DataTable
    Private bRunFiFo As Boolean = False
    Private db As DbCommand = New DbCommand
    ''' <summary>
    ''' Shared by every Fifo instance, so InitTablesForOrders in InitFifoDB acts on one common
    ''' object.
    ''' </summary>
    Public Shared fct As New Functions
    Private SendCount As Int32 = 0

    Public Event SendData As SendDataEventHandler
    Public Event RefreshUI As RefreshUIEventHandler
    Public Event CallBackEvent As CallBackEventEventHandler
    Dim sendbackSpecial As String
    Dim counter As Int32 = 0

    ''' <summary>This SubProcedure starts the Fifohandling</summary>
    Sub StartFifoHandling()
        ' Each call creates another thread and overwrites MainThreadFifo. The new thread is a
        ' foreground thread, so it keeps the process alive while FifoHandling runs.
        Try
            ' Create ThreadFifo and assign it to the FifoHandling 
            MainThreadFifo = New Thread(AddressOf FifoHandling)

            ' Set Priority
            MainThreadFifo.Priority = ThreadPriority.AboveNormal

            ' Start Thread since its necessary 
            MainThreadFifo.Start()
        Catch ex As Exception
            ' Only errors from creating or starting the thread reach this handler; exceptions
            ' thrown inside FifoHandling occur on the new thread and are not caught here.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Must run before PCToSiemens or SiemensToPC, which use these tables. Each call reloads every
    ''' table and replaces the earlier ones.
    ''' </summary>
    Sub InitFifoDB()
        Dim clsHC As New DbCommand
        Dim dt As New dsHeader
        Dim dt2 As New dsHeader

        clsHC.Open()

        tblDataType = clsHC.SqlCommand("SELECT * FROM tblDataType")

        dtSQLParameter = clsHC.SqlCommand("SELECT * FROM tblSqlQueryParameter")

        dtSQLQuery = clsHC.SqlCommand("SELECT * FROM tblSqlQuery")

        dtResource = clsHC.SqlCommand("SELECT * FROM tblResource")

        ' Only rows whose Active flag is True are kept.
        dtAutomaticOrders = clsHC.SqlCommand("SELECT tblAutomaticOrder.* FROM tblAutomaticOrder WHERE (((tblAutomaticOrder.Active)=True));")

        clsHC.Close()

        ' Two separate dsHeader instances are used so that the get and send layouts are distinct
        ' tables; reading both files into one table would merge their rows.
        dtHeaderGet = dt2.dtHeader
        dtHeaderGet.ReadXml("Configuration\HeaderGet.xml")
        dtHeaderSend = dt.dtHeader
        dtHeaderSend.ReadXml("Configuration\HeaderSend.xml")

        fct.InitTablesForOrders()
    End Sub

    ''' <summary>
    ''' True only when the buffer exists and index lies in 0 to Length - 1.
    ''' </summary>
    Private Shared Function InRange(ByVal buffer() As Byte, ByVal index As Integer) As Boolean
        Return buffer IsNot Nothing AndAlso index >= 0 AndAlso index < buffer.Length
    End Function

    Private Function PCToSiemens(ByVal PcData() As Byte) As Byte()
        ' The output has the input's length. Bytes not named by a header or parameter row stay
        ' zero.
        Dim SiemensStream(PcData.Length - 1) As Byte
        For Each dr As DataRow In dtHeaderGet.Rows
            Dim coDeSysaddress As Integer = dr("CoDeSysV3_Address")
            Dim iType As Object = dr("Type") ' Siemens Type
            ' Type 1 reverses two bytes: for address 6, output(7) = input(6) and output(6) =
            ' input(7). Type 2 reverses four bytes the same way.
            If iType = 1 Then
                For k As Integer = 0 To 1
                    If InRange(SiemensStream, coDeSysaddress + 1 - k) AndAlso InRange(PcData, coDeSysaddress + k) Then
                        SiemensStream(coDeSysaddress + 1 - k) = PcData(coDeSysaddress + k)
                    End If
                Next
            ElseIf iType = 2 Then
                For k As Integer = 0 To 3 '4 Byte 
                    If InRange(SiemensStream, coDeSysaddress + 3 - k) AndAlso InRange(PcData, coDeSysaddress + k) Then
                        SiemensStream(coDeSysaddress + 3 - k) = PcData(coDeSysaddress + k)
                    End If
                Next
            End If
        Next

        ' Length, class and number are read from the unconverted PC input at offsets 12, 6 and 8,
        ' in the machine's byte order.
        Dim iDatalength As Integer = BitConverter.ToInt16(PcData, 12)
        Dim QueryClass As Integer = BitConverter.ToInt16(PcData, 6)
        Dim QueryNo As Integer = BitConverter.ToInt16(PcData, 8)
        ' Only the first matching query row is used. With no match, only the header is converted.
        Dim drSqlParameter() As DataRow = dtSQLQuery.Select("MClass = " & QueryClass & " AND MNo = " & QueryNo)
        If drSqlParameter.Length > 0 Then
            Dim AWListe As Integer = drSqlParameter(0)("AnswerParameterList")
            If AWListe > 0 Then
                Dim qParaSQ() As DataRow = dtSQLParameter.Select("ParameterListId =" & AWListe)
                ' Each parameter byte copied advances p, so one pass over the list moves p by the
                ' record size. With an Int16 at 0 and a four-byte field at 2, p goes from 0 to 6,
                ' and the next record starts at 6.
                For p As Integer = 0 To iDatalength - 1
                    Dim qParaAddr As Integer = p
                    For Each pr As DataRow In qParaSQ
                        Dim Address As Integer = pr("Step7_Address")
                        Dim iType As Object = pr("Type")
                        If iType = 1 Then ' Int16
                            For k As Integer = 0 To 1
                                ' Data follows the 128-byte header in the same array, hence the
                                ' offset of 128 added to the Step7_Address.
                                If InRange(SiemensStream, Address + qParaAddr + 1 + 128 - k) AndAlso InRange(PcData, Address + qParaAddr + 128 + k) Then
                                    SiemensStream(Address + qParaAddr + 1 + 128 - k) = PcData(Address + qParaAddr + 128 + k)
                                End If
                                p += 1
                            Next
                        ElseIf iType = 2 Then '4 Byte
                            For k As Integer = 0 To 3
                                If InRange(SiemensStream, Address + qParaAddr + 128 + 3 - k) AndAlso InRange(PcData, Address + qParaAddr + 128 + k) Then
                                    SiemensStream(Address + qParaAddr + 128 + 3 - k) = PcData(Address + qParaAddr + 128 + k)
                                End If
                                p += 1
                            Next
                        ElseIf iType = 3 Then ' String
                            ' A string copies StringLength + 2 bytes in order, with no swap.
                            For k As Object = 0 To pr("StringLength") + 1
                                If InRange(SiemensStream, Address + qParaAddr + 128 + k) AndAlso InRange(PcData, Address + qParaAddr + 128 + k) Then
                                    SiemensStream(Address + qParaAddr + 128 + k) = PcData(Address + qParaAddr + 128 + k)
                                End If
                                p += 1
                            Next
                        ElseIf iType = 4 Then ' Int8
                            ' Eight bytes are copied in order, with no swap.
                            For k As Integer = 0 To 7
                                If InRange(SiemensStream, Address + qParaAddr + 128 + k) AndAlso InRange(PcData, Address + qParaAddr + 128 + k) Then
                                    SiemensStream(Address + qParaAddr + 128 + k) = PcData(Address + qParaAddr + 128 + k)
                                End If
                                p += 1
                            Next
                        End If
                    Next
                    ' Takes back one step so that Next's own increment lands exactly on the next
                    ' record. With an empty parameter list, p is unchanged and advances by one.
                    If p > qParaAddr Then p -= 1
                Next
            End If
        End If
        Return SiemensStream
    End Function

    ''' <summary>
    ''' Returns a new stream with a 128-byte header, the source Address and a data array sized from
    ''' the converted header length.
    ''' </summary>
    Private Function SiemensToPC(ByVal SiemensData As Main.TcpIpStream) As Main.TcpIpStream
        Dim PcData As Main.TcpIpStream
        PcData.Header = New Byte(127) {}
        PcData.Address = SiemensData.Address
        For Each dr As DataRow In dtHeaderGet.Rows
            Dim coDeSysaddress As Integer = dr("CoDeSysV3_Address")
            Dim iType As Object = dr("Type") ' Siemens Type
            If iType = 1 Then
                For k As Integer = 0 To 1
                    If InRange(PcData.Header, coDeSysaddress + 1 - k) AndAlso InRange(SiemensData.Header, coDeSysaddress + k) Then
                        PcData.Header(coDeSysaddress + 1 - k) = SiemensData.Header(coDeSysaddress + k)
                    End If
                Next
            ElseIf iType = 2 Then
                For k As Integer = 0 To 3 '4 Byte 
                    If InRange(PcData.Header, coDeSysaddress + 3 - k) AndAlso InRange(SiemensData.Header, coDeSysaddress + k) Then
                        PcData.Header(coDeSysaddress + 3 - k) = SiemensData.Header(coDeSysaddress + k)
                    End If
                Next
            End If
        Next

        ' Read after conversion, so these fields are taken in PC order, as in PCToSiemens.
        Dim iDatalength As Integer = BitConverter.ToInt16(PcData.Header, 12)
        ' A negative length is clamped to zero, which makes the ReDim below produce an empty
        ' array.
        If iDatalength < 0 Then iDatalength = 0

        ' The output is sized by the header length, but the loop below runs over the received data
        ' length. InRange drops bytes beyond this size.
        ReDim PcData.Data(iDatalength - 1)

        Dim QueryClass As Integer = BitConverter.ToInt16(PcData.Header, 6)
        Dim QueryNo As Integer = BitConverter.ToInt16(PcData.Header, 8)
        Dim drSqlParameter() As DataRow = dtSQLQuery.Select("MClass = " & QueryClass & " AND MNo = " & QueryNo)
        If drSqlParameter.Length > 0 Then
            ' Incoming data uses QueryParameterList, while PCToSiemens uses AnswerParameterList
            ' for outgoing data.
            Dim AWListe As Integer = drSqlParameter(0)("QueryParameterList")
            If AWListe > 0 Then
                ' Records are stepped through the same way as in PCToSiemens, but over the
                ' received data length.
                For p As Integer = 0 To SiemensData.Data.Length - 1
                    Dim qParaAddr As Integer = p
                    ' Selected again for every record, and the result is the same each time.
                    Dim qPara() As DataRow = dtSQLParameter.Select("ParameterListId =" & AWListe)
                    For Each pr As DataRow In qPara
                        ' Data is its own array here, so CoDeSysV3_Address needs no header offset.
                        Dim Address As Integer = pr("CoDeSysV3_Address")
                        Dim iType As Object = pr("Type")
                        If iType = 1 Then
                            For k As Integer = 0 To 1
                                If InRange(PcData.Data, qParaAddr + Address + 1 - k) AndAlso InRange(SiemensData.Data, qParaAddr + k + Address) Then
                                    PcData.Data(qParaAddr + Address + 1 - k) = SiemensData.Data(qParaAddr + k + Address)
                                End If
                                p += 1
                            Next
                        ElseIf iType = 2 Then
                            For k As Integer = 0 To 3
                                If InRange(PcData.Data, qParaAddr + Address + 3 - k) AndAlso InRange(SiemensData.Data, qParaAddr + k + Address) Then
                                    PcData.Data(qParaAddr + Address + 3 - k) = SiemensData.Data(qParaAddr + k + Address)
                                End If
                                p += 1
                            Next
                        ElseIf iType = 3 OrElse iType = 4 Then
                            ' A string (StringLength + 2 bytes) or an Int8 (eight bytes) is copied in order with no swap.
                            For k As Integer = 0 To If(iType = 3, pr("StringLength") + 1, 7)
                                If InRange(PcData.Data, qParaAddr + Address + k) AndAlso InRange(SiemensData.Data, qParaAddr + k + Address) Then
                                    PcData.Data(qParaAddr + Address + k) = SiemensData.Data(qParaAddr + k + Address)
                                End If
                                p += 1
                            Next
                        End If
                    Next
                    ' Cancels Next's increment, as in PCToSiemens.
                    If p > qParaAddr Then p -= 1
                Next
            End If
        End If
        Return PcData
    End Function

End Class
