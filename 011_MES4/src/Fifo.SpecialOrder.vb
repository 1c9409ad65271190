' Handles messages from stations by dispatching on message class and message number. Depending on
' the pair, it reads or updates order, step, buffer, carrier and pallet tables, creates new
' orders, or builds reply bytes. Replies travel two ways: per-message header fields are packed
' into the class-level SendBack buffer using the dtHeaderSend layout, and any extra payload goes
' back in the returned AdditionalParameters. Branches that change tables set the shared bRefreshUI
' flag, and buffer changes are followed by fct.EventBuf for each touched position. Order creation
' advances the order-number counter held in Main.dtConfigONo and mirrors it into Config.xml.
Imports MES4.SystemFunctions
Imports MES4.clMessages
Imports System.Threading
Imports MES4.Logging

Partial Public Class Fifo

    ''' <summary>
    ''' Dispatches one received telegram by MClass and then MNo and returns the optional reply
    ''' payload. Header fields are read from fixed offsets of data.Header with BitConverter. dtData
    ''' supplies order context only to the MClass 100 fallback branch. AnswerParameterId selects
    ''' which dtSQLParameter rows name the logged parameters. QuerryParameterId is not read in this
    ''' method. Unmatched class/number pairs fall through and return an empty AdditionalParameters.
    ''' </summary>
    Private Function SpecialOrder(ByVal data As MES4.Main.TcpIpStream, ByVal MClass As Integer, ByVal MNo As Integer, ByVal ErrorState As Integer, ByVal dtData As DataTable, ByVal QuerryParameterId As Integer, ByVal AnswerParameterId As Integer) As AdditionalParameters

        ' The sender ID is the Int16 at header offset 4. It becomes the ResourceID of every
        ' tblPartsReport row written here and the source passed to clMessage.WriteMessage.
        Dim ID As Integer = BitConverter.ToInt16(data.Header, 4)

        ' Back starts with existent False and no Data. Only branches that produce a payload fill
        ' it, so every other path, including early Returns and swallowed exceptions, reports "no
        ' extra data" to the caller.
        Dim Back As AdditionalParameters = New AdditionalParameters
        Select Case MClass
            Case 10
                Select Case MNo
                    Case 1
                        ' Logs the reported ErrorState for this sender with part number 0 and the
                        ' current database time. No reply payload is built.
                        db.SqlCommand("INSERT INTO tblPartsReport ([ResourceID], [TimeStamp], [PNo], [ErrorID]) VALUES (" & ID & ", NOW(), 0, " & ErrorState & ")")
                    Case 10
                        ' Pattern used throughout the method: BitConverter returns a Short,
                        ' ToString turns it into text, and the late-bound assignment converts that
                        ' text back to Integer. The net value is the Int16 at the given header
                        ' offset; here that is offset 68.
                        Dim OPos As Integer = BitConverter.ToInt16(data.Header, 68).ToString
                        ' Default message text is the Int16 at the start of Data rendered as a
                        ' number. It is kept when the text type in header byte 3 is neither 1 nor
                        ' 2.
                        Dim Msg As String = BitConverter.ToInt16(data.Data, 0).ToString
                        ' Header byte 3 selects the text layout and header byte 12 gives the
                        ' declared text length. Because that length is a single byte, it can be at
                        ' most 255.
                        Dim TextType As Byte = data.Header(3)
                        Dim Length As Integer = data.Header(12)
                        If TextType = 1 Then
                            ' Clamps the declared length to the bytes actually received, so the
                            ' scan below cannot index past Data.
                            Length = Math.Min(Length, data.Data.Length)
                            ' Stops the text at the first zero byte. For example, a declared
                            ' length of 8 with Data(5) = 0 leaves Length = 5, and bytes 0 to 4 are
                            ' decoded.
                            For j As Integer = 0 To Length - 1
                                If data.Data(j) = 0 Then
                                    Length = j
                                    Exit For
                                End If
                            Next j
                            Dim TextByte As Byte() = New Byte(Length - 1) {}
                            For I As Integer = 0 To Length - 1
                                ' Byte is unsigned, so "<= 0" only matches a zero byte. After the
                                ' trim above, the loop copies all Length bytes.
                                If data.Data(I) <= 0 Then
                                    Exit For
                                Else
                                    TextByte(I) = data.Data(I)
                                End If
                            Next I
                            Msg = System.Text.Encoding.UTF8.GetString(TextByte)
                        ElseIf TextType = 2 Then
                            ' Type 2 text starts two bytes into Data, but this scan indexes the
                            ' whole Data array from position 2. A zero found at index j therefore
                            ' sets Length to j, counting the two leading bytes.
                            For j As Integer = 2 To Math.Min(Length, data.Data.Length) - 1
                                If data.Data(j) = 0 Then
                                    Length = j
                                    Exit For
                                End If
                            Next j
                            Dim TextByte As Byte() = New Byte(Length - 1) {}
                            For I As Integer = 0 To Length - 1
                                ' Copies from Data(I + 2) and stops at the end of Data or at a
                                ' zero byte. Slots in TextByte that are not written keep their
                                ' zero value.
                                If I + 2 >= data.Data.Length OrElse data.Data(I + 2) <= 0 Then
                                    Exit For
                                Else
                                    TextByte(I) = data.Data(I + 2)
                                End If
                            Next
                            Msg = System.Text.Encoding.UTF8.GetString(TextByte)
                        End If
                        ' The decoded text, or the numeric fallback, is handed to clMessage
                        ' together with the sender ID and the order position read from header
                        ' offset 68.
                        Dim Message As New clMessage
                        Message.WriteMessage(ID, Msg, OPos)
                End Select
            Case 11
                Select Case MNo
                    Case 1
                        ' The resource being asked about is the Int16 at header offset 14, which
                        ' is not necessarily the sender ID.
                        Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 14).ToString
                        ' Looks up the cached machine-state row in Main.dtMachineStatesRaw. If no
                        ' row has this ID, Rows(0) throws, and since nothing here catches it, the
                        ' exception leaves this method.
                        Dim Rows() As DataRow = MES4.Main.dtMachineStatesRaw.Select("ID = " & ResourceID)
                        ' The reply holds five fields of two bytes each, in this order: MESMode,
                        ' AutomaticMode, ManualMode, Busy, Reset. That gives 10 bytes in total.
                        Dim list(9) As Byte
                        Dim values As Byte()
                        ' GetBytes is late-bound, so its overload follows the column's runtime
                        ' type. Only the first two bytes of that encoding are copied, which keeps
                        ' each field exactly two bytes wide.
                        values = BitConverter.GetBytes(Rows(0).Item("MESMode"))

                        list(0) = values(0)
                        list(1) = values(1)

                        values = BitConverter.GetBytes(Rows(0).Item("AutomaticMode"))
                        list(2) = values(0)
                        list(3) = values(1)

                        values = BitConverter.GetBytes(Rows(0).Item("ManualMode"))
                        list(4) = values(0)
                        list(5) = values(1)

                        values = BitConverter.GetBytes(Rows(0).Item("Busy"))
                        list(6) = values(0)
                        list(7) = values(1)

                        values = BitConverter.GetBytes(Rows(0).Item("Reset"))
                        list(8) = values(0)
                        list(9) = values(1)


                        ' Back carries the 10-byte status block, and existent tells the caller
                        ' that a payload is present.
                        Back.Data = list
                        Back.existent = True
                End Select
            Case 100
                Select Case MNo
                    Case 20
                        ' Requests the next job for the resource given at header offset 14. The
                        ' answer depends on whether that resource's buffer 2 is empty.
                        Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 14).ToString
                        Dim bFound As Boolean = False
                        Dim ONoBuf2 As Integer = 0
                        Dim OPosBuf2 As Integer = 0
                        Dim StepNoBuf2 As Integer = 0
                        ' Reads buffer 2 of the resource. Rows(0) below requires that such a
                        ' buffer row exists; if it does not, the exception propagates out of the
                        ' method.
                        Dim dtBuf2 As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=2));")
                        ' Buffer 2 counts as empty only when ONo, PNo and OPos are all zero. In
                        ' that case a job is looked for among the parts waiting in buffer 1. The
                        ' And operator evaluates all three comparisons.
                        If dtBuf2.Rows(0).Item("ONo") = 0 And dtBuf2.Rows(0).Item("PNo") = 0 And dtBuf2.Rows(0).Item("OPos") = 0 Then
                            ' dt1 holds occupied buffer-1 positions of main order positions (OPos
                            ' below 100) with their current StepNo. dt2 holds occupied buffer-1
                            ' positions of sub-positions (OPos above 100) with the MainOPos they
                            ' belong to. OPos exactly 100 is in neither table.
                            Dim dt1 As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos, tblOrderPos.MainOPos, tblOrderPos.StepNo FROM tblBufferPos INNER JOIN tblOrderPos ON (tblOrderPos.ONo = tblBufferPos.ONo) AND (tblBufferPos.OPos = tblOrderPos.OPos)  WHERE (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=1) AND ((tblBufferPos.PNo) > 0) AND ((tblBufferPos.OPos) < 100) );")
                            Dim dt2 As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos, tblOrderPos.MainOPos FROM tblBufferPos INNER JOIN tblOrderPos ON (tblOrderPos.ONo = tblBufferPos.ONo) AND (tblBufferPos.OPos = tblOrderPos.OPos)  WHERE (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=1) AND ((tblBufferPos.PNo) > 0) AND ((tblBufferPos.OPos) > 100) );")
                            ' Pairing needs at least one main position and one sub-position in
                            ' buffer 1. If either table is empty, no reply data is built at all.
                            If dt1.Rows.Count > 0 And dt2.Rows.Count > 0 Then
                                For Each dr1 As DataRow In dt1.Rows
                                    For Each dr2 As DataRow In dt2.Rows
                                        ' Picks the first main position whose sub-position is also
                                        ' in buffer 1. For example, order 17 main OPos 3 in dt1
                                        ' and a dt2 row with ONo 17 and MainOPos 3 form a pair,
                                        ' and the main position's ONo, OPos and StepNo are
                                        ' remembered.
                                        If dr2.Item("MainOPos") = dr1.Item("OPos") And dr2.Item("ONo") = dr1.Item("ONo") Then
                                            ONoBuf2 = dr1.Item("ONo")
                                            OPosBuf2 = dr1.Item("OPos")
                                            StepNoBuf2 = dr1.Item("StepNo")
                                            bFound = True
                                            Exit For
                                        End If
                                    Next
                                    ' The inner Exit For only leaves the dt2 loop, so the flag
                                    ' also ends the outer loop once a pair is found.
                                    If bFound Then Exit For
                                Next
                                If bFound Then

                                    ' Fetches the chosen order position joined with its buffer
                                    ' row. This gives the column set that dtHeaderSend names for
                                    ' the reply header.
                                    Dim dt2_1 As DataTable = db.SqlCommand("SELECT tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo, tblBufferPos.BufNo, tblBufferPos.BufPos FROM (tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo) INNER JOIN tblBufferPos ON (tblOrderPos.OPos = tblBufferPos.OPos) AND (tblOrderPos.ONo = tblBufferPos.ONo)  WHERE tblOrderPos.ONo=" & ONoBuf2 & " AND tblOrderPos.OPos =" & OPosBuf2 & " ;")

                                    Dim n As Integer = 0
                                    ' Rows(0) throws if the join found nothing, for example when
                                    ' the order row is missing. No Try surrounds it, so the
                                    ' exception leaves the method.
                                    If dt2_1.Rows(0).Item("ONo") > 0 Then
                                        ' Packs the reply header into SendBack. Each dtHeaderSend
                                        ' row names a column and a width: Type 1 writes a Short (2
                                        ' bytes) and Type 2 an Integer (4 bytes), placed one after
                                        ' another. For example, rows typed 1, 2, 1 land at offsets
                                        ' 0, 2 and 6 and fill 8 bytes.
                                        For Each Rowz As DataRow In dtHeaderSend.Rows
                                            Dim list As Byte() = Nothing
                                            Dim Wert As String = Nothing
                                            Try
                                                Rowz.Item("ParameterName").ToString()
                                                Wert = (dt2_1.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                                ' Type must be 1 or 2. Any other value leaves list
                                                ' as Nothing, and the copy loop below then throws on
                                                ' list.Length.
                                                If Rowz.Item("Type") = 1 Then
                                                    list = BitConverter.GetBytes(CType(Wert, Short))
                                                ElseIf Rowz.Item("Type") = 2 Then
                                                    list = BitConverter.GetBytes(CType(Wert, Integer))
                                                End If
                                            Catch ex As Exception
                                                ' A missing column or a value that does not fit the
                                                ' width is written as zero of the same width. This
                                                ' keeps later fields at their expected offsets.
                                                Wert = 0
                                                If Rowz.Item("Type") = 1 Then
                                                    list = BitConverter.GetBytes(CType(Wert, Short))
                                                ElseIf Rowz.Item("Type") = 2 Then
                                                    list = BitConverter.GetBytes(CType(Wert, Integer))
                                                End If
                                            End Try

                                            ' SendBack is the class-level reply buffer and is
                                            ' written from offset 0 on every call. It must be
                                            ' large enough for all dtHeaderSend fields.
                                            For j As Integer = 0 To list.Length - 1
                                                SendBack(n + j) = list(j)
                                            Next j
                                            n = n + list.Length
                                        Next
                                        Try
                                            ' Step parameters of the chosen step are read in
                                            ' ParameterNo order, so the payload order matches
                                            ' parameter numbering.
                                            Dim Query As String = "SELECT Parameter, ParameterNo FROM tblStepParameter WHERE ONo=" & ONoBuf2 & " AND OPos=" & OPosBuf2 & " AND StepNo=" & StepNoBuf2 & " ORDER BY ParameterNo;"
                                            Dim dt_parameter As DataTable = db.SqlCommand(Query)

                                            ' Definition rows for the answer parameter list are
                                            ' used only for log labels. If none match,
                                            ' dr_parameter(0) throws, the Catch swallows it, and
                                            ' Back.Data stays unset.
                                            Dim dr_parameter() As DataRow = dtSQLParameter.Select("ParameterListId =" & AnswerParameterId)

                                            ' Builds a payload of one 4-byte value per parameter.
                                            ' list starts as a single zero byte and ListEnd marks
                                            ' the last index of the current slot. With two
                                            ' parameters, ReDim makes list 4 bytes, then 8 bytes,
                                            ' and the values land at 0 to 3 and 4 to 7.
                                            Dim list As Byte() = New Byte(0) {}
                                            Dim ListEnd = 3
                                            For Each dr As DataRow In dt_parameter.Rows
                                                ' ReDim Preserve grows the array to ListEnd + 1
                                                ' bytes and keeps earlier slots. With no parameter
                                                ' rows, list stays one zero byte and existent stays
                                                ' False.
                                                ReDim Preserve list(ListEnd)
                                                Dim i As Integer = 0
                                                Dim ParaName As String = dr_parameter(i).Item("ParameterName")
                                                ' There is no CInt here, unlike the sibling
                                                ' branches, so GetBytes picks its overload from the
                                                ' value's runtime type. The copy below still takes
                                                ' exactly four bytes.
                                                Dim values As Byte() = BitConverter.GetBytes(dr.Item("Parameter"))
                                                ' When file logging is on, each parameter is
                                                ' appended to sendbackSpecial as " | name: value".
                                                ' Because i is re-declared as 0 on every pass, the
                                                ' name always comes from the first definition row.
                                                If Main.bLogfile Then sendbackSpecial = sendbackSpecial & " | " & dr_parameter(i).Item("ParameterName").ToString & ": " & dr.Item("Parameter")
                                                For k = 0 To 3
                                                    list(ListEnd - 3 + k) = values(k)
                                                Next
                                                ListEnd = ListEnd + 4
                                                If i >= dr_parameter.Length - 1 Then i = 0
                                                Back.existent = True
                                            Next

                                            ' Assigned after the loop, so an exception part-way
                                            ' through leaves Back.Data unset, even if existent was
                                            ' already set to True.
                                            Back.Data = list
                                        Catch ex As Exception
                                        End Try


                                    End If
                                End If
                            End If


                        Else
                            ' Buffer 2 is occupied, so the job is the order position sitting in it
                            ' at this resource. The OR also matches that position's first
                            ' sub-position, numbered OPos * 100 + 1; for example, OPos 3 also
                            ' matches 301.
                            Dim dt_action As DataTable = db.SqlCommand("SELECT tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo, tblBufferPos.BufNo, tblBufferPos.BufPos FROM (tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo) INNER JOIN tblBufferPos ON (tblOrderPos.OPos = tblBufferPos.OPos) AND (tblOrderPos.ONo = tblBufferPos.ONo)  WHERE tblOrderPos.ResourceID=" & ResourceID & " AND tblOrderPos.ONo= " & dtBuf2.Rows(0).Item("ONo") & " AND (tblOrderPos.OPos= " & dtBuf2.Rows(0).Item("OPos") & " OR tblOrderPos.OPos= " & dtBuf2.Rows(0).Item("OPos") * 100 + 1 & ") ;")

                            Dim n As Integer = 0
                            ' Rows(0) throws when no row matches. This is outside any Try, so the
                            ' exception leaves the method.
                            If dt_action.Rows(0).Item("ONo") > 0 Then
                                ' Same header packing as in the buffer-1 branch, taken from the
                                ' first row of dt_action.
                                For Each Rowz As DataRow In dtHeaderSend.Rows
                                    Dim list As Byte() = Nothing
                                    Dim Wert As String = Nothing
                                    Try
                                        Rowz.Item("ParameterName").ToString()
                                        Wert = (dt_action.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                        If Rowz.Item("Type") = 1 Then
                                            list = BitConverter.GetBytes(CType(Wert, Short))
                                        ElseIf Rowz.Item("Type") = 2 Then
                                            list = BitConverter.GetBytes(CType(Wert, Integer))
                                        End If
                                    Catch ex As Exception
                                        Wert = 0
                                        If Rowz.Item("Type") = 1 Then
                                            list = BitConverter.GetBytes(CType(Wert, Short))
                                        ElseIf Rowz.Item("Type") = 2 Then
                                            list = BitConverter.GetBytes(CType(Wert, Integer))
                                        End If
                                    End Try

                                    For j As Integer = 0 To list.Length - 1
                                        SendBack(n + j) = list(j)
                                    Next j
                                    n = n + list.Length
                                Next

                                Try
                                    ' Parameters come from the step of the first dt_action row,
                                    ' which may be either the main position or its sub-position.
                                    Dim Query As String = "SELECT Parameter, ParameterNo FROM tblStepParameter WHERE ONo=" & dt_action.Rows(0).Item("ONo") & " AND OPos=" & dt_action.Rows(0).Item("OPos") & " AND StepNo=" & dt_action.Rows(0).Item("StepNo") & " ORDER BY ParameterNo;"
                                    Dim dt_parameter As DataTable = db.SqlCommand(Query)

                                    Dim dr_parameter() As DataRow = dtSQLParameter.Select("ParameterListId =" & AnswerParameterId)

                                    Dim list As Byte() = New Byte(0) {}
                                    Dim ListEnd = 3
                                    For Each dr As DataRow In dt_parameter.Rows
                                        ReDim Preserve list(ListEnd)
                                        Dim i As Integer = 0
                                        Dim ParaName As String = dr_parameter(i).Item("ParameterName")
                                        ' CInt forces a 4-byte Integer encoding, so the four
                                        ' copied bytes are always the whole value.
                                        Dim values As Byte() = BitConverter.GetBytes(CInt(dr.Item("Parameter")))
                                        If Main.bLogfile Then sendbackSpecial = sendbackSpecial & " | " & dr_parameter(i).Item("ParameterName").ToString & ": " & dr.Item("Parameter")
                                        For k = 0 To 3
                                            list(ListEnd - 3 + k) = values(k)
                                        Next
                                        ListEnd = ListEnd + 4
                                        If i >= dr_parameter.Length - 1 Then i = 0
                                        Back.existent = True
                                    Next

                                    Back.Data = list
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                    Case 101
                        Dim bFound As Boolean = False
                        ' Resource ID is read at header offset 14, buffer number at offset 26, and
                        ' an Int32 part number at offset 68.
                        Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 14).ToString
                        Dim BufNo As Integer = BitConverter.ToInt16(data.Header, 26).ToString
                        Dim PNo As Integer = BitConverter.ToInt32(data.Header, 68).ToString

                        'Test if Part on Buffer position
                        Dim dt As DataTable = db.SqlCommand("SELECT tblBufferPos.BufPos FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)= " & ResourceID & ") AND ((tblBufferPos.BufNo)= " & PNo & ") AND ((tblBufferPos.PNo)=0));")
                        ' Nothing is answered unless the query above returned at least one
                        ' position whose PNo is 0.
                        If dt.Rows.Count > 0 Then

                            ' Candidate jobs are order positions whose parts sit in buffer BufNo
                            ' of this resource, with OpNo below 1000, planned start already
                            ' reached and State below 10. Each comes with its step parameter 1.
                            ' Ordering by PlanedStart makes the earliest-planned job win.
                            Dim dt_1 As DataTable = db.SqlCommand("SELECT tblBufferPos.BufPos, tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrder.CNo, tblOrderPos.PNo, tblStepParameter.Parameter FROM tblStepParameter INNER JOIN (tblOrder INNER JOIN (tblBufferPos INNER JOIN tblOrderPos ON (tblBufferPos.ONo = tblOrderPos.ONo) AND (tblBufferPos.OPos = tblOrderPos.OPos)) ON (tblOrder.ONo = tblOrderPos.ONo) AND (tblOrder.ONo = tblBufferPos.ONo)) ON (tblStepParameter.StepNo = tblOrderPos.StepNo) AND (tblStepParameter.OPos = tblOrderPos.OPos) AND (tblStepParameter.ONo = tblOrderPos.ONo) WHERE (((tblOrderPos.OpNo)<1000) AND ((tblBufferPos.ResourceId)= " & ResourceID & ") AND ((tblBufferPos.BufNo)= " & BufNo & ") AND ((tblOrderPos.PlanedStart)<=Now()) AND ((tblOrderPos.State)<10) AND ((tblStepParameter.ParameterNo)=1)) ORDER BY tblOrderPos.PlanedStart;")

                            For Each dr_1 As DataRow In dt_1.Rows
                                For Each dr As DataRow In dt.Rows
                                    Dim a As Integer = dr_1.Item("Parameter")
                                    Dim b As Integer = dr.Item("BufPos")
                                    ' A job fits when its parameter 1 names one of the free
                                    ' positions, or is 0, which accepts any position. For example,
                                    ' parameter 1 = 4 matches only if BufPos 4 is in dt. The first
                                    ' fitting pair ends both loops.
                                    If dr_1.Item("Parameter") = dr.Item("BufPos") Or dr_1.Item("Parameter") = 0 Then
                                        ' The flag is set before dt_action is checked, so even if
                                        ' dt_action comes back empty, the search stops at this
                                        ' first match.
                                        bFound = True
                                        Dim dt_action As DataTable = db.SqlCommand("SELECT tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo, tblBufferPos.BufNo, tblBufferPos.BufPos FROM (tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo) INNER JOIN tblBufferPos ON (tblOrderPos.OPos = tblBufferPos.OPos) AND (tblOrderPos.ONo = tblBufferPos.ONo)  WHERE tblOrderPos.ONo=" & dr_1.Item("ONo") & " AND tblOrderPos.OPos =" & dr_1.Item("OPos") & " ;")

                                        Dim n As Integer = 0
                                        If dt_action.Rows.Count > 0 Then

                                            For Each Rowz As DataRow In dtHeaderSend.Rows
                                                Dim list As Byte() = Nothing
                                                Dim Wert As String = Nothing
                                                Try
                                                    Rowz.Item("ParameterName").ToString()

                                                    Wert = (dt_action.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                                    If Rowz.Item("Type") = 1 Then
                                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                                    ElseIf Rowz.Item("Type") = 2 Then
                                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                                    End If
                                                Catch ex As Exception
                                                    Wert = 0
                                                    If Rowz.Item("Type") = 1 Then
                                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                                    ElseIf Rowz.Item("Type") = 2 Then
                                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                                    End If
                                                End Try

                                                For j As Integer = 0 To list.Length - 1
                                                    SendBack(n + j) = list(j)
                                                Next j
                                                n = n + list.Length
                                            Next
                                            Try
                                                ' The job's own step parameters are read in
                                                ' ParameterNo order to build the 4-byte-per-value
                                                ' payload.
                                                Dim Query As String = "SELECT Parameter, ParameterNo FROM tblStepParameter WHERE ONo=" & dr_1.Item("ONo") & " AND OPos=" & dr_1.Item("OPos") & " AND StepNo=" & dr_1.Item("StepNo") & " ORDER BY ParameterNo;"
                                                Dim dt_parameter As DataTable = db.SqlCommand(Query)

                                                Dim dr_parameter() As DataRow = dtSQLParameter.Select("ParameterListId =" & AnswerParameterId)

                                                Dim list As Byte() = New Byte(0) {}
                                                Dim ListEnd = 3
                                                For Each dr2 As DataRow In dt_parameter.Rows
                                                    ReDim Preserve list(ListEnd)

                                                    Dim i As Integer = 0
                                                    Dim ParaName As String = dr_parameter(i).Item("ParameterName")
                                                    Dim k As Integer = 0
                                                    ' Each value is forced to a 4-byte Integer before
                                                    ' its bytes are copied into the next slot of list.
                                                    Dim values As Byte() = BitConverter.GetBytes(CInt(dr2.Item("Parameter")))
                                                    If Main.bLogfile Then sendbackSpecial = sendbackSpecial & " | " & dr_parameter(i).Item("ParameterName").ToString & ": " & dr2.Item("Parameter")
                                                    k = k + 4

                                                    For j As Integer = 0 To 3
                                                        list(ListEnd - 3 + j) = values(j)
                                                    Next

                                                    ListEnd = ListEnd + 4
                                                    If i >= dr_parameter.Length - 1 Then i = 0
                                                    Back.existent = True
                                                Next

                                                ' Back.Data is only set when the whole parameter
                                                ' loop completes. An exception inside the Try leaves
                                                ' it unset.
                                                Back.Data = list
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                    If bFound Then Exit For
                                Next
                                If bFound Then Exit For
                            Next
                        End If

                    ' Any other MNo in class 100 answers with the current step's parameters,
                    ' taking the order context from the first row of dtData instead of the header.
                    ' A missing dtData row or column is swallowed by the outer Catch, and the
                    ' reply stays empty.
                    Case Else
                        Try
                            Dim ONo As Integer = dtData.Rows(0).Item("ONo")
                            Dim OPos As Integer = dtData.Rows(0).Item("OPos")
                            Dim StepNo As Integer = dtData.Rows(0).Item("StepNo")
                            Dim ResourceID As Integer = dtData.Rows(0).Item("ResourceID")
                            Dim PNo As Integer = dtData.Rows(0).Item("PNo")
                            Dim StopperID As Integer = 0
                            Try
                                ' StopperID is optional. If dtData has no such column, it stays 0,
                                ' which is what the #StopperID placeholder then receives.
                                StopperID = dtData.Rows(0).Item("StopperID")
                            Catch ex As Exception

                            End Try

                            ' Joins each step parameter with its operation-parameter definition,
                            ' giving DataType, StringLength and ParameterType, and with the
                            ' step-parameter definition, giving QueryChooseParameter. The rows are
                            ' ordered by ParameterNo.
                            Dim Query As String = "SELECT tblStepParameter.Parameter, tblStepParameter.ParameterNo, tblOperationParameter.DataType, tblOperationParameter.StringLength, tblOperationParameter.ParameterType, tblStepParameterDef.QueryChooseParameter FROM ((tblStep INNER JOIN tblStepParameter ON (tblStep.ONo = tblStepParameter.ONo) AND (tblStep.OPos = tblStepParameter.OPos) AND (tblStep.StepNo = tblStepParameter.StepNo)) INNER JOIN tblOperationParameter ON (tblStep.OpNo = tblOperationParameter.OpNo) AND (tblStepParameter.ParameterNo = tblOperationParameter.ParameterNo)) INNER JOIN tblStepParameterDef ON (tblStepParameter.ParameterNo = tblStepParameterDef.ParameterNo) AND (tblStepParameter.StepNo = tblStepParameterDef.StepNo) AND (tblStepParameter.WPNo = tblStepParameterDef.WPNo) WHERE (((tblStepParameter.ONo)=" & ONo & ") AND ((tblStepParameter.OPos)=" & OPos & ") AND ((tblStepParameter.StepNo)=" & StepNo & ")) ORDER BY tblStepParameter.ParameterNo;"
                            Dim dt_parameter As DataTable = db.SqlCommand(Query)

                            Dim dr_parameter() As DataRow = dtSQLParameter.Select("ParameterListId =" & AnswerParameterId)

                            ' Payload layout: each DataType 2 row takes a 4-byte integer slot and
                            ' each DataType 3 row takes a 30-byte text slot, appended in
                            ' ParameterNo order. Rows of any other DataType add nothing.
                            Dim list As Byte() = New Byte(0) {}
                            Dim ListEnd = 0
                            Dim FirstDate As Boolean = True
                            For Each dr As DataRow In dt_parameter.Rows
                                If dr.Item("DataType") = 2 Then
                                    Dim Offset As Integer
                                    ' FirstDate stays True, so Offset is 3. ReDim list(ListEnd +
                                    ' 3) then makes the array exactly ListEnd + 4 bytes long, one
                                    ' integer slot more.
                                    If FirstDate Then
                                        Offset = 3
                                    Else
                                        Offset = 4
                                    End If

                                    Dim length = 4
                                    Dim Parameter As Integer = dr.Item("Parameter")


                                    ' Automatic parameters are recomputed at send time. The stored
                                    ' choose query gets its placeholders replaced, its first row's
                                    ' Parameter column becomes the value, and that value is
                                    ' written back to tblStepParameter so the table matches what
                                    ' is sent.
                                    If dr.Item("ParameterType") = Paratype.automatic And dr.Item("QueryChooseParameter") <> "" Then
                                        Try

                                            Dim QueryChoose As String = dr.Item("QueryChooseParameter")
                                            ' The placeholders are plain text substitutions, so
                                            ' the stored query must spell them exactly, including
                                            ' the leading "#".
                                            QueryChoose = QueryChoose.Replace("#ONo", ONo)
                                            QueryChoose = QueryChoose.Replace("#OPos", OPos)
                                            QueryChoose = QueryChoose.Replace("#StepNo", StepNo)
                                            QueryChoose = QueryChoose.Replace("#ResourceID", ResourceID)
                                            QueryChoose = QueryChoose.Replace("#StopperID", StopperID)
                                            QueryChoose = QueryChoose.Replace("#PNo", PNo)


                                            Dim dtQueryChoose As DataTable = db.SqlCommand(QueryChoose)

                                            If dtQueryChoose.Rows.Count > 0 Then
                                                Parameter = dtQueryChoose.Rows(0).Item("Parameter")
                                                db.SqlCommand("UPDATE tblStepParameter SET tblStepParameter.Parameter = '" & (Parameter).ToString & "' WHERE (((tblStepParameter.StepNo)=" & StepNo & ") AND ((tblStepParameter.ONo)=" & ONo & ") AND ((tblStepParameter.OPos)= " & OPos & ") AND ((tblStepParameter.ParameterNo)= " & dr.Item("ParameterNo") & "));")
                                            Else
                                                ' An empty result sends 0 and also stores 0 for this
                                                ' parameter.
                                                Parameter = 0
                                                db.SqlCommand("UPDATE tblStepParameter SET tblStepParameter.Parameter = '" & (Parameter).ToString & "' WHERE (((tblStepParameter.StepNo)=" & StepNo & ") AND ((tblStepParameter.ONo)=" & ONo & ") AND ((tblStepParameter.OPos)= " & OPos & ") AND ((tblStepParameter.ParameterNo)= " & dr.Item("ParameterNo") & "));")
                                            End If
                                        Catch ex As Exception
                                            ' A failing choose query shows a message box and goes
                                            ' on with the value stored in tblStepParameter.
                                            MsgBox("Error on write parameters on runtime" & vbNewLine & ex.Message)
                                        End Try

                                    End If
                                    ' For example, starting with ListEnd 0 this ReDim gives a
                                    ' 4-byte list. ListEnd then becomes 4, and the value fills
                                    ' bytes 0 to 3.
                                    ReDim Preserve list(ListEnd + Offset)

                                    Dim i As Integer = 0
                                    Dim ParaName As String = dr_parameter(i).Item("ParameterName")
                                    Dim values As Byte() = BitConverter.GetBytes(Parameter)
                                    ' The log entry shows the Parameter column as read from the
                                    ' query, so a value recomputed above is not reflected in it.
                                    If Main.bLogfile Then sendbackSpecial = sendbackSpecial & " | " & dr_parameter(i).Item("ParameterName").ToString & ": " & dr.Item("Parameter")
                                    ListEnd = ListEnd + 4

                                    For j = 0 To length - 1
                                        list(ListEnd - length + j) = values(j)
                                    Next

                                    If i >= dr_parameter.Length - 1 Then i = 0

                                    Back.existent = True

                                ElseIf dr.Item("DataType") = 3 Then
                                    ' StringLength is read but not used here. Every text slot is a
                                    ' fixed 30 bytes.
                                    Dim StringLength As Integer = dr.Item("StringLength")
                                    Dim Offset As Integer
                                    If FirstDate Then
                                        ' With FirstDate True, Offset is 29, so ReDim grows list
                                        ' to ListEnd + 30 bytes.
                                        Offset = 29
                                    Else
                                        Offset = 30
                                    End If
                                    Dim length As Integer = 30

                                    Dim temp As String = dr.Item("Parameter")

                                    ' For example, after one integer (ListEnd 4) this ReDim makes
                                    ' list 34 bytes long. ListEnd becomes 34, and the text
                                    ' occupies bytes 4 to 33.
                                    ReDim Preserve list(ListEnd + Offset)

                                    Dim i As Integer = 0
                                    Dim ParaName As String = dr_parameter(i).Item("ParameterName")
                                    If Main.bLogfile Then sendbackSpecial = sendbackSpecial & " | " & dr_parameter(i).Item("ParameterName").ToString & ": " & dr.Item("Parameter")
                                    ' The UTF-8 bytes are copied from the start of the slot, and
                                    ' the rest stays zero. More than 30 bytes would index past the
                                    ' array; that exception goes to the outer Catch, and Back.Data
                                    ' stays unset.
                                    Dim values As Byte() = System.Text.Encoding.UTF8.GetBytes(temp)
                                    ListEnd = ListEnd + length
                                    For j = 0 To values.Count - 1
                                        list(ListEnd - length + j) = values(j)
                                    Next
                                    If i >= dr_parameter.Length - 1 Then i = 0
                                    Back.existent = True
                                End If
                            Next

                            ' Reached only if every row was packed. existent is True if at least
                            ' one DataType 2 or 3 row was added.
                            Back.Data = list
                        Catch ex As Exception

                        End Try
                End Select
            Case 101
                Select Case MNo
                    Case 1

                        ' Writes step parameter values sent by a station. The order number is the
                        ' Int32 at header offset 16, the position the Int16 at offset 20, and the
                        ' step the Int16 at offset 44.
                        Dim OrderNo As Integer = BitConverter.ToInt32(data.Header, 16).ToString
                        Dim OrderPos As Integer = BitConverter.ToInt16(data.Header, 20).ToString
                        Dim StepNo As Integer = BitConverter.ToInt16(data.Header, 44).ToString
                        ' Data is read as consecutive 4-byte values, the i-th going to ParameterNo
                        ' i + 1. CInt rounds to nearest even, so a 10-byte Data gives 2.5, rounded
                        ' to 2 values, and the trailing 2 bytes are ignored.
                        For i As Integer = 0 To CInt(data.Data.Length / 4) - 1
                            ' Despite its name, ParameterNo holds the parameter value read from
                            ' Data. The parameter number is i + 1 in the statement below.
                            Dim ParameterNo As Integer = BitConverter.ToInt32(data.Data, i * 4).ToString
                            ' The join with tblStepParameterDef means only parameters that have a
                            ' definition for the step and workplan are updated.
                            db.SqlCommand("UPDATE tblStepParameter INNER JOIN tblStepParameterDef ON (tblStepParameter.ParameterNo = tblStepParameterDef.ParameterNo) AND (tblStepParameter.StepNo = tblStepParameterDef.StepNo) AND (tblStepParameter.WPNo = tblStepParameterDef.WPNo) SET tblStepParameter.Parameter = " & ParameterNo & " WHERE (((tblStepParameter.ONo)=" & OrderNo & ") AND ((tblStepParameter.OPos)=" & OrderPos & ") AND ((tblStepParameter.StepNo)=" & StepNo & ") AND ((tblStepParameter.ParameterNo)=" & i + 1 & "));")

                        Next i

                        bRefreshUI = True


                    Case 2

                        ' Creates a new order for the part number at header offset 36 (Int32),
                        ' using workplan 22, CNo 68 and ResourceID 56, all Int16.
                        Dim PNo As Integer = BitConverter.ToInt32(data.Header, 36).ToString
                        Dim WPNo As Integer = BitConverter.ToInt16(data.Header, 22).ToString
                        Dim CNo As Integer = BitConverter.ToInt16(data.Header, 68).ToString
                        Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 56).ToString
                        '---Start Order Neu
                        Dim OrderHandling As New OrderManagement()
                        ' InitOrderManagement must run before GetTablesForPNo, CalculateTimes and
                        ' WriteOrders are used on this instance.
                        OrderHandling.InitOrderManagement()

                        Dim Orders As New dsNewOrder
                        ' The generated step-parameter, step and order-position rows are copied
                        ' into a typed dsNewOrder. This gives CalculateTimes and WriteOrders the
                        ' schema they take.
                        Dim dsOrderTemp As DataSet = OrderHandling.GetTablesForPNo(PNo, WPNo, 1, CNo, Nothing, 0)
                        For Each dr As DataRow In dsOrderTemp.Tables("StepParameter").Rows
                            Orders.Tables("StepParameter").ImportRow(dr)
                        Next
                        For Each dr As DataRow In dsOrderTemp.Tables("Step").Rows
                            Orders.Tables("Step").ImportRow(dr)
                        Next
                        For Each dr As DataRow In dsOrderTemp.Tables("OrderPos").Rows
                            Orders.Tables("OrderPos").ImportRow(dr)
                        Next
                        ' Planned times are computed starting from the current time.
                        Orders = OrderHandling.CalculateTimes(Orders, Now)

                        ' The new order takes the current NextONo, and the counter is then
                        ' advanced by Step, wrapping to minONo. For example, NextONo 998, Step 1,
                        ' maxONo 1000: 998 + 1 < 1000, so the next value is 999. The call after
                        ' that finds 999 + 1 not below 1000 and resets to minONo. A value already
                        ' below minONo also resets.
                        Dim NextONo As Integer = MES4.Main.dtConfigONo.Rows(0).Item("NextONo")
                        If MES4.Main.dtConfigONo.Rows(0).Item("NextONo") + MES4.Main.dtConfigONo.Rows(0).Item("Step") < MES4.Main.dtConfigONo.Rows(0).Item("maxONo") And MES4.Main.dtConfigONo.Rows(0).Item("NextONo") >= MES4.Main.dtConfigONo.Rows(0).Item("minONo") Then
                            MES4.Main.dtConfigONo.Rows(0).Item("NextONo") = MES4.Main.dtConfigONo.Rows(0).Item("NextONo") + MES4.Main.dtConfigONo.Rows(0).Item("Step")
                        Else
                            MES4.Main.dtConfigONo.Rows(0).Item("NextONo") = MES4.Main.dtConfigONo.Rows(0).Item("minONo")
                        End If
                        Dim ConfigDS As New DataSet

                        ConfigDS.Clear()
                        ' The relative path resolves against the current directory. The config
                        ' file is read and written back so the advanced counter survives a
                        ' restart.
                        ConfigDS.ReadXml("Configuration\Config.xml")


                        ConfigDS.Tables("ConfigONo").Rows(0).Item("nextONo") = MES4.Main.dtConfigONo.Rows(0).Item("NextONo")

                        ConfigDS.WriteXml("Configuration\Config.xml")

                        ' Takes the latest PlanedEnd that lies in the future. If no position ends
                        ' after now, the Select array is empty and (0) throws; nothing here
                        ' catches it.
                        Dim MaxDate As Date = CDate(Orders.Tables("OrderPos").Select("PlanedEnd > '" & Now & "'", "PlanedEnd DESC")(0).Item("PlanedEnd"))
                        ' The order is written with the old NextONo captured above, not the
                        ' advanced counter.
                        OrderHandling.WriteOrders(Orders, True, NextONo, Now, MaxDate, ResourceID)

                        Dim N As Integer = 0
                        Dim Z As Integer = 0
                        Dim ActData As DataTable = Nothing
                        ' Polls until position 1 of the new order can be read back. The loop gives
                        ' up after 501 passes, each sleeping at least one tick; if the row never
                        ' appears, ActData is the last empty result.
                        While N = 0
                            ActData = db.SqlCommand("SELECT tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE tblOrderPos.ONo=" & NextONo & " AND tblOrderPos.OPos = 1 ;")
                            If ActData.Rows.Count > 0 Then
                                N = ActData.Rows.Count
                                Thread.Sleep(1)
                            End If
                            Z = Z + 1
                            If Z > 500 Then
                                Exit While
                            End If
                            Thread.Sleep(1)
                        End While
                        Dim n2 As Integer = 0
                        ' On success, the header of the new order's position 1 is packed into
                        ' SendBack with the dtHeaderSend layout.
                        If ActData.Rows.Count > 0 Then
                            For Each Rowz As DataRow In dtHeaderSend.Rows
                                Dim list As Byte() = Nothing
                                Dim Wert As String = Nothing
                                Try
                                    Rowz.Item("ParameterName").ToString()
                                    Wert = (ActData.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                    If Rowz.Item("Type") = 1 Then
                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                    ElseIf Rowz.Item("Type") = 2 Then
                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                    End If
                                Catch ex As Exception
                                    Wert = 0
                                    If Rowz.Item("Type") = 1 Then
                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                    ElseIf Rowz.Item("Type") = 2 Then
                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                    End If
                                End Try

                                For j As Integer = 0 To list.Length - 1
                                    SendBack(n2 + j) = list(j)
                                Next j
                                n2 = n2 + list.Length
                            Next

                            bRefreshUI = True
                        Else
                            ' Failure is reported only by a message box. SendBack is left as it
                            ' was and no payload is returned.
                            MsgBox("Error on Querry 101/2")

                        End If
                    ' Like MNo 2, but the order's planned times start from a timestamp carried as
                    ' text in Data, and the order is written with resource 0.
                    Case 3
                        'Parameter Neu

                        Dim PNo As Integer = BitConverter.ToInt32(data.Header, 36).ToString
                        Dim WPNo As Integer = BitConverter.ToInt16(data.Header, 22).ToString
                        Dim CNo As Integer = BitConverter.ToInt16(data.Header, 68).ToString

                        'Start Order Neu
                        Dim OrderNo As String = ""
                        ' Header byte 3 selects the text layout. Type 1 uses all of Data. Type 2
                        ' skips a two-byte prefix. Any other value leaves OrderNo empty, and the
                        ' Substring calls below then throw out of the method.
                        If data.Header(3) = 1 Then
                            ' New Byte(n) has n + 1 elements, so the decoded text ends with one
                            ' extra NUL character. The fixed-position parsing below does not reach
                            ' it.
                            Dim TextByte As Byte() = New Byte(data.Data.Length) {}
                            For i = 0 To data.Data.Length - 1
                                TextByte(i) = data.Data(i)
                            Next i
                            OrderNo = System.Text.Encoding.UTF8.GetString(TextByte)
                        ElseIf data.Header(3) = 2 Then
                            ' Text after the two-byte prefix: Data.Length - 1 slots are allocated
                            ' and Data.Length - 2 bytes copied, leaving one trailing zero byte.
                            Dim TextByte As Byte() = New Byte(data.Data.Length - 2) {}
                            For i = 0 To data.Data.Length - 2 - 1
                                TextByte(i) = data.Data(i + 2)
                            Next
                            OrderNo = System.Text.Encoding.UTF8.GetString(TextByte)
                        End If
                        ' The first 14 characters must be digits in the order year (4), month,
                        ' day, hour, minute, second (2 each). A shorter or non-numeric text
                        ' throws, and an impossible date makes the Date constructor throw.
                        Dim Year As Integer = CInt(OrderNo.Substring(0, 4))
                        Dim Month As Integer = CInt(OrderNo.Substring(4, 2))
                        Dim Day As Integer = CInt(OrderNo.Substring(6, 2))
                        Dim Hour As Integer = CInt(OrderNo.Substring(8, 2))
                        Dim Min As Integer = CInt(OrderNo.Substring(10, 2))
                        Dim Sec As Integer = CInt(OrderNo.Substring(12, 2))
                        Dim CreateDate As New Date(Year, Month, Day, Hour, Min, Sec)
                        Dim OrderHandling As New OrderManagement()
                        OrderHandling.InitOrderManagement()

                        Dim Orders As New dsNewOrder
                        Dim dsOrderTemp As DataSet = OrderHandling.GetTablesForPNo(PNo, WPNo, 1, CNo, Nothing, 0)
                        For Each dr As DataRow In dsOrderTemp.Tables("StepParameter").Rows
                            Orders.Tables("StepParameter").ImportRow(dr)
                        Next
                        For Each dr As DataRow In dsOrderTemp.Tables("Step").Rows
                            Orders.Tables("Step").ImportRow(dr)
                        Next
                        For Each dr As DataRow In dsOrderTemp.Tables("OrderPos").Rows
                            Orders.Tables("OrderPos").ImportRow(dr)
                        Next
                        ' Scheduling starts at the parsed timestamp instead of now. The MaxDate
                        ' filter below still compares against the current time.
                        Orders = OrderHandling.CalculateTimes(Orders, CreateDate)
                        Dim NextONo As Integer = MES4.Main.dtConfigONo.Rows(0).Item("NextONo")
                        If MES4.Main.dtConfigONo.Rows(0).Item("NextONo") + MES4.Main.dtConfigONo.Rows(0).Item("Step") < MES4.Main.dtConfigONo.Rows(0).Item("maxONo") And MES4.Main.dtConfigONo.Rows(0).Item("NextONo") >= MES4.Main.dtConfigONo.Rows(0).Item("minONo") Then
                            MES4.Main.dtConfigONo.Rows(0).Item("NextONo") = MES4.Main.dtConfigONo.Rows(0).Item("NextONo") + MES4.Main.dtConfigONo.Rows(0).Item("Step")
                        Else
                            MES4.Main.dtConfigONo.Rows(0).Item("NextONo") = MES4.Main.dtConfigONo.Rows(0).Item("minONo")
                        End If
                        Dim ConfigDS As New DataSet

                        ConfigDS.Clear()
                        ConfigDS.ReadXml("Configuration\Config.xml")
                        ConfigDS.Tables("ConfigONo").Rows(0).Item("nextONo") = MES4.Main.dtConfigONo.Rows(0).Item("NextONo")
                        ConfigDS.WriteXml("Configuration\Config.xml")

                        Dim MaxDate As Date = CDate(Orders.Tables("OrderPos").Select("PlanedEnd > '" & Now & "'", "PlanedEnd DESC")(0).Item("PlanedEnd"))
                        ' Resource argument 0 and the parsed timestamp distinguish this write from
                        ' MNo 2.
                        OrderHandling.WriteOrders(Orders, True, NextONo, CreateDate, MaxDate, 0)

                        Dim N As Integer = 0
                        Dim Z As Integer = 0
                        Dim ActData As DataTable = Nothing
                        While N = 0
                            ActData = db.SqlCommand("SELECT tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE tblOrderPos.ONo=" & NextONo & " AND tblOrderPos.OPos = 1 ;")
                            If ActData.Rows.Count > 0 Then
                                N = ActData.Rows.Count
                                Thread.Sleep(1)
                            End If
                            Z = Z + 1
                            If Z > 500 Then
                                Exit While
                            End If
                            Thread.Sleep(1)
                        End While

                        Dim n2 As Integer = 0
                        If ActData.Rows.Count > 0 Then
                            For Each Rowz As DataRow In dtHeaderSend.Rows
                                Dim list As Byte() = Nothing
                                Dim Wert As String = Nothing
                                Try
                                    Rowz.Item("ParameterName").ToString()
                                    Wert = (ActData.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                    If Rowz.Item("Type") = 1 Then
                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                    ElseIf Rowz.Item("Type") = 2 Then
                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                    End If
                                Catch ex As Exception
                                    Wert = 0
                                    If Rowz.Item("Type") = 1 Then
                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                    ElseIf Rowz.Item("Type") = 2 Then
                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                    End If
                                End Try

                                For j As Integer = 0 To list.Length - 1
                                    SendBack(n2 + j) = list(j)
                                Next j
                                n2 = n2 + list.Length
                            Next

                            bRefreshUI = True
                        Else
                            ' As in MNo 2, a position that never appears is only reported by a
                            ' message box.
                            MsgBox("Error on Querry 101/3")
                        End If

                    ' Same flow as MNo 2, but WriteOrders gets False as its second argument and
                    ' resource 0.
                    Case 4
                        'Neue Barcode Order

                        Dim PNo As Integer = BitConverter.ToInt32(data.Header, 36).ToString
                        Dim WPNo As Integer = BitConverter.ToInt16(data.Header, 22).ToString
                        Dim CNo As Integer = BitConverter.ToInt16(data.Header, 68).ToString

                        Dim OrderHandling As New OrderManagement()
                        OrderHandling.InitOrderManagement()

                        Dim Orders As New dsNewOrder
                        Dim dsOrderTemp As DataSet = OrderHandling.GetTablesForPNo(PNo, WPNo, 1, CNo, Nothing, 0)
                        For Each dr As DataRow In dsOrderTemp.Tables("StepParameter").Rows
                            Orders.Tables("StepParameter").ImportRow(dr)
                        Next
                        For Each dr As DataRow In dsOrderTemp.Tables("Step").Rows
                            Orders.Tables("Step").ImportRow(dr)
                        Next
                        For Each dr As DataRow In dsOrderTemp.Tables("OrderPos").Rows
                            Orders.Tables("OrderPos").ImportRow(dr)
                        Next
                        ' Planned times start from the current time.
                        Orders = OrderHandling.CalculateTimes(Orders, Now)

                        Dim NextONo As Integer = MES4.Main.dtConfigONo.Rows(0).Item("NextONo")
                        If MES4.Main.dtConfigONo.Rows(0).Item("NextONo") + MES4.Main.dtConfigONo.Rows(0).Item("Step") < MES4.Main.dtConfigONo.Rows(0).Item("maxONo") And MES4.Main.dtConfigONo.Rows(0).Item("NextONo") >= MES4.Main.dtConfigONo.Rows(0).Item("minONo") Then
                            MES4.Main.dtConfigONo.Rows(0).Item("NextONo") = MES4.Main.dtConfigONo.Rows(0).Item("NextONo") + MES4.Main.dtConfigONo.Rows(0).Item("Step")
                        Else
                            MES4.Main.dtConfigONo.Rows(0).Item("NextONo") = MES4.Main.dtConfigONo.Rows(0).Item("minONo")
                        End If
                        Dim ConfigDS As New DataSet

                        ConfigDS.Clear()
                        ConfigDS.ReadXml("Configuration\Config.xml")


                        ConfigDS.Tables("ConfigONo").Rows(0).Item("nextONo") = MES4.Main.dtConfigONo.Rows(0).Item("NextONo")

                        ConfigDS.WriteXml("Configuration\Config.xml")

                        Dim MaxDate As Date = CDate(Orders.Tables("OrderPos").Select("PlanedEnd > '" & Now & "'", "PlanedEnd DESC")(0).Item("PlanedEnd"))
                        ' The order is written with the old counter value captured in NextONo.
                        OrderHandling.WriteOrders(Orders, False, NextONo, Now, MaxDate, 0)

                        Dim N As Integer = 0
                        Dim Z As Integer = 0
                        Dim ActData As DataTable = Nothing
                        While N = 0
                            ' Same bounded poll for position 1 of the new order as in MNo 2 and 3.
                            ActData = db.SqlCommand("SELECT tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE tblOrderPos.ONo=" & NextONo & " AND tblOrderPos.OPos = 1 ;")
                            If ActData.Rows.Count > 0 Then
                                N = ActData.Rows.Count
                                Thread.Sleep(1)
                            End If
                            Z = Z + 1
                            If Z > 500 Then
                                Exit While
                            End If
                            Thread.Sleep(1)
                        End While
                        Dim n2 As Integer = 0
                        ' The header of the new position goes into SendBack on success; otherwise
                        ' a message box reports the failure.
                        If ActData.Rows.Count > 0 Then
                            For Each Rowz As DataRow In dtHeaderSend.Rows
                                Dim list As Byte() = Nothing
                                Dim Wert As String = Nothing
                                Try
                                    Rowz.Item("ParameterName").ToString()
                                    Wert = (ActData.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                    If Rowz.Item("Type") = 1 Then
                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                    ElseIf Rowz.Item("Type") = 2 Then
                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                    End If
                                Catch ex As Exception
                                    Wert = 0
                                    If Rowz.Item("Type") = 1 Then
                                        list = BitConverter.GetBytes(CType(Wert, Short))
                                    ElseIf Rowz.Item("Type") = 2 Then
                                        list = BitConverter.GetBytes(CType(Wert, Integer))
                                    End If
                                End Try

                                For j As Integer = 0 To list.Length - 1
                                    SendBack(n2 + j) = list(j)
                                Next j
                                n2 = n2 + list.Length
                            Next

                            bRefreshUI = True
                        Else
                            MsgBox("Error on Querry 101/4")
                        End If

                    Case 10

                        Try

                            ' Marks a task as started. ONo is the Int32 at header offset 16 and
                            ' OPos the Int16 at offset 20.
                            Dim ONo As Integer = BitConverter.ToInt32(data.Header, 16).ToString
                            Dim OPos As Integer = BitConverter.ToInt16(data.Header, 20).ToString

                            ' Stamps Start on the step that tblOrderPos currently points to for
                            ' this position.
                            db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[Start] = Now() WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")

                            Dim dt As DataTable = db.SqlCommand("SELECT State FROM tblOrder WHERE ONo = " & ONo.ToString)

                            ' dt_1 is the main position that this position's MainOPos points to.
                            Dim dt_1 As DataTable = db.SqlCommand("SELECT tblOrderPos_1.* FROM tblOrderPos INNER JOIN tblOrderPos AS tblOrderPos_1 ON (tblOrderPos.ONo = tblOrderPos_1.ONo) AND (tblOrderPos.MainOPos = tblOrderPos_1.OPos) WHERE (((tblOrderPos.OPos)=" & OPos & ") AND ((tblOrderPos.ONo)=" & ONo & "));")

                            ' An order still in the created state becomes State 1 with a start
                            ' time. Later starts do not touch the order again.
                            If dt.Rows.Count > 0 AndAlso dt.Rows(0).Item("State") = OrderState.created Then
                                db.SqlCommand("UPDATE tblOrder SET tblOrder.State = 1, tblOrder.Start = NOW() WHERE tblOrder.ONo= " & ONo.ToString)
                                bRefreshUI = True
                            End If
                            ' The main position is started only if it has no Start yet, so
                            ' repeated starts of its sub-positions keep the first time.
                            If dt_1.Rows.Count > 0 AndAlso dt_1.Rows(0).Item("Start").ToString = "" Then
                                db.SqlCommand("UPDATE tblOrderPos SET State = 1, Start = NOW() WHERE ONo= " & ONo & " AND OPos = " & dt_1.Rows(0).Item("OPos"))
                                bRefreshUI = True
                            End If
                        Catch ex As Exception
                            ' Any database error is shown in a message box. Nothing is returned.
                            MsgBox("Error: Message Task started" & vbNewLine & ex.Message)
                        End Try
                    Case 20

                        Try

                            ' Marks the current step as finished and moves the order position on.
                            ' ONo is at header offset 16, OPos at 20, and the carrier ID is the
                            ' Int16 at offset 30.
                            Dim ONo As Integer = BitConverter.ToInt32(data.Header, 16).ToString
                            Dim OPos As Integer = BitConverter.ToInt16(data.Header, 20).ToString
                            Dim CarrierID As Integer = BitConverter.ToInt16(data.Header, 30).ToString

                            ' Reads the step row matching the position's current StepNo. If none
                            ' exists, Rows(0) throws and the outer Catch ends the branch silently.
                            Dim dt1 As DataTable = db.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.StepNo)=[tblOrderPos]![StepNo]) AND ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")

                            ' A step that was never started is not finished or advanced. Only the
                            ' carrier and reply handling after this block runs.
                            If dt1.Rows(0).Item("Start").ToString <> "" Then
                                If ErrorState = 0 Then

                                    ' On success the position's error flag comes from the step's
                                    ' ErrorStep setting, not from the telegram.
                                    Dim bError As Boolean = dt1.Rows(0).Item("ErrorStep")
                                    ' A step with NewPNo above 0 also changes the position's part
                                    ' number, in the same statement that stamps End.
                                    If dt1.Rows(0).Item("NewPNo") > 0 Then
                                        db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[End] = Now(), tblOrderPos.PNo = [tblStep].[NewPNo] WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                                    Else
                                        db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[End] = Now() WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                                    End If

                                    bRefreshUI = True

                                    If dt1.Rows.Count Then
                                        ' Post-actions come from the step definition of the
                                        ' workplan. Its SqlWrite text is run after the step ends.
                                        Dim dt As DataTable = db.SqlCommand("Select tblStepDef.* FROM tblStepDef WHERE tblStepDef.WPNo = " & dt1.Rows(0).Item("WPNo") & " AND tblStepDef.StepNo =" & dt1.Rows(0).Item("StepNo"))
                                        If dt.Rows.Count > 0 Then
                                            Dim SqlWrite As String = ""
                                            Try
                                                ' A missing or null SqlWrite column leaves SqlWrite
                                                ' empty, and the whole action block is skipped.
                                                SqlWrite = dt.Rows(0).Item("SqlWrite")
                                            Catch ex As Exception

                                            End Try
                                            If Len(SqlWrite) > 0 Then
                                                Try
                                                    ' Fills the placeholders with this position's values
                                                    ' before the text is split into statements.
                                                    SqlWrite = SqlWrite.Replace("#ONo", ONo)
                                                    SqlWrite = SqlWrite.Replace("#OPos", OPos)
                                                    SqlWrite = SqlWrite.Replace("#StepNo", dt1.Rows(0).Item("StepNo"))
                                                    SqlWrite = SqlWrite.Replace("#ResourceID", dt1.Rows(0).Item("ResourceID"))
                                                    SqlWrite = SqlWrite.Replace("#WPNo", dt1.Rows(0).Item("WPNo"))
                                                    ' Each "#Parameter" plus a parameter number is
                                                    ' replaced by that step parameter's stored value,
                                                    ' for example "#Parameter2" by the value of
                                                    ' ParameterNo 2.
                                                    If SqlWrite.Contains("#Parameter") Then
                                                        Dim dt2 As DataTable = db.SqlCommand("SELECT tblStepParameter.ParameterNo, tblStepParameter.Parameter FROM tblStepParameter WHERE (((tblStepParameter.ONo)=" & ONo & ") AND ((tblStepParameter.OPos)=" & OPos & ") AND ((tblStepParameter.StepNo)=" & dt1.Rows(0).Item("StepNo") & "));")
                                                        For Each dr3 As DataRow In dt2.Rows
                                                            SqlWrite = SqlWrite.Replace("#Parameter" & dr3.Item("ParameterNo"), dr3.Item("Parameter"))
                                                        Next
                                                    End If

                                                    ' Statements are separated by ";" and run one at a
                                                    ' time. The text itself must not use ";" inside a
                                                    ' statement. Empty pieces, such as after a trailing
                                                    ' ";", are skipped.
                                                    Dim Sql_Actions As String() = SqlWrite.Split(";")
                                                    For i = 0 To Sql_Actions.Length - 1
                                                        If Len(Sql_Actions(i)) > 0 Then
                                                            ' A "moveBox(r1,b1,p1,r2,b2,p2)" statement moves a
                                                            ' buffer entry in code instead of running it as SQL.
                                                            If Sql_Actions(i).Contains("moveBox") Then
                                                                Dim startfkt As Integer = Sql_Actions(i).IndexOf("(")
                                                                Dim endfkt As Integer = Sql_Actions(i).IndexOf(")")

                                                                ' Mid is 1-based, so startfkt + 2 is the first
                                                                ' character after "(" and the length covers
                                                                ' everything up to ")". For "moveBox(1,2,3,4,5,6)",
                                                                ' "(" is at 7 and ")" at 19, giving Mid(s, 9, 11) =
                                                                ' "1,2,3,4,5,6".
                                                                Dim tmp As String() = Split(Mid(Sql_Actions(i), startfkt + 2, endfkt - startfkt - 1), ",")

                                                                Dim ResourceID1, BufNo1, BufPos1, ResourceID2, BufNo2, BufPos2 As Integer
                                                                ResourceID1 = tmp(0)
                                                                BufNo1 = tmp(1)
                                                                BufPos1 = tmp(2)
                                                                ResourceID2 = tmp(3)
                                                                BufNo2 = tmp(4)
                                                                BufPos2 = tmp(5)
                                                                ' Source resource, buffer and position, plus target
                                                                ' resource and buffer, must all be positive. The
                                                                ' target position is only used for non-FiFo targets.
                                                                If ResourceID1 > 0 And ResourceID2 > 0 And BufNo1 > 0 And BufPos1 > 0 And BufNo2 > 0 Then
                                                                    Dim BufferSource As DataTable = db.SqlCommand("SELECT tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.PalletID, tblBufferPos.BoxID, tblBufferPos.Type FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID1 & ") AND ((tblBufferPos.BufNo)=" & BufNo1 & ") AND ((tblBufferPos.BufPos)=" & BufPos1 & "));")
                                                                    Dim BufferTargetType As DataTable = db.SqlCommand("Select tblBuffer.Type FROM tblBuffer WHERE tblBuffer.ResourceId=" & ResourceID2 & " AND tblBuffer.BufNo=" & BufNo2)
                                                                    Dim BufTypeSource As Integer = 0
                                                                    Dim BufTypeTarget As Integer = 0
                                                                    If BufferSource.Rows.Count > 0 And BufferTargetType.Rows.Count > 0 Then
                                                                        BufTypeSource = BufferSource(0).Item("Type")
                                                                        BufTypeTarget = BufferTargetType(0).Item("Type")
                                                                    Else
                                                                        ' If the source position or the target buffer is
                                                                        ' missing, the method returns at once. The remaining
                                                                        ' statements, the step advance, the parts report and
                                                                        ' the reply header are all skipped.
                                                                        Return Back
                                                                    End If
                                                                    ' A FiFo target gets a new row appended after its
                                                                    ' highest position, or position 1 when it is empty.
                                                                    ' Any other target overwrites the given position in
                                                                    ' place.
                                                                    If BufTypeTarget = bufType.FiFo Then
                                                                        Dim MaxPosTarget As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID2 & ") AND ((tblBufferPos.BufNo)=" & BufNo2 & ")) ORDER BY tblBufferPos.BufPos DESC;")
                                                                        Dim BufPosTarget As Integer
                                                                        If MaxPosTarget.Rows.Count = 0 Then
                                                                            BufPosTarget = 1
                                                                        Else
                                                                            BufPosTarget = MaxPosTarget(0).Item("BufPos") + 1
                                                                        End If
                                                                        db.SqlCommand("INSERT INTO tblBufferPos(ResourceID, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, [TimeStamp], Type) VALUES (" & ResourceID2 & ", " & BufNo2 & ", " & BufPosTarget & ", " & BufferSource(0).Item("PNo") & ", " & BufferSource(0).Item("ONo") & ", " & BufferSource(0).Item("OPos") & ", " & BufferSource(0).Item("PalletID") & ", " & BufferSource(0).Item("BoxID") & ", now(), 2)")

                                                                        fct.EventBuf(db, ResourceID2, BufNo2, BufPosTarget)

                                                                    Else
                                                                        db.SqlCommand("UPDATE tblBufferPos SET tblBufferPos.PNo =" & BufferSource(0).Item("PNo") & ", tblBufferPos.ONo = " & BufferSource(0).Item("ONo") & ", tblBufferPos.OPos = " & BufferSource(0).Item("OPos") & ", tblBufferPos.[TimeStamp] = Now(), tblBufferPos.PalletID = " & BufferSource(0).Item("PalletID") & ", tblBufferPos.BoxID = " & BufferSource(0).Item("BoxID") & " WHERE (((tblBufferPos.ResourceId)=" & ResourceID2 & ") AND ((tblBufferPos.BufNo)=" & BufNo2 & ") AND ((tblBufferPos.BufPos)=" & BufPos2 & "));")

                                                                        fct.EventBuf(db, ResourceID2, BufNo2, BufPos2)
                                                                    End If

                                                                    ' A FiFo source has its row deleted and every later
                                                                    ' position moved up by one, so the queue stays
                                                                    ' numbered from 1 without gaps. Any other source
                                                                    ' keeps its row with part, order, pallet and box
                                                                    ' cleared.
                                                                    If BufTypeSource = bufType.FiFo Then


                                                                        db.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceId = " & ResourceID1 & " AND BufNo = " & BufNo1 & " AND BufPos = " & BufPos1)
                                                                        fct.EventBuf(db, ResourceID1, BufNo1, BufPos1)
                                                                        Dim dtBuf As DataTable = db.SqlCommand("Select tblBufferPos.BufPos FROM tblBufferPos WHERE ResourceId = " & ResourceID1 & " AND BufNo = " & BufNo1 & " AND BufPos > " & BufPos1)
                                                                        For Each Rowz As DataRow In dtBuf.Rows
                                                                            db.SqlCommand("UPDATE tblBufferPos SET Bufpos = " & Rowz.Item("BufPos") - 1 & " WHERE ResourceId = " & ResourceID1 & " AND BufNo = " & BufNo1 & " AND BufPos = " & Rowz.Item("BufPos"))
                                                                            fct.EventBuf(db, ResourceID1, BufNo1, Rowz.Item("BufPos") - 1)

                                                                        Next

                                                                    Else
                                                                        db.SqlCommand("UPDATE tblBufferPos SET tblBufferPos.PNo = 0, tblBufferPos.ONo = 0, tblBufferPos.OPos = 0, tblBufferPos.[TimeStamp] = Now(), tblBufferPos.PalletID = 0, tblBufferPos.BoxID = 0 WHERE (((tblBufferPos.ResourceId)=" & ResourceID1 & ") AND ((tblBufferPos.BufNo)=" & BufNo1 & ") AND ((tblBufferPos.BufPos)=" & BufPos1 & "));")

                                                                        fct.EventBuf(db, ResourceID1, BufNo1, BufPos1)
                                                                    End If
                                                                    bRefreshUI = True

                                                                End If
                                                            ElseIf Sql_Actions(i).Contains("#fillFifo") Then

                                                            Else
                                                                ' Any other statement goes to the database as
                                                                ' written. "#fillFifo" statements, the branch above,
                                                                ' do nothing here.
                                                                db.SqlCommand(Sql_Actions(i))

                                                            End If
                                                        End If
                                                    Next
                                                Catch ex As Exception
                                                    ' One failing statement stops the rest of the
                                                    ' SqlWrite list and shows its message. The step
                                                    ' advance below still runs.
                                                    MsgBox(ex.Message)
                                                End Try

                                            End If
                                        End If
                                        Dim NextStepNo As Integer = dt1.Rows(0).Item("NextStepNo")
                                        ' NextStepNo 0 means the last step is done. The position
                                        ' becomes State 100 with no step, resource or operation,
                                        ' and its End is stamped.
                                        If dt1.Rows(0).Item("NextStepNo") = 0 Then
                                            db.SqlCommand("UPDATE tblOrderPos Set tblOrderPos.StepNo = 0, tblOrderPos.End = NOW(), tblOrderPos.State = 100, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0, tblOrderPos.[Error] = " & bError & " WHERE ((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & ") ;")
                                            bRefreshUI = True
                                        Else
                                            ' Otherwise the position moves to its next step:
                                            ' StepNo, ResourceID and OpNo are copied from that
                                            ' step and State is set to 1. The nested SELECT reads
                                            ' NextStepNo of the step the position was on.
                                            db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep On (tblOrderPos.ONo = tblStep.ONo) And (tblOrderPos.OPos = tblStep.OPos) Set tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo], tblOrderPos.[Error] = " & bError & " WHERE (((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & ") And ((tblStep.StepNo)=(Select NextStepNo FROM tblStep WHERE ONo= " & ONo & " And OPos =  " & OPos & " And StepNo = tblOrderPos.StepNo)));")

                                            ' Checks whether the new current step is operation
                                            ' 1110 and, if so, reads its parameter 1.
                                            Dim dt2 As DataTable = db.SqlCommand("Select tblStepParameter.Parameter FROM tblOrderPos INNER JOIN tblStepParameter On (tblOrderPos.OPos = tblStepParameter.OPos) And (tblOrderPos.ONo = tblStepParameter.ONo) And (tblOrderPos.StepNo = tblStepParameter.StepNo) WHERE (((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & ") And ((tblOrderPos.OpNo)=1110) And ((tblStepParameter.ParameterNo)=1));")


                                            ' When that parameter equals PalletType_Order.dark,
                                            ' the position is advanced once more, skipping that
                                            ' step.
                                            If dt2.Rows.Count > 0 AndAlso dt2.Rows(0).Item("Parameter") = PalletType_Order.dark Then

                                                db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep On (tblOrderPos.ONo = tblStep.ONo) And (tblOrderPos.OPos = tblStep.OPos) Set tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & ") And ((tblStep.StepNo)=(Select NextStepNo FROM tblStep WHERE ONo= " & ONo & " And OPos =  " & OPos & " And StepNo = tblOrderPos.StepNo)));")

                                            End If
                                            bRefreshUI = True
                                        End If
                                    End If

                                    ' Every successful finish logs a parts-report row with error 0
                                    ' for the sender.
                                    db.SqlCommand("INSERT INTO tblPartsReport ([ResourceID], [TimeStamp], [PNo], [ErrorID]) VALUES (" & ID & ", NOW(), 0, 0)")
                                    bRefreshUI = True

                                Else
                                    'ErrorState =1 , End current Step
                                    db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep On (tblOrderPos.StepNo = tblStep.StepNo) And (tblOrderPos.ONo = tblStep.ONo) And (tblOrderPos.OPos = tblStep.OPos) Set tblStep.[End] = Now() WHERE (((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & "));")
                                    ' With a nonzero ErrorState the step is ended and the position
                                    ' either ends with State 99 or jumps to the step's
                                    ' ErrorStepNo. The error flag is set in both cases.
                                    bRefreshUI = True
                                    Dim bError As Boolean = True
                                    Dim NextErrorStepNo As Integer = dt1.Rows(0).Item("ErrorStepNo")
                                    ' ErrorStepNo 0 means there is no recovery step, so the
                                    ' position stops in State 99.
                                    If dt1.Rows(0).Item("ErrorStepNo") = 0 Then
                                        db.SqlCommand("UPDATE tblOrderPos Set tblOrderPos.StepNo = 0, tblOrderPos.State = 99, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0, tblOrderPos.End = NOW(), tblOrderPos.[Error] = " & bError & " WHERE ((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & ") ;")
                                        bRefreshUI = True
                                    Else
                                        db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep On (tblOrderPos.ONo = tblStep.ONo) And (tblOrderPos.OPos = tblStep.OPos) Set tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo], tblOrderPos.[Error] = " & bError & " WHERE (((tblOrderPos.ONo)=" & ONo & ") And ((tblOrderPos.OPos)=" & OPos & ") And ((tblStep.StepNo)=" & dt1.Rows(0).Item("ErrorStepNo") & "));")
                                        bRefreshUI = True
                                    End If
                                    ' The failing finish logs a parts-report row carrying the
                                    ' reported ErrorState.
                                    db.SqlCommand("INSERT INTO tblPartsReport ([ResourceID], [TimeStamp], [PNo], [ErrorID]) VALUES (" & ID & ", NOW(), 0, " & ErrorState & ")")
                                End If

                                ' When no position of the order remains below State 90, the order
                                ' is complete. It gets State 100 and is moved to the tblFin*
                                ' tables.
                                If db.SqlCommand("Select * FROM tblOrderPos WHERE State < 90 And ONo=" & ONo & ";").Rows.Count = 0 Then
                                    db.SqlCommand("UPDATE tblOrder Set tblOrder.State = 100, tblOrder.End = NOW() WHERE tblOrder.ONo=" & ONo)
                                    bRefreshUI = True

                                    ' Earlier archive rows for this ONo are removed first so the
                                    ' copy below starts clean.
                                    db.SqlCommand("DELETE FROM tblFinOrder WHERE ONo=" & ONo)
                                    db.SqlCommand("DELETE FROM tblFinOrderPos WHERE ONo=" & ONo)
                                    db.SqlCommand("DELETE FROM tblFinStepParameter WHERE ONo=" & ONo)
                                    db.SqlCommand("DELETE FROM tblFinStep WHERE ONo=" & ONo)
                                    Try
                                        ' The archive copies run inside their own Try. If one
                                        ' fails, a message box shows it, and the live rows are
                                        ' still deleted below.
                                        db.SqlCommand("Insert Into tblFinOrder (ONo) Select * FROM tblOrder WHERE ONo=" & ONo)
                                        db.SqlCommand("Insert Into tblFinOrderPos (ONo) Select * FROM tblOrderPos WHERE ONo=" & ONo)
                                        db.SqlCommand("Insert Into tblFinStep (ONo) Select * FROM tblStep WHERE ONo=" & ONo)
                                        db.SqlCommand("Insert Into tblFinStepParameter (ONo) Select * FROM tblStepParameter WHERE ONo=" & ONo)
                                    Catch ex As Exception
                                        MsgBox("Error On Finish Order" & vbNewLine & ex.Message)
                                    End Try
                                    db.SqlCommand("DELETE FROM tblOrder WHERE ONo=" & ONo)
                                    db.SqlCommand("DELETE FROM tblOrderPos WHERE ONo=" & ONo)
                                    db.SqlCommand("DELETE FROM tblStepParameter WHERE ONo=" & ONo)
                                    db.SqlCommand("DELETE FROM tblStep WHERE ONo=" & ONo)

                                    bRefreshUI = True

                                End If
                            End If


                            ' Re-reads the position. It counts as still active only while its
                            ' State is below 90.
                            Dim dtNext As DataTable = db.SqlCommand("Select tblOrderPos.StepNo, tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.PNo FROM tblOrder INNER JOIN tblOrderPos On tblOrder.ONo = tblOrderPos.ONo WHERE tblOrderPos.ONo=" & ONo & " And tblOrderPos.OPos =" & OPos & " AND ((tblOrderPos.State)<90) ;")
                            Dim n2 As Integer = 0



                            If dtNext.Rows.Count > 0 Then
                                ' With a carrier ID, any carrier already showing this position is
                                ' refreshed, and the reporting carrier is then set to it with the
                                ' current part number. A carrier ID of 0 only touches a carrier
                                ' whose ID is 0.
                                If CarrierID > 0 Then
                                    Dim Sqlcommand As String = "UPDATE tblCarrier Set ONo =" & ONo & ", OPos = " & OPos & ", PNo = " & dtNext.Rows(0).Item("PNo") & " WHERE ONo =" & ONo & " And OPos =" & OPos
                                    db.SqlCommand(Sqlcommand)

                                    Dim Sqlcommand2 As String = "UPDATE tblCarrier Set ONo =" & ONo & ", OPos = " & OPos & ", PNo = " & dtNext.Rows(0).Item("PNo") & " WHERE CarrierID=" & CarrierID
                                    db.SqlCommand(Sqlcommand2)
                                Else
                                    Dim Sqlcommand As String = "UPDATE tblCarrier Set ONo =0, OPos = 0, PNo = 0 WHERE CarrierID=" & CarrierID

                                    db.SqlCommand(Sqlcommand)
                                End If
                                ' While the position is active, its next-step header is packed
                                ' into SendBack for the station.
                                For Each Rowz As DataRow In dtHeaderSend.Rows
                                    Dim list As Byte() = Nothing
                                    Dim Wert As String = Nothing
                                    Try
                                        Rowz.Item("ParameterName").ToString()
                                        Wert = (dtNext.Rows(0).Item(Rowz.Item("ParameterName"))).ToString()
                                        If Rowz.Item("Type") = 1 Then
                                            list = BitConverter.GetBytes(CType(Wert, Short))
                                        ElseIf Rowz.Item("Type") = 2 Then
                                            list = BitConverter.GetBytes(CType(Wert, Integer))
                                        End If
                                    Catch ex As Exception
                                        Wert = 0
                                        If Rowz.Item("Type") = 1 Then
                                            list = BitConverter.GetBytes(CType(Wert, Short))
                                        ElseIf Rowz.Item("Type") = 2 Then
                                            list = BitConverter.GetBytes(CType(Wert, Integer))
                                        End If
                                    End Try

                                    For j As Integer = 0 To list.Length - 1
                                        SendBack(n2 + j) = list(j)
                                    Next j
                                    n2 = n2 + list.Length
                                Next
                            Else

                                ' A finished or aborted position clears the reporting carrier.
                                Dim Sqlcommand As String = "UPDATE tblCarrier SET ONo =0, OPos = 0, PNo = 0 WHERE CarrierID=" & CarrierID
                                db.SqlCommand(Sqlcommand)
                            End If

                        Catch ex As Exception

                        End Try

                    Case 21
                        Try
                            ' Aborts a position: its current step ends and the position stops in
                            ' State 99, with the error flag set when ErrorState is above 0.
                            Dim ONo As Integer = BitConverter.ToInt32(data.Header, 16).ToString
                            Dim OPos As Integer = BitConverter.ToInt16(data.Header, 20).ToString
                            db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[End] = Now() WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                            bRefreshUI = True

                            Dim bError As Boolean = False
                            If ErrorState > 0 Then bError = True
                            db.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = 0, tblOrderPos.State = 99, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0, tblOrderPos.End = NOW(), tblOrderPos.[Error] = " & bError & " WHERE ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") ;")


                            ' The same completion check as MNo 20: with no position below State 90
                            ' left, the order is closed, copied to the tblFin* tables and removed
                            ' from the live tables.
                            If db.SqlCommand("Select * FROM tblOrderPos WHERE State < 90 AND ONo=" & ONo & ";").Rows.Count = 0 Then
                                db.SqlCommand("UPDATE tblOrder SET tblOrder.State = 100, tblOrder.End = NOW() WHERE tblOrder.ONo=" & ONo)
                                bRefreshUI = True
                                Try
                                    db.SqlCommand("Insert Into tblFinOrder (ONo) Select * FROM tblOrder WHERE ONo=" & ONo)
                                    db.SqlCommand("Insert Into tblFinOrderPos (ONo) Select * FROM tblOrderPos WHERE ONo=" & ONo)
                                    db.SqlCommand("Insert Into tblFinStep (ONo) Select * FROM tblStep WHERE ONo=" & ONo)
                                    db.SqlCommand("Insert Into tblFinStepParameter (ONo) Select * FROM tblStepParameter WHERE ONo=" & ONo)
                                Catch ex As Exception
                                    MsgBox("Error on Finish Order" & vbNewLine & ex.Message)
                                End Try
                                db.SqlCommand("DELETE FROM tblOrder WHERE ONo=" & ONo)
                                db.SqlCommand("DELETE FROM tblOrderPos WHERE ONo=" & ONo)
                                db.SqlCommand("DELETE FROM tblStepParameter WHERE ONo=" & ONo)
                                db.SqlCommand("DELETE FROM tblStep WHERE ONo=" & ONo)
                                bRefreshUI = True

                            End If


                        Catch ex As Exception

                        End Try

                End Select
            Case 110
                Select Case MNo
                    Case 1
                        Try
                            Dim values() As Byte = Nothing
                            ' Data carries four Int16 values: the new route start and end, then
                            ' the shunt start and end, at offsets 0, 2, 4 and 6.
                            Dim NewFrom As Integer = BitConverter.ToInt16(data.Data, 0).ToString
                            Dim NewTo As Integer = BitConverter.ToInt16(data.Data, 2).ToString
                            Dim shuntFrom As Integer = BitConverter.ToInt16(data.Data, 4).ToString
                            Dim shuntTo As Integer = BitConverter.ToInt16(data.Data, 6).ToString
                            ' The ShuntId found by SearchTopologie is returned as a two-byte
                            ' Short. Any failure is swallowed and leaves the reply empty.
                            values = BitConverter.GetBytes(CShort(SearchTopologie(NewFrom, NewTo, shuntFrom, shuntTo).ShuntId))
                            Back.Data = values
                            Back.existent = True
                        Catch ex As Exception

                        End Try
                End Select
            Case 151
                Select Case MNo
                    Case 1

                        Try
                            ' Appends a part to a FiFo buffer. Resource is at header offset 14,
                            ' buffer 26, order 16/20, part number 36 (Int32), and carrier 32 and
                            ' CNo 48 go into PalletID and BoxID.
                            Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 14).ToString
                            Dim BufNo As Integer = BitConverter.ToInt16(data.Header, 26).ToString
                            Dim ONo As Integer = BitConverter.ToInt32(data.Header, 16).ToString
                            Dim OPos As Integer = BitConverter.ToInt16(data.Header, 20).ToString
                            Dim PNo As Integer = BitConverter.ToInt32(data.Header, 36).ToString
                            Dim Carrier As Integer = BitConverter.ToInt16(data.Header, 32).ToString
                            Dim CNo As Integer = BitConverter.ToInt16(data.Header, 48).ToString

                            Dim dtBufType As DataTable = db.SqlCommand("SELECT tblBuffer.Type FROM tblBuffer WHERE tblBuffer.ResourceId=" & ResourceID & " AND tblBuffer.BufNo=" & BufNo)
                            If dtBufType.Rows.Count > 0 Then
                                ' Only FiFo buffers accept the append. Any other buffer type, or
                                ' an unknown buffer, changes nothing.
                                If dtBufType.Rows(0).Item("Type") = bufType.FiFo Then
                                    Dim MaxPos As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID & ") AND ((tblBufferPos.BufNo)=" & BufNo & ")) ORDER BY tblBufferPos.BufPos DESC;")
                                    Dim BufPos As Integer
                                    ' The new entry goes after the highest position, or to
                                    ' position 1 in an empty buffer. For example, positions 1 to 3
                                    ' give BufPos 4.
                                    If MaxPos.Rows.Count = 0 Then
                                        BufPos = 1
                                    Else
                                        BufPos = MaxPos(0).Item("BufPos") + 1
                                    End If

                                    db.SqlCommand("INSERT INTO tblBufferPos(ResourceID, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, [TimeStamp], Type) VALUES (" & ResourceID & ", " & BufNo & ", " & BufPos & ", " & PNo & ", " & ONo & ", " & OPos & ", " & Carrier & ", " & CNo & ", now(), 2)")


                                    bRefreshUI = True
                                    fct.EventBuf(db, ResourceID, BufNo, BufPos)
                                End If
                            End If

                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try

                    Case 2

                        Try
                            ' Removes one position from a buffer and closes the gap: the position
                            ' is at header offset 28, and every higher position is lowered by one
                            ' with an event sent for its new number.
                            Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 14).ToString
                            Dim BufNo As Integer = BitConverter.ToInt16(data.Header, 26).ToString
                            Dim BufPos1 As Integer = BitConverter.ToInt16(data.Header, 28).ToString

                            db.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceId = " & ResourceID & " AND BufNo = " & BufNo & " AND BufPos = " & BufPos1)
                            fct.EventBuf(db, ResourceID, BufNo, BufPos1)
                            Dim dtBuf As DataTable = db.SqlCommand("Select tblBufferPos.BufPos FROM tblBufferPos WHERE ResourceId = " & ResourceID & " AND BufNo = " & BufNo & " AND BufPos > " & BufPos1)
                            For Each Rowz As DataRow In dtBuf.Rows
                                db.SqlCommand("UPDATE tblBufferPos SET Bufpos = " & Rowz.Item("BufPos") - 1 & " WHERE ResourceId = " & ResourceID & " AND BufNo = " & BufNo & " AND BufPos = " & Rowz.Item("BufPos"))
                                fct.EventBuf(db, ResourceID, BufNo, Rowz.Item("BufPos") - 1)
                            Next
                            bRefreshUI = True
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    Case 5
                        Try
                            Dim ResourceID1, BufNo1, BufPos1, ResourceID2, BufNo2, BufPos2 As Integer
                            ' Data carries six Int16 values: source resource, buffer and position,
                            ' then target resource, buffer and position.
                            ResourceID1 = BitConverter.ToInt16(data.Data, 0).ToString
                            BufNo1 = BitConverter.ToInt16(data.Data, 2).ToString
                            BufPos1 = BitConverter.ToInt16(data.Data, 4).ToString
                            ResourceID2 = BitConverter.ToInt16(data.Data, 6).ToString
                            BufNo2 = BitConverter.ToInt16(data.Data, 8).ToString
                            BufPos2 = BitConverter.ToInt16(data.Data, 10).ToString
                            ' Same move rules as moveBox in MNo 20 of class 101. The difference is
                            ' that a missing source or target here returns before anything
                            ' changes.
                            If ResourceID1 > 0 And ResourceID2 > 0 And BufNo1 > 0 And BufPos1 > 0 And BufNo2 > 0 Then

                                Dim BufferSource As DataTable = db.SqlCommand("SELECT tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.PalletID, tblBufferPos.BoxID, tblBufferPos.Type FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID1 & ") AND ((tblBufferPos.BufNo)=" & BufNo1 & ") AND ((tblBufferPos.BufPos)=" & BufPos1 & "));")
                                Dim BufferTargetType As DataTable = db.SqlCommand("Select tblBuffer.Type FROM tblBuffer WHERE tblBuffer.ResourceId=" & ResourceID2 & " AND tblBuffer.BufNo=" & BufNo2)
                                Dim BufTypeSource As Integer = 0
                                Dim BufTypeTarget As Integer = 0
                                If BufferSource.Rows.Count > 0 And BufferTargetType.Rows.Count > 0 Then
                                    BufTypeSource = BufferSource(0).Item("Type")
                                    BufTypeTarget = BufferTargetType(0).Item("Type")
                                Else
                                    Return Back
                                End If

                                If BufTypeTarget = bufType.FiFo Then


                                    Dim MaxPosTarget As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & ResourceID2 & ") AND ((tblBufferPos.BufNo)=" & BufNo2 & ")) ORDER BY tblBufferPos.BufPos DESC;")
                                    Dim BufPosTarget As Integer
                                    If MaxPosTarget.Rows.Count = 0 Then
                                        BufPosTarget = 1
                                    Else
                                        BufPosTarget = MaxPosTarget(0).Item("BufPos") + 1
                                    End If
                                    db.SqlCommand("INSERT INTO tblBufferPos(ResourceID, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, [TimeStamp], Type) VALUES (" & ResourceID2 & ", " & BufNo2 & ", " & BufPosTarget & ", " & BufferSource(0).Item("PNo") & ", " & BufferSource(0).Item("ONo") & ", " & BufferSource(0).Item("OPos") & ", " & BufferSource(0).Item("PalletID") & ", " & BufferSource(0).Item("BoxID") & ", now(), 2)")

                                    fct.EventBuf(db, ResourceID2, BufNo2, BufPosTarget)

                                Else
                                    db.SqlCommand("UPDATE tblBufferPos SET tblBufferPos.PNo =" & BufferSource(0).Item("PNo") & ", tblBufferPos.ONo = " & BufferSource(0).Item("ONo") & ", tblBufferPos.OPos = " & BufferSource(0).Item("OPos") & ", tblBufferPos.[TimeStamp] = Now(), tblBufferPos.PalletID = " & BufferSource(0).Item("PalletID") & ", tblBufferPos.BoxID = " & BufferSource(0).Item("BoxID") & " WHERE (((tblBufferPos.ResourceId)=" & ResourceID2 & ") AND ((tblBufferPos.BufNo)=" & BufNo2 & ") AND ((tblBufferPos.BufPos)=" & BufPos2 & "));")

                                    fct.EventBuf(db, ResourceID2, BufNo2, BufPos2)
                                End If

                                If BufTypeSource = bufType.FiFo Then


                                    db.SqlCommand("DELETE * FROM tblBufferPos WHERE ResourceId = " & ResourceID1 & " AND BufNo = " & BufNo1 & " AND BufPos = " & BufPos1)
                                    fct.EventBuf(db, ResourceID1, BufNo1, BufPos1)
                                    Dim dtBuf As DataTable = db.SqlCommand("Select tblBufferPos.BufPos FROM tblBufferPos WHERE ResourceId = " & ResourceID1 & " AND BufNo = " & BufNo1 & " AND BufPos > " & BufPos1)
                                    For Each Rowz As DataRow In dtBuf.Rows
                                        db.SqlCommand("UPDATE tblBufferPos SET Bufpos = " & Rowz.Item("BufPos") - 1 & " WHERE ResourceId = " & ResourceID1 & " AND BufNo = " & BufNo1 & " AND BufPos = " & Rowz.Item("BufPos"))
                                        fct.EventBuf(db, ResourceID1, BufNo1, Rowz.Item("BufPos") - 1)

                                    Next

                                Else
                                    db.SqlCommand("UPDATE tblBufferPos SET tblBufferPos.PNo = 0, tblBufferPos.ONo = 0, tblBufferPos.OPos = 0, tblBufferPos.[TimeStamp] = Now(), tblBufferPos.PalletID = 0, tblBufferPos.BoxID = 0 WHERE (((tblBufferPos.ResourceId)=" & ResourceID1 & ") AND ((tblBufferPos.BufNo)=" & BufNo1 & ") AND ((tblBufferPos.BufPos)=" & BufPos1 & "));")

                                    fct.EventBuf(db, ResourceID1, BufNo1, BufPos1)
                                End If
                                bRefreshUI = True

                            End If
                        Catch ex As Exception
                            MsgBox("Test" & ex.Message)
                        End Try

                    Case 50
                        ' Mirrors the sub-positions of a main order position onto carrier
                        ' positions. ONo is at header offset 16, OPos at 20, CNo at 36 (Int32),
                        ' and the carrier at 32.
                        Dim ONo As Integer = BitConverter.ToInt32(data.Header, 16).ToString
                        Dim OPos As Integer = BitConverter.ToInt16(data.Header, 20).ToString
                        Dim CNo As Integer = BitConverter.ToInt32(data.Header, 36).ToString
                        Dim Carrier As Integer = BitConverter.ToInt16(data.Header, 32).ToString
                        Dim dtCarrier As DataTable
                        If ONo > 0 And OPos > 0 And CNo > 0 Then
                            dtCarrier = db.SqlCommand("SELECT tblOrderPos.ONo, tblOrderPos.MainOPos, tblOrderPos.* FROM tblOrderPos WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.MainOPos)=" & OPos & ")) ORDER BY tblOrderPos.OPos;")
                            If dtCarrier.Rows.Count > 0 Then
                                For Each Rowz As DataRow In dtCarrier.Rows

                                    ' The pallet position is the sub-position number minus OPos *
                                    ' 100. For example, main OPos 3 with sub-position 302 lands on
                                    ' pallet position 2.
                                    Dim OPos_Carrier As Integer = Rowz.Item("OPos") - (OPos * 100)
                                    db.SqlCommand("UPDATE tblPalletPos SET tblPalletPos.ONo = " & Rowz.Item("ONo") & ", tblPalletPos.OPos = " & Rowz.Item("OPos") & ", tblPalletPos.PNo = " & Rowz.Item("PNo") & " WHERE (((tblPalletPos.PalletPNo)=21) AND ((tblPalletPos.PalletID)=" & Carrier & ") AND ((tblPalletPos.PalletPos)=" & OPos_Carrier & "));")
                                Next
                            End If
                        ElseIf ONo = 0 And OPos = 0 And CNo = 0 Then
                            db.SqlCommand("UPDATE tblPalletPos SET tblPalletPos.ONo = 0, tblPalletPos.OPos = 0, tblPalletPos.PNo = 0 WHERE (((tblPalletPos.PalletPNo)=21) AND ((tblPalletPos.PalletID)=" & Carrier & "));")
                        End If

                        bRefreshUI = True
                    Case Else

                        ' Any other MNo re-sends buffer events. A nonzero position sends one
                        ' event. Position 0 sends one event for each position from 1 up to the
                        ' number of rows in that buffer.
                        Dim ResourceID As Integer = BitConverter.ToInt16(data.Header, 14).ToString
                        Dim BufNo As Integer = BitConverter.ToInt16(data.Header, 26).ToString
                        Dim BufPos As Integer = BitConverter.ToInt16(data.Header, 28).ToString
                        If ResourceID <> 0 And BufNo <> 0 Then
                            If BufPos <> 0 Then
                                Try
                                    fct.EventBuf(db, ResourceID, BufNo, BufPos)
                                Catch ex As Exception

                                End Try
                            Else
                                ' Counts the buffer's rows. The count is taken as the highest
                                ' position, so positions are assumed to be numbered 1 to N.
                                Dim dtBuf As DataTable = db.SqlCommand("SELECT Count(tblBufferPos.BufPos) AS Fields FROM tblBufferPos GROUP BY tblBufferPos.BufNo, tblBufferPos.ResourceId HAVING (((tblBufferPos.BufNo)=" & BufNo & ") AND ((tblBufferPos.ResourceId)=" & ResourceID & "));")
                                If dtBuf.Rows.Count > 0 Then
                                    For i = 0 To dtBuf(0).Item("Fields") - 1
                                        fct.EventBuf(db, ResourceID, BufNo, i + 1)
                                    Next


                                End If
                            End If
                        End If
                End Select

            Case 200
                Select Case MNo
                    Case 21
                        ' Builds AGV transport jobs. counter is a class-level field reset here.
                        ' The request count at header offset 46 is raised to 1 if not positive,
                        ' and each job takes 16 bytes.
                        counter = 0
                        Dim anzTel As Integer = BitConverter.ToInt16(data.Header, 46).ToString
                        If anzTel <= 0 Then anzTel = 1
                        Dim list As Byte() = New Byte(16 * anzTel - 1) {}
                        ' Sources are occupied front positions (BufPos 1). They come from type 12
                        ' buffers whose part is due at another resource, or from any type 10
                        ' buffer. The oldest entries by TimeStamp come first.
                        Dim Query As String = "SELECT tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos, tblOrderPos.WPNo, tblOrderPos.OpNo, tblOrderPos.MainOPos, tblOrderPos.ResourceID AS TargetID, tblOrderPos.StepNo, tblBufferPos.ResourceID, tblBuffer.BeltNo, tblBufferPos.BufPos, tblBufferPos.BufNo, tblBufferPos.BoxID FROM tblBuffer INNER JOIN (tblOrderPos RIGHT JOIN tblBufferPos ON (tblOrderPos.ONo = tblBufferPos.ONo) AND (tblOrderPos.OPos = tblBufferPos.OPos)) ON (tblBuffer.ResourceId = tblBufferPos.ResourceId) AND (tblBuffer.BufNo = tblBufferPos.BufNo) WHERE (((tblBufferPos.PNo)>0) AND ((tblOrderPos.ResourceID)<>[tblBufferPos].[ResourceID]) AND ((tblBufferPos.BufPos)=1) AND ((tblBuffer.Type)=12)) OR (((tblBufferPos.PNo)>0) AND ((tblBufferPos.BufPos)=1) AND ((tblBuffer.Type)=10)) ORDER BY tblBufferPos.TimeStamp;"

                        Dim dt As DataTable = db.SqlCommand(Query)
                        Dim counter2 As Integer = 0

                        For Each dr As DataRow In dt.Rows
                            ' Stops before the array would overflow. With one requested job, the
                            ' limit is 15, so the loop ends after the first record sets counter2
                            ' to 16.
                            If counter2 >= 16 * anzTel - 1 Then Exit For
                            If dr.Item("TargetID") > 0 Then
                                ' Free front positions of type 11 or 12 buffers that have no zone
                                ' or whose zone group includes the source part number.
                                Dim dtX1 As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceID, tblBufferPos.BufPos, tblBufferPos.BufNo, tblBuffer.BeltNo, tblBufferPos.Zone, tblBufferPos.BoxID FROM tblPNoGroup RIGHT JOIN (tblBuffer INNER JOIN tblBufferPos ON (tblBuffer.BufNo = tblBufferPos.BufNo) AND (tblBuffer.ResourceId = tblBufferPos.ResourceId)) ON tblPNoGroup.Id = tblBufferPos.Zone WHERE (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.Zone)=0) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=11)) OR (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=11) AND ((tblPNoGroup.PNo)=" & dr.Item("PNo") & ")) OR (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.Zone)=0) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=12)) OR (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=12) AND ((tblPNoGroup.PNo)=" & dr.Item("PNo") & "));")
                                ' A free front position at the part's target resource is
                                ' preferred. Otherwise SearchTopologieToAgvDocking picks a target
                                ' from the same candidate list.
                                Dim FifoTargets() As DataRow = dtX1.Select("ResourceID = " & dr.Item("TargetID"))

                                If FifoTargets.Count > 0 Then
                                    ' Each job is eight two-byte fields: source resource, buffer,
                                    ' position and belt, then target resource, buffer, position
                                    ' and belt. Only the first two bytes of each BitConverter
                                    ' encoding are copied.
                                    Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                    list(counter2 + 0) = values(0)
                                    list(counter2 + 1) = values(1)
                                    values = BitConverter.GetBytes(dr.Item("BufNo"))
                                    list(counter2 + 2) = values(0)
                                    list(counter2 + 3) = values(1)
                                    values = BitConverter.GetBytes(dr.Item("BufPos"))
                                    list(counter2 + 4) = values(0)
                                    list(counter2 + 5) = values(1)
                                    values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                    list(counter2 + 6) = values(0)
                                    list(counter2 + 7) = values(1)

                                    values = BitConverter.GetBytes(FifoTargets(0).Item("ResourceID"))
                                    list(counter2 + 8) = values(0)
                                    list(counter2 + 9) = values(1)
                                    values = BitConverter.GetBytes(FifoTargets(0).Item("BufNo"))
                                    list(counter2 + 10) = values(0)
                                    list(counter2 + 11) = values(1)
                                    values = BitConverter.GetBytes(FifoTargets(0).Item("BufPos"))
                                    list(counter2 + 12) = values(0)
                                    list(counter2 + 13) = values(1)
                                    values = BitConverter.GetBytes(FifoTargets(0).Item("BeltNo"))
                                    list(counter2 + 14) = values(0)
                                    list(counter2 + 15) = values(1)

                                Else
                                    Dim Target As TargetAGVTopologie
                                    Target = SearchTopologieToAgvDocking(dr.Item("TargetID"), dtX1, 1)

                                    ' A target found on the source's own resource is treated as no
                                    ' target, and the target fields are sent as zeros.
                                    If Target.bTargetFound And Not dr.Item("ResourceID") = Target.TargetId Then
                                        Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                        list(counter2 + 0) = values(0)
                                        list(counter2 + 1) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BufNo"))
                                        list(counter2 + 2) = values(0)
                                        list(counter2 + 3) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BufPos"))
                                        list(counter2 + 4) = values(0)
                                        list(counter2 + 5) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                        list(counter2 + 6) = values(0)
                                        list(counter2 + 7) = values(1)

                                        values = BitConverter.GetBytes(Target.TargetId)
                                        list(counter2 + 8) = values(0)
                                        list(counter2 + 9) = values(1)
                                        values = BitConverter.GetBytes(Target.TargetBufNo)
                                        list(counter2 + 10) = values(0)
                                        list(counter2 + 11) = values(1)
                                        values = BitConverter.GetBytes(Target.TargetBufPos)
                                        list(counter2 + 12) = values(0)
                                        list(counter2 + 13) = values(1)
                                        values = BitConverter.GetBytes(Target.TargetBeltNo)
                                        list(counter2 + 14) = values(0)
                                        list(counter2 + 15) = values(1)

                                    Else
                                        Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                        list(counter2 + 0) = values(0)
                                        list(counter2 + 1) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BufNo"))
                                        list(counter2 + 2) = values(0)
                                        list(counter2 + 3) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BufPos"))
                                        list(counter2 + 4) = values(0)
                                        list(counter2 + 5) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                        list(counter2 + 6) = values(0)
                                        list(counter2 + 7) = values(1)

                                        values = BitConverter.GetBytes(0)
                                        list(counter2 + 8) = values(0)
                                        list(counter2 + 9) = values(1)
                                        values = BitConverter.GetBytes(0)
                                        list(counter2 + 10) = values(0)
                                        list(counter2 + 11) = values(1)
                                        values = BitConverter.GetBytes(0)
                                        list(counter2 + 12) = values(0)
                                        list(counter2 + 13) = values(1)
                                        values = BitConverter.GetBytes(0)
                                        list(counter2 + 14) = values(0)
                                        list(counter2 + 15) = values(1)

                                    End If
                                End If


                            ElseIf dr.Item("BoxID") > 0 Then


                                ' Box entries are routed to the resource of the box's
                                ' earliest-planned order position.
                                Dim QueryX As String = "SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.PlanedStart, tblOrderPos.StepNo, tblOrderPos.MainOPos, tblOrderPos.ResourceID, tblOrderPos.PNo, tblOrderPos.subOrderBlocked FROM tblBoxPos INNER JOIN tblOrderPos ON (tblBoxPos.OPos = tblOrderPos.OPos) AND (tblBoxPos.ONo = tblOrderPos.ONo) WHERE (((tblBoxPos.BoxPNo)= " & dr.Item("PNo") & " ) AND ((tblBoxPos.BoxId)=" & dr.Item("BoxID") & " )) ORDER BY tblOrderPos.PlanedStart;"
                                Dim dtBox As DataTable = db.SqlCommand(QueryX)
                                ' When the box has no order positions, this 16-byte slot keeps its
                                ' zero bytes, yet counter2 still advances past it.
                                If dtBox.Rows.Count > 0 Then
                                    Dim dtX1 As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceID, tblBufferPos.BufPos, tblBufferPos.BufNo, tblBuffer.BeltNo, tblBufferPos.Zone, tblBufferPos.BoxID FROM tblPNoGroup RIGHT JOIN (tblBuffer INNER JOIN tblBufferPos ON (tblBuffer.BufNo = tblBufferPos.BufNo) AND (tblBuffer.ResourceId = tblBufferPos.ResourceId)) ON tblPNoGroup.Id = tblBufferPos.Zone WHERE (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.Zone)=0) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=11)) OR (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=11) AND ((tblPNoGroup.PNo)=" & dr.Item("PNo") & ")) OR (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.Zone)=0) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=12)) OR (((tblBufferPos.BufPos)=1) AND ((tblBufferPos.PNo)=0) AND ((tblBuffer.Type)=12) AND ((tblPNoGroup.PNo)=" & dr.Item("PNo") & "));")

                                    Dim FifoTargets() As DataRow = dtX1.Select("ResourceID = " & dtBox.Rows(0).Item("ResourceID"))

                                    If FifoTargets.Count > 0 Then
                                        Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                        list(counter2 + 0) = values(0)
                                        list(counter2 + 1) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BufNo"))
                                        list(counter2 + 2) = values(0)
                                        list(counter2 + 3) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BufPos"))
                                        list(counter2 + 4) = values(0)
                                        list(counter2 + 5) = values(1)
                                        values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                        list(counter2 + 6) = values(0)
                                        list(counter2 + 7) = values(1)

                                        values = BitConverter.GetBytes(FifoTargets(0).Item("ResourceID"))
                                        list(counter2 + 8) = values(0)
                                        list(counter2 + 9) = values(1)
                                        values = BitConverter.GetBytes(FifoTargets(0).Item("BufNo"))
                                        list(counter2 + 10) = values(0)
                                        list(counter2 + 11) = values(1)
                                        values = BitConverter.GetBytes(FifoTargets(0).Item("BufPos"))
                                        list(counter2 + 12) = values(0)
                                        list(counter2 + 13) = values(1)
                                        values = BitConverter.GetBytes(FifoTargets(0).Item("BeltNo"))
                                        list(counter2 + 14) = values(0)
                                        list(counter2 + 15) = values(1)

                                    Else


                                        Dim Target As TargetAGVTopologie
                                        Target = SearchTopologieToAgvDocking(dtBox.Rows(0).Item("ResourceID"), dtX1, 1)

                                        If Target.bTargetFound And Not dr.Item("ResourceID") = Target.TargetId Then
                                            Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                            list(counter2 + 0) = values(0)
                                            list(counter2 + 1) = values(1)
                                            values = BitConverter.GetBytes(dr.Item("BufNo"))
                                            list(counter2 + 2) = values(0)
                                            list(counter2 + 3) = values(1)
                                            values = BitConverter.GetBytes(dr.Item("BufPos"))
                                            list(counter2 + 4) = values(0)
                                            list(counter2 + 5) = values(1)
                                            values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                            list(counter2 + 6) = values(0)
                                            list(counter2 + 7) = values(1)

                                            values = BitConverter.GetBytes(Target.TargetId)
                                            list(counter2 + 8) = values(0)
                                            list(counter2 + 9) = values(1)
                                            values = BitConverter.GetBytes(Target.TargetBufNo)
                                            list(counter2 + 10) = values(0)
                                            list(counter2 + 11) = values(1)
                                            values = BitConverter.GetBytes(Target.TargetBufPos)
                                            list(counter2 + 12) = values(0)
                                            list(counter2 + 13) = values(1)
                                            values = BitConverter.GetBytes(Target.TargetBeltNo)
                                            list(counter2 + 14) = values(0)
                                            list(counter2 + 15) = values(1)
                                        Else
                                            Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                            list(counter2 + 0) = values(0)
                                            list(counter2 + 1) = values(1)
                                            values = BitConverter.GetBytes(dr.Item("BufNo"))
                                            list(counter2 + 2) = values(0)
                                            list(counter2 + 3) = values(1)
                                            values = BitConverter.GetBytes(dr.Item("BufPos"))
                                            list(counter2 + 4) = values(0)
                                            list(counter2 + 5) = values(1)
                                            values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                            list(counter2 + 6) = values(0)
                                            list(counter2 + 7) = values(1)

                                            values = BitConverter.GetBytes(0)
                                            list(counter2 + 8) = values(0)
                                            list(counter2 + 9) = values(1)
                                            values = BitConverter.GetBytes(0)
                                            list(counter2 + 10) = values(0)
                                            list(counter2 + 11) = values(1)
                                            values = BitConverter.GetBytes(0)
                                            list(counter2 + 12) = values(0)
                                            list(counter2 + 13) = values(1)
                                            values = BitConverter.GetBytes(0)
                                            list(counter2 + 14) = values(0)
                                            list(counter2 + 15) = values(1)
                                        End If
                                    End If

                                End If
                            Else
                                ' Entries with neither target resource nor box are still reported
                                ' with their source and all-zero target fields.
                                Dim values As Byte() = BitConverter.GetBytes(dr.Item("ResourceID"))
                                list(counter2 + 0) = values(0)
                                list(counter2 + 1) = values(1)
                                values = BitConverter.GetBytes(dr.Item("BufNo"))
                                list(counter2 + 2) = values(0)
                                list(counter2 + 3) = values(1)
                                values = BitConverter.GetBytes(dr.Item("BufPos"))
                                list(counter2 + 4) = values(0)
                                list(counter2 + 5) = values(1)
                                values = BitConverter.GetBytes(dr.Item("BeltNo"))
                                list(counter2 + 6) = values(0)
                                list(counter2 + 7) = values(1)
                                values = BitConverter.GetBytes(0)
                                list(counter2 + 8) = values(0)
                                list(counter2 + 9) = values(1)
                                values = BitConverter.GetBytes(0)
                                list(counter2 + 10) = values(0)
                                list(counter2 + 11) = values(1)
                                values = BitConverter.GetBytes(0)
                                list(counter2 + 12) = values(0)
                                list(counter2 + 13) = values(1)
                                values = BitConverter.GetBytes(0)
                                list(counter2 + 14) = values(0)
                                list(counter2 + 15) = values(1)
                            End If

                            counter2 = counter2 + 16

                        Next
                        ' The reply is always the full 16-byte-per-job array. Unused trailing
                        ' slots stay zero.
                        Back.Data = list
                        Back.existent = True
                End Select
        End Select

        ' Branches that produce no payload return the empty Back created at the start.
        Return Back
    End Function


End Class
