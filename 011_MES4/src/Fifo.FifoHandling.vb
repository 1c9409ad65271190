' Runs the worker loop that empties Main.qMessages. It looks up each PLC telegram in dtSQLQuery by
' its class and message number, and fills that entry's SQL with header and data fields. The result
' rows are packed into SendBack as a reply telegram. The sender's PlcType in dtResource decides
' whether the telegram goes through SiemensToPC/PCToSiemens and how strings are laid out.
' SpecialOrder and AutomaticOrder run on every answered message, and a SpecialOrder result
' replaces the answer data. Replies leave through the SendData event, and db stays open for the
' whole loop.
#Region "Imports"

Imports System.Net.Sockets
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Threading

#End Region

Partial Public Class Fifo

    ''' <summary>
    ''' Nothing inside the loop clears bRunFiFo, so the loop ends only when other code sets it
    ''' False. bFiFoHandling stays True until db has been closed after the loop.
    ''' </summary>
    Private Sub FifoHandling()
        Dim dt As DataTable
        db.Open()
        bRunFiFo = True
        Do While bRunFiFo = True
            bFiFoHandling = True
            Dim received As Main.TcpIpStream
            dt = Nothing
            'empfangne Daten Schreiben
            If Main.qMessages.Count > 0 Then
                ' SendBack is reused for every message. It is sized to 1400 bytes: the fixed
                ' header sits in bytes 0 to 13, dtHeaderSend fields are written from byte 0
                ' upward, and answer data starts at byte 128.
                ReDim Preserve SendBack(1399)
                Array.Clear(SendBack, 0, 1399)
                ' iType stays 1 when the sender's IP is not in dtResource or its PlcType is
                ' neither 1 nor 2.
                Dim iType As Integer = 1 'PC Type
                Dim res As Main.TcpIpStream
                ' The head is read without removing it, so a message with no Address can be
                ' dropped in the Else branch further down.
                SyncLock Main.qMessages
                    res = Main.qMessages(0)
                End SyncLock
                If res.Address <> Nothing Then
                    Dim sLog As String = ""
                    SyncLock Main.qMessages 'sperrt die Ressource Queue
                        received = Main.qMessages.Dequeue()
                    End SyncLock
                    If received.Address = Nothing Then
                        MsgBox("Error in fifo by deque data")
                    End If
                    ' A simple telegram is turned into the full form first, so everything below
                    ' can read Header and Data at fixed offsets.
                    If received.bSimple = True Then
                        With received
                            received = ConvertSimpleToFull(received)
                        End With
                    End If
                    ' Only the host part before the first colon is compared with the IP column of
                    ' dtResource.
                    Dim sName() As String = received.Address.Split(":")
                    Dim rowsResource As DataRow() = dtResource.Select("IP ='" & sName(0) & "'")
                    If rowsResource.Length > 0 Then
                        ' Siemens data is converted before any field is read, and the reply is
                        ' converted back just before it is sent.
                        If rowsResource(0)("PlcType") = 2 Then
                            '  Nur bei SiemensAnpassung die Daten vor dem Bearbeiten anpassen
                            received = SiemensToPC(received)
                            iType = 2
                        ElseIf rowsResource(0)("PlcType") = 1 Then
                            iType = 1
                        End If
                    End If

                    ' Header fields are 16-bit values at fixed offsets: reply-to at 4, class at 6,
                    ' message number at 8, action at 10, data length at 12 and answer row count at
                    ' 46.
                    Dim iClass As Integer = BitConverter.ToInt16(received.Header, 6)
                    Dim iMNo As Integer = BitConverter.ToInt16(received.Header, 8)
                    Dim iAction As Integer = BitConverter.ToInt16(received.Header, 10)
                    Dim iReplyTo As Integer = BitConverter.ToInt16(received.Header, 4) 'Wichtig fuer PLC
                    ' Paraemter List f Querystatement
                    Dim iDataLenSend As Integer = BitConverter.ToInt16(received.Header, 12)
                    ' This is the number of result rows to pack into the answer; 0 is treated as 1
                    ' when packing.
                    Dim anzRNQParameter As Integer = BitConverter.ToInt16(received.Header, 46)

                    ' With no matching row, bAnswer becomes False and the sender gets a
                    ' header-only warning reply.
                    Dim rowsStmt As DataRow() = dtSQLQuery.Select("MClass = " & iClass & " AND MNo = " & iMNo)
                    Dim dateNow As String = Now
                    Dim sstmt As String
                    Dim queryPList As Integer = 0
                    Dim answerPList As Integer = 0

                    ' Any exception raised from here to the end of the reply building leads to the
                    ' Catch branch, which sends an error reply with action 1.
                    Try
                        Dim bAnswer As Boolean = True
                        If rowsStmt.Length > 0 Then
                            queryPList = CInt(rowsStmt(0)("QueryParameterList"))
                            answerPList = CInt(rowsStmt(0)("AnswerParameterList"))
                            ' With an empty SqlString no statement runs, dt stays Nothing, and the
                            ' reply carries only the header plus any SpecialOrder data.
                            If rowsStmt(0)("SqlString").ToString() <> "" Then
                                sstmt = CStr(rowsStmt(0)("SqlString"))
                                ' The text is executed only if, ignoring case, it contains one of
                                ' these four keywords.
                                If (sstmt.ToLower().Contains("select") = True) Or (sstmt.ToLower().Contains("delete") = True) Or (sstmt.ToLower().Contains("insert") = True) Or (sstmt.ToLower().Contains("update") = True) Then

                                    Dim res2 As String = "0"
                                    Dim StringValues As New Dictionary(Of String, Object)
                                    ' Each dtHeaderGet row names a placeholder. Every occurrence
                                    ' of that placeholder in the SQL text is replaced by the
                                    ' decimal header value read at the row's CoDeSysV3_Address:
                                    ' Type 1 as 16 bits, Type 2 as 32 bits.
                                    For Each row As DataRow In dtHeaderGet.Rows
                                        Select Case row("Type")
                                            Case 1
                                                Dim i = CInt(row("CoDeSysV3_Address"))
                                                Dim data16 As Short = BitConverter.ToInt16(received.Header, CInt(row("CoDeSysV3_Address")))
                                                res2 = data16.ToString()
                                            Case 2
                                                Dim i = CInt(row("CoDeSysV3_Address"))
                                                Dim data32 As Integer = BitConverter.ToInt32(received.Header, CInt(row("CoDeSysV3_Address")))
                                                res2 = data32.ToString()
                                        End Select
                                        Try
                                            sstmt = sstmt.Replace(row("ParameterName"), res2)
                                            sLog = sLog & " | " & row("ParameterName") & ": " & res2
                                        Catch ex As Exception
                                            MsgBox(ex.Message())
                                        End Try
                                    Next

                                    ' A query parameter list reads its values from the data part
                                    ' of the telegram, not from the header.
                                    If queryPList > 0 Then

                                        Dim parameterListRows As DataRow() = dtSQLParameter.Select("ParameterListId =" & queryPList)

                                        res2 = "0"
                                        For i As Integer = 0 To parameterListRows.Count - 1
                                            Select Case parameterListRows(i)("Type")
                                                Case 1 'Boolean 2 Byte
                                                    Dim data16 As Short = BitConverter.ToInt16(received.Data, CInt(parameterListRows(i)("CoDeSysV3_Address")))
                                                    res2 = data16.ToString()
                                                Case 2 'Byte 4 Byte
                                                    Dim data32 As Integer = BitConverter.ToInt32(received.Data, CInt(parameterListRows(i)("CoDeSysV3_Address")))
                                                    res2 = data32.ToString()
                                                Case 3
                                                    ' For iType 1, up to StringLength bytes are copied
                                                    ' from the address, and the text is cut at the first
                                                    ' zero byte. For example, with StringLength 4 and
                                                    ' bytes A, B, 0 the array {A,B,0,0,0} is cut to
                                                    ' {A,B} and becomes "AB" after Trim.
                                                    If iType = 1 Then
                                                        Dim data8Array(CInt(parameterListRows(i)("StringLength"))) As Byte ' max laenge des strings
                                                        For sLength As Integer = 0 To CInt(parameterListRows(i)("StringLength")) - 1
                                                            If (received.Data(CInt(parameterListRows(i)("CoDeSysV3_Address") + sLength)) <> 0) Then
                                                                data8Array(sLength) = received.Data(CInt(parameterListRows(i)("CoDeSysV3_Address") + sLength))
                                                            End If
                                                        Next
                                                        For x As Integer = 0 To data8Array.Length - 1
                                                            If data8Array(x) = 0 Then
                                                                ReDim Preserve data8Array(x - 1)
                                                                Exit For
                                                            End If
                                                        Next
                                                        res2 = System.Text.Encoding.UTF8.GetString(data8Array)
                                                        res2 = Trim(res2)
                                                    ElseIf iType = 2 Then
                                                        ' For iType 2 the copy starts two bytes after the
                                                        ' address, past the two length bytes of the Siemens
                                                        ' string. It is not cut at zero bytes, so unused
                                                        ' positions decode as NUL characters.
                                                        Dim data8Array(CInt(parameterListRows(i)("StringLength"))) As Byte ' max laenge des strings
                                                        For sLength As Integer = 0 To CInt(parameterListRows(i)("StringLength")) - 1
                                                            data8Array(sLength) = received.Data(CInt(parameterListRows(i)("CoDeSysV3_Address") + sLength + 2))
                                                        Next
                                                        res2 = System.Text.Encoding.UTF8.GetString(data8Array)
                                                    End If
                                                Case Else
                                            End Select
                                            Try
                                                Dim slen As Integer = res2.Length
                                                ' A string goes to the database as a parameter, not as SQL text.
                                                If parameterListRows(i)("Type") = 3 Then StringValues(parameterListRows(i)("ParameterName")) = res2 Else sstmt = sstmt.Replace(parameterListRows(i)("ParameterName"), res2)
                                                If Main.bLogfile = True Then
                                                    sLog = sLog & " | " & parameterListRows(i)("ParameterName") & ": " & res2
                                                End If

                                            Catch ex As Exception
                                                MsgBox(ex.Message())
                                            End Try
                                        Next
                                    End If

                                    Try
                                        ' StringValues is passed with the statement, so
                                        ' db.SqlCommand gets the string parameters collected
                                        ' above.
                                        dt = db.SqlCommand(sstmt, StringValues)
                                        If Main.bLogfile = True Then File.AppendAllText("LogMessage.csv", iReplyTo & " ; " & Now & " ; " & iClass & " ; " & iMNo & " ; " & rowsStmt(0)("Short") & " ; " & sLog & "" & vbNewLine)
                                    Catch ex As Exception
                                        MsgBox("Error beim Senden der SQL Abfrage hier muss noch ein ruecksendestring an PLC definiert werden")
                                    End Try
                                    ' A failed or missing result turns into an exception here, so
                                    ' the outer Catch sends the error reply rather than an empty
                                    ' answer.
                                    If dt Is Nothing Then Throw New DataException("SQL statement of MClass " & iClass & " MNo " & iMNo & " failed")
                                    ' Any statement without "select", or any containing "insert",
                                    ' marks the database as changed. For example, an UPDATE sets
                                    ' bRefreshUI, which is passed to Main.bDBChanges after the
                                    ' reply is sent.
                                    If (sstmt.ToLower().Contains("select") = False) Or (sstmt.ToLower().Contains("insert") = True) Then
                                        bRefreshUI = True
                                    End If
                                End If
                            End If
                        Else
                            bAnswer = False
                        End If
                        If bAnswer = True Then

                            '  Check if funck is active
                            Dim sendbackMessage As String = Nothing
                            ' sendbackSpecial is cleared per message; whatever the order handlers
                            ' leave in it is appended to the reply log line.
                            sendbackSpecial = Nothing

                            ' SpecialOrder receives the query result and both parameter list ids.
                            ' If its result reports existent, its Data replaces the answer section
                            ' at byte 128, and the answer parameter list is skipped.
                            Dim DynamicOrder As AdditionalParameters = SpecialOrder(received, iClass, iMNo, iAction, dt, queryPList, answerPList)
                            AutomaticOrder(received, iClass, iMNo, iAction)
                            If Main.FifoActive = True Then
                            End If

                            Dim ix As Integer = 0
                            ' iDataLenSend counts only the bytes packed from offset 128 onward;
                            ' the 128-byte header area is added when SendBack is trimmed.
                            iDataLenSend = 0
                            If dt IsNot Nothing Then
                                Try
                                    If dt.Rows.Count > 0 Then
                                        ' Only the first result row feeds the header fields. They
                                        ' are written from byte 0, so bytes 0 to 13 are
                                        ' overwritten by the fixed header afterwards, and only
                                        ' fields placed beyond byte 13 reach the PLC.
                                        For Each headerRow As DataRow In dtHeaderSend.Rows
                                            Dim buffer1 As Byte() = Nothing
                                            Dim sData As String = Nothing
                                            Try
                                                sData = dt.Rows(0).Item(headerRow("ParameterName")).ToString
                                                Select Case headerRow("Type")
                                                    Case 1 '"Boolean;2"
                                                        buffer1 = BitConverter.GetBytes(CShort(sData))
                                                    Case 2 '"Byte;4"
                                                        buffer1 = BitConverter.GetBytes(CInt(sData))
                                                End Select
                                            Catch ex As Exception
                                                sData = CStr(0)
                                                Select Case headerRow("Type")
                                                    Case 1 '"Boolean;2"
                                                        buffer1 = BitConverter.GetBytes(CShort(0))
                                                    Case 2 '"Byte;4"
                                                        buffer1 = BitConverter.GetBytes(CInt(0))
                                                End Select

                                            End Try
                                            If Main.bLogfile = True Then
                                                sendbackMessage = sendbackMessage & " | " & headerRow("ParameterName").ToString & ": " & sData
                                            End If
                                            For i = 0 To buffer1.Length - 1
                                                SendBack((ix + i)) = buffer1(i)
                                            Next
                                            ix += buffer1.Length
                                        Next
                                    Else
                                        iDataLenSend = 0
                                    End If
                                Catch ex As Exception
                                    ' A failure while packing header fields does not stop the
                                    ' reply; it is sent with action 1.
                                    iAction = 1
                                End Try
                                ix = 128
                                If answerPList > 0 And DynamicOrder.existent = False Then

                                    If anzRNQParameter = 0 Then anzRNQParameter = 1

                                    Dim parameterListRows As DataRow() = dtSQLParameter.Select("ParameterListId =" & answerPList)

                                    ' Rows are packed one after another, each with all parameters
                                    ' of the list in list order. For example, 3 rows with one Type
                                    ' 1 and one Type 2 parameter give 3 × (2 + 4) = 18 bytes, and
                                    ' iDataLenSend becomes 18.
                                    For i As Integer = 0 To anzRNQParameter - 1
                                        For Each paraRow As DataRow In parameterListRows
                                            Dim buffer As Byte() = Nothing
                                            Dim sData As String = Nothing
                                            Try
                                                paraRow("ParameterName").ToString
                                                sData = dt.Rows(i).Item(paraRow("ParameterName")).ToString
                                                Select Case paraRow("Type")
                                                    Case 1 '"Boolean;2"
                                                        buffer = BitConverter.GetBytes(CShort(sData))
                                                        iDataLenSend = iDataLenSend + 2
                                                    Case 2 '"Byte;4"
                                                        buffer = BitConverter.GetBytes(CInt(sData))
                                                        iDataLenSend = iDataLenSend + 4
                                                    Case 3 '"String;0" => wird ellas in UTF 8
                                                        ' Siemens layout: byte 0 holds StringLength, byte 1
                                                        ' the character count of the text, then the UTF-8
                                                        ' bytes, StringLength + 2 bytes in all. For "AB"
                                                        ' with StringLength 10 that is 12 bytes starting 10,
                                                        ' 2. Text longer than the array raises an index
                                                        ' exception, and the Catch sends the empty-string
                                                        ' form instead.
                                                        If iType = 2 Then
                                                            Dim b1dat() As Byte = Nothing
                                                            Dim sString As String = sData
                                                            Dim enc As New System.Text.UTF8Encoding()
                                                            b1dat = enc.GetBytes(sString)
                                                            Dim bStringData(paraRow("StringLength") + 1) As Byte ' max laenge des strings
                                                            bStringData(0) = paraRow("StringLength")
                                                            bStringData(1) = CByte(sString.Length)
                                                            For t As Integer = 0 To b1dat.Length - 1
                                                                bStringData(t + 2) = b1dat(t)
                                                            Next
                                                            buffer = bStringData
                                                        Else
                                                            Dim b1dat() As Byte = Nothing
                                                            Dim sString As String = sData
                                                            Dim enc As New System.Text.UTF8Encoding()
                                                            b1dat = enc.GetBytes(sString)
                                                            Dim bStringData(paraRow("StringLength")) As Byte ' max laenge des strings
                                                            For t As Integer = 0 To b1dat.Length - 1
                                                                bStringData(t) = b1dat(t)
                                                            Next
                                                            buffer = bStringData
                                                        End If
                                                        iDataLenSend = iDataLenSend + buffer.Length
                                                    ' A date becomes 8 bytes: Int2BCD of year mod 100,
                                                    ' month, day, hour, minute, second and milliseconds
                                                    ' \ 10. The last byte holds milliseconds mod 10 in
                                                    ' its upper nibble and the weekday (Sunday = 1) in
                                                    ' its lower nibble. For 123 ms on a Monday, byte 6
                                                    ' is Int2BCD(12) and byte 7 is 16 × 3 + 2 = 50.
                                                    Case 4 '"Date_Time_Long"
                                                        ' An empty value is sent as eight zero bytes; a
                                                        ' non-empty one is converted to Date implicitly, and
                                                        ' a text that does not convert lands in the Catch.
                                                        If sData > "" Then
                                                            Dim datum As Date = sData
                                                            If iType = 2 Then
                                                                Try
                                                                    Dim buffer2(7) As Byte
                                                                    Dim weekday As Integer
                                                                    weekday = datum.DayOfWeek + 1
                                                                    buffer2(0) = Int2BCD(datum.Year Mod 100)
                                                                    buffer2(1) = Int2BCD(datum.Month)
                                                                    buffer2(2) = Int2BCD(datum.Day)
                                                                    buffer2(3) = Int2BCD(datum.Hour)
                                                                    buffer2(4) = Int2BCD(datum.Minute)
                                                                    buffer2(5) = Int2BCD(datum.Second)
                                                                    buffer2(6) = Int2BCD(datum.Millisecond \ 10)
                                                                    buffer2(7) = 16 * (datum.Millisecond Mod 10) + weekday
                                                                    buffer = buffer2
                                                                    iDataLenSend = iDataLenSend + 8
                                                                Catch ex As Exception
                                                                End Try
                                                            ElseIf iType = 1 Then
                                                                Dim buffer2(7) As Byte
                                                                Dim weekday As Integer
                                                                weekday = datum.DayOfWeek + 1
                                                                buffer2(0) = Int2BCD(datum.Year Mod 100)
                                                                buffer2(1) = Int2BCD(datum.Month)
                                                                buffer2(2) = Int2BCD(datum.Day)
                                                                buffer2(3) = Int2BCD(datum.Hour)
                                                                buffer2(4) = Int2BCD(datum.Minute)
                                                                buffer2(5) = Int2BCD(datum.Second)
                                                                buffer2(6) = Int2BCD(datum.Millisecond \ 10)
                                                                buffer2(7) = 16 * (datum.Millisecond Mod 10) + weekday
                                                                buffer = buffer2
                                                                iDataLenSend = iDataLenSend + 8
                                                            End If

                                                        Else
                                                            Dim buffer2(7) As Byte
                                                            buffer2(0) = 0
                                                            buffer2(1) = 0
                                                            buffer2(2) = 0
                                                            buffer2(3) = 0
                                                            buffer2(4) = 0
                                                            buffer2(5) = 0
                                                            buffer2(6) = 0
                                                            buffer2(7) = 0
                                                            buffer = buffer2
                                                            iDataLenSend = iDataLenSend + 8
                                                        End If
                                                    Case Else
                                                        Exit Select
                                                End Select
                                            Catch ex As Exception
                                                sData = CStr(0)
                                                Select Case paraRow("Type")
                                                    Case 1 '"Boolean;2"
                                                        buffer = BitConverter.GetBytes(CShort(0))
                                                        iDataLenSend = iDataLenSend + 2
                                                    Case 2 '"Byte;4"
                                                        buffer = BitConverter.GetBytes(CInt(0))
                                                        iDataLenSend = iDataLenSend + 4
                                                    Case 3 '"String;0" => wird ellas in UTF 8
                                                        If iType = 2 Then
                                                            Dim b1dat() As Byte = Nothing
                                                            Dim sString As String = ""
                                                            Dim enc As New System.Text.UTF8Encoding()
                                                            b1dat = enc.GetBytes(sString)
                                                            Dim bStringData(paraRow("StringLength") + 1) As Byte ' max laenge des strings
                                                            bStringData(0) = paraRow("StringLength")
                                                            bStringData(1) = CByte(sString.Length)
                                                            For t As Integer = 0 To b1dat.Length - 1
                                                                bStringData(t + 2) = b1dat(t)
                                                            Next
                                                            buffer = bStringData
                                                        Else
                                                            Dim b1dat() As Byte = Nothing
                                                            Dim sString As String = ""
                                                            Dim enc As New System.Text.UTF8Encoding()
                                                            b1dat = enc.GetBytes(sString)
                                                            Dim bStringData(paraRow("StringLength")) As Byte ' max laenge des strings
                                                            For t As Integer = 0 To b1dat.Length - 1
                                                                bStringData(t) = b1dat(t)
                                                            Next
                                                            buffer = bStringData
                                                        End If
                                                        iDataLenSend = iDataLenSend + buffer.Length
                                                    Case 4
                                                        Dim buffer2(7) As Byte
                                                        buffer2(0) = 0
                                                        buffer2(1) = 0
                                                        buffer2(2) = 0
                                                        buffer2(3) = 0
                                                        buffer2(4) = 0
                                                        buffer2(5) = 0
                                                        buffer2(6) = 0
                                                        buffer2(7) = 0
                                                        buffer = buffer2
                                                        iDataLenSend = iDataLenSend + 8
                                                    Case Else
                                                        Exit Select
                                                End Select
                                            End Try

                                            If Main.bLogfile = True Then
                                                sendbackMessage = sendbackMessage & " | " & paraRow("ParameterName").ToString & ": " & sData
                                            End If
                                            ' The bytes of this field go to SendBack at ix, and ix
                                            ' moves on by their length so the next field follows
                                            ' directly.
                                            For j = 0 To buffer.Length - 1
                                                SendBack((ix + j)) = buffer(j)
                                            Next

                                            ix += buffer.Length
                                        Next
                                    Next

                                End If

                            ElseIf SendBack IsNot Nothing And Main.bLogfile = True Then
                                Dim ss As String = ""
                                For Each headerRow As DataRow In dtHeaderGet.Rows
                                    Select Case headerRow("Type")
                                        Case 1
                                            Dim i = CInt(headerRow("CoDeSysV3_Address"))
                                            Dim data16 As Short = BitConverter.ToInt16(SendBack, CInt(headerRow("CoDeSysV3_Address")))
                                            ss = data16.ToString()
                                        Case 2
                                            Dim i = CInt(headerRow("CoDeSysV3_Address"))
                                            Dim data32 As Integer = BitConverter.ToInt32(SendBack, CInt(headerRow("CoDeSysV3_Address")))
                                            ss = data32.ToString()
                                    End Select
                                    Try
                                        sendbackMessage = sendbackMessage & " | " & headerRow("ParameterName").ToString & ": " & ss
                                    Catch ex As Exception
                                        MsgBox(ex.Message())
                                    End Try
                                Next
                            End If
                            '  Special Sendback To Produce
                            If DynamicOrder.existent = True Then
                                For j = 0 To DynamicOrder.Data.Length - 1
                                    SendBack(128 + j) = DynamicOrder.Data(j)
                                Next
                                iDataLenSend = DynamicOrder.Data.Length
                            End If

                            ' Every reply, including the warning and error forms below, starts
                            ' with four bytes of 51.
                            SendBack(0) = 51
                            SendBack(1) = 51
                            SendBack(2) = 51
                            SendBack(3) = 51

                            ' The reply echoes the low two bytes of reply-to, class, message
                            ' number and action, so the PLC can match it to its request; action is
                            ' 1 after a header packing failure.
                            SendBack(4) = BitConverter.GetBytes(iReplyTo)(0)
                            SendBack(5) = BitConverter.GetBytes(iReplyTo)(1)
                            SendBack(6) = BitConverter.GetBytes(iClass)(0)
                            SendBack(7) = BitConverter.GetBytes(iClass)(1)
                            SendBack(8) = BitConverter.GetBytes(iMNo)(0)
                            SendBack(9) = BitConverter.GetBytes(iMNo)(1)
                            SendBack(10) = BitConverter.GetBytes(iAction)(0)
                            SendBack(11) = BitConverter.GetBytes(iAction)(1)

                            SendBack(12) = BitConverter.GetBytes(iDataLenSend)(0)
                            SendBack(13) = BitConverter.GetBytes(iDataLenSend)(1)
                            ' rowsStmt(0) exists here, because bAnswer stays True only when a
                            ' dtSQLQuery row matched.
                            If Main.bLogfile = True Then File.AppendAllText("LogMessage.csv", iReplyTo & " ; " & Now & " ; " & iClass & " ; " & iMNo & " ; " & rowsStmt(0)("Short") & " ; " & sendbackMessage & " ; " & sendbackSpecial & "" & vbNewLine)
                        Else
                            ' For an unknown class and message number, SendBack is replaced by a
                            ' 128-byte header-only reply with action 1 and length 0. A level 2
                            ' message is logged through clMessage.
                            iDataLenSend = 0

                            iAction = 1


                            Dim buffer2(127) As Byte
                            buffer2(0) = 51
                            buffer2(1) = 51
                            buffer2(2) = 51
                            buffer2(3) = 51

                            buffer2(4) = BitConverter.GetBytes(iReplyTo)(0)
                            buffer2(5) = BitConverter.GetBytes(iReplyTo)(1)
                            buffer2(6) = BitConverter.GetBytes(iClass)(0)
                            buffer2(7) = BitConverter.GetBytes(iClass)(1)
                            buffer2(8) = BitConverter.GetBytes(iMNo)(0)
                            buffer2(9) = BitConverter.GetBytes(iMNo)(1)
                            buffer2(10) = BitConverter.GetBytes(iAction)(0)
                            buffer2(11) = BitConverter.GetBytes(iAction)(1)

                            buffer2(12) = BitConverter.GetBytes(iDataLenSend)(0)
                            buffer2(13) = BitConverter.GetBytes(iDataLenSend)(1)
                            SendBack = buffer2
                            '  alarm einfuegen
                            Dim oMessage As New clMessage
                            oMessage.WriteMessage(iReplyTo, "Warning on message! MClass: " & iClass & " or MNo: " & iMNo & " not found", 2)
                        End If

                    Catch ex As Exception

                        ' Same header-only reply as for an unknown message, but the clMessage
                        ' entry is written with level 1.
                        iDataLenSend = 0

                        iAction = 1


                        Dim buffer2(127) As Byte
                        buffer2(0) = 51
                        buffer2(1) = 51
                        buffer2(2) = 51
                        buffer2(3) = 51

                        buffer2(4) = BitConverter.GetBytes(iReplyTo)(0)
                        buffer2(5) = BitConverter.GetBytes(iReplyTo)(1)
                        buffer2(6) = BitConverter.GetBytes(iClass)(0)
                        buffer2(7) = BitConverter.GetBytes(iClass)(1)
                        buffer2(8) = BitConverter.GetBytes(iMNo)(0)
                        buffer2(9) = BitConverter.GetBytes(iMNo)(1)
                        buffer2(10) = BitConverter.GetBytes(iAction)(0)
                        buffer2(11) = BitConverter.GetBytes(iAction)(1)

                        buffer2(12) = BitConverter.GetBytes(iDataLenSend)(0)
                        buffer2(13) = BitConverter.GetBytes(iDataLenSend)(1)
                        SendBack = buffer2

                        '  alarm einfuegen
                        Dim oMessage As New clMessage
                        oMessage.WriteMessage(iReplyTo, "Error on message MClass: " & iClass & " MNo: " & iMNo, 1)

                    End Try

                    Dim args1 As EventArgs = New EventArgs()
                    ' SendBack is cut to the header area plus the packed data, for example 128 +
                    ' 18 = 146 bytes, or 128 for the error replies.
                    ReDim Preserve SendBack(128 + iDataLenSend - 1)
                    If iType = 2 Then
                        SendBack = PCToSiemens(SendBack)
                    End If
                    ' The first three characters of a simple telegram, read as a number, choose
                    ' the simple reply form; other values send the full form.
                    If received.bSimple = True Then
                        If CDbl(received.strData.Substring(0, 3)) = 444 Then
                            SendBack = ConvertFullToSimple(SendBack)
                        ElseIf CDbl(received.strData.Substring(0, 3)) = 445 Then
                            SendBack = ConvertFullToSimpleRobot(SendBack)
                        End If
                    End If
                    ' The reply goes out with the sender's original address, so the event handler
                    ' can route it back.
                    RaiseEvent SendData(Me, args1, SendBack, received.Address)
                    ' bRefreshUI is cleared in both branches, so each message reports database
                    ' changes only once through Main.bDBChanges.
                    If bRefreshUI = True Then
                        Main.bDBChanges = True
                        bRefreshUI = False
                    Else
                        bRefreshUI = False
                    End If
                Else
                    ' A head entry without Address is dequeued and discarded, and no reply is
                    ' sent.
                    SyncLock Main.qMessages
                        Main.qMessages.Dequeue()
                    End SyncLock
                    MsgBox("Error in Fifo")
                End If

            End If

            ' A 1 ms sleep per pass keeps the polling loop from spinning at full CPU while the
            ' queue is empty.
            Thread.Sleep(1)
        Loop
        ' db is closed only after the loop ends, and bFiFoHandling turns False after that, so it
        ' shows when the worker is done.
        db.Close()
        bFiFoHandling = False
    End Sub
End Class
