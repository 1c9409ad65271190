' Handles three jobs for the Fifo class: searching the link graph in tblTopology backwards from a
' target, starting production orders when a message matches a configured trigger, and converting
' messages between a binary frame and a text form. A binary frame is a 128-byte header followed by
' a payload, and the text form is a line of semicolon-separated name=value pairs. The header
' tables dtHeaderGet and dtHeaderSend say which header offset and width each named field has.
' AutomaticOrder decides whether an order is due and how many pieces it needs, then calls
' startAutoOrder. startAutoOrder builds the order and draws its number from the shared counter row
' in Main.dtConfigONo.
Imports System.Net.Sockets
Imports System.Timers
Imports System.Text

Partial Public Class Fifo

    ''' <summary>
    ''' Walks tblTopology backwards from the target position until it finds a link that starts
    ''' at the requested source. It returns that link, which is the first hop out of the source,
    ''' not the hop into the target. Any exception ends the search with the result unfound. A position
    ''' already in Searched is not searched again, so a loop of links ends its branch unfound.
    ''' </summary>
    Private Function SearchTopologie(ByVal SourceResourceId As Integer, ByVal SourcePositionId As Integer, ByVal TargetResourceId As Integer, ByVal TargetPositionId As Integer, Optional ByVal Searched As HashSet(Of String) = Nothing) As TargetTopologie
        ' Starts with bTargetFound False, so every early return and every caught exception gives
        ' back an unfound result.
        Dim ReturnResult As New TargetTopologie
        Dim bTargetFound As Boolean = False
        Try
            If Searched Is Nothing Then Searched = New HashSet(Of String)
            ' The same Searched set is passed into every recursive call, so a position already
            ' reached in one branch is also skipped by any later sibling branch.
            If Not Searched.Add(TargetResourceId & "/" & TargetPositionId) Then Return ReturnResult
            Dim ResourceId As Integer = TargetResourceId
            ' Each row is one link whose target is the position being searched, that is, one
            ' possible predecessor.
            Dim dtUpper As DataTable = db.SqlCommand("SELECT tblTopology.SourceId, tblTopology.TargetId, tblTopology.ShuntId, tblTopology.SourcePositionId, tblTopology.TargetPositionId FROM tblTopology WHERE tblTopology.TargetId=" & ResourceId & " AND tblTopology.TargetPositionId=" & TargetPositionId & "; ")
            For Each UpperRow As DataRow In dtUpper.Rows

                Dim ActCheckResourceId As Integer = CInt(UpperRow.Item("SourceId"))
                Dim ActCheckPositionId As Integer = CInt(UpperRow.Item("SourcePositionId"))

                ' Only direct links are checked in this first pass, before any recursion. A
                ' one-hop link therefore wins over a longer path that reaches the same source.
                If SourceResourceId = UpperRow.Item("SourceId") And SourcePositionId = UpperRow.Item("SourcePositionId") Then
                    ' Wunschelement gefunden
                    bTargetFound = True
                    ReturnResult.bTargetFound = True

                    ReturnResult.SourceId = CInt(UpperRow.Item("SourceId"))
                    ReturnResult.SourcePositionId = CInt(UpperRow.Item("SourcePositionId"))
                    ReturnResult.TargetId = CInt(UpperRow.Item("TargetId"))
                    ReturnResult.TargetPositionId = CInt(UpperRow.Item("TargetPositionId"))
                    ReturnResult.ShuntId = CInt(UpperRow.Item("ShuntId"))
                    Exit For

                End If
            Next

            If Not bTargetFound Then
                For Each UpperRow As DataRow In dtUpper.Rows
                    ' Depth-first: the link's source becomes the new target. The first branch that
                    ' succeeds, in row order, ends the loop, and its found link is passed up
                    ' unchanged.
                    Dim tmp As TargetTopologie = SearchTopologie(SourceResourceId, SourcePositionId, CInt(UpperRow.Item("SourceId")), CInt(UpperRow.Item("SourcePositionId")), Searched)
                    If tmp.bTargetFound Then
                        ReturnResult.bTargetFound = True
                        ReturnResult.SourceId = tmp.SourceId
                        ReturnResult.SourcePositionId = tmp.SourcePositionId
                        ReturnResult.TargetId = tmp.TargetId
                        ReturnResult.TargetPositionId = tmp.TargetPositionId
                        ReturnResult.ShuntId = tmp.ShuntId
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return ReturnResult
    End Function
    ''' <summary>
    ''' Walks tblTopology backwards from the target position until it finds an upstream buffer of
    ''' type 11 or 12 whose resource appears in dtPosibleDockings. It returns that buffer's
    ''' resource, BufNo and BeltNo, with the buffer position always set to 1.
    ''' </summary>
    Private Function SearchTopologieToAgvDocking(ByVal TargetResourceId As Integer, ByVal dtPosibleDockings As DataTable, Optional ByVal TargetPosition As Integer = 1, Optional ByVal bSearchStart As Boolean = True) As TargetAGVTopologie
        Dim ReturnResult As New TargetAGVTopologie
        Dim bTargetFound As Boolean = False
        Dim dtUpper As DataTable = Nothing
        counter += 1

        ' counter is a field shared by all calls. Once it passes 30, the call reports found with
        ' every target field 0, and that result ends the recursion of every caller above it.
        If counter > 30 Then
            bTargetFound = True
            ReturnResult.bTargetFound = True
            ReturnResult.TargetId = 0
            ReturnResult.TargetBufNo = 0
            ReturnResult.TargetBufPos = 0
            ReturnResult.TargetBeltNo = 0
            Return ReturnResult
        End If

        ' LEFT JOIN: a source with no tblBuffer row has a DBNull Type. CInt then throws and the
        ' per-row Catch skips that row in this pass, but the row is still followed in the
        ' recursive pass below.
        dtUpper = db.SqlCommand("SELECT DISTINCT tblTopology.SourceId, tblTopology.TargetId, tblTopology.ShuntId, tblTopology.SourcePositionId, tblTopology.TargetPositionId, tblBuffer.Type, tblBuffer.BeltNo, tblBuffer.BufNo FROM tblTopology LEFT JOIN tblBuffer ON tblTopology.SourceId = tblBuffer.ResourceId WHERE (((tblTopology.TargetId)= " & TargetResourceId & ") AND ((tblTopology.TargetPositionId)= " & TargetPosition & "));")
        If dtUpper.Rows.Count > 0 Then
            For Each UpperRow As DataRow In dtUpper.Rows
                Try
                    Dim intBufType As Integer = CInt(UpperRow.Item("Type"))
                    ' The Exit For stops the loop at the first row with type 11 or 12, whether or
                    ' not that row is a docking. Later rows of those types are not checked at this
                    ' level.
                    If UpperRow.Item("Type") = 11 Or UpperRow.Item("Type") = 12 Then
                        Dim iSureResourceId As Integer = UpperRow.Item("TargetID")
                        If dtPosibleDockings.Select("ResourceID = " & UpperRow.Item("SourceId")).Count > 0 Then
                            ' Wunschelement gefunden
                            bTargetFound = True
                            ReturnResult.bTargetFound = True
                            ReturnResult.TargetId = CInt(UpperRow.Item("SourceId"))
                            ReturnResult.TargetBufNo = CInt(UpperRow.Item("BufNo"))
                            ReturnResult.TargetBufPos = 1
                            ReturnResult.TargetBeltNo = CInt(UpperRow.Item("BeltNo"))
                        End If
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
            If Not bTargetFound Then
                For Each UpperRow As DataRow In dtUpper.Rows
                    Dim ActCheckResourceId As Integer = CInt(UpperRow.Item("SourceId"))
                    ' The link's source position becomes the next target position. bSearchStart
                    ' False keeps the message box below to the outermost call only.
                    Dim tmp As TargetAGVTopologie = SearchTopologieToAgvDocking(CInt(UpperRow.Item("SourceId")), dtPosibleDockings, CInt(UpperRow.Item("SourcePositionId")), False)
                    If tmp.bTargetFound Then
                        bTargetFound = True
                        ReturnResult.bTargetFound = True
                        ReturnResult.TargetId = tmp.TargetId
                        ReturnResult.TargetBufNo = tmp.TargetBufNo
                        ReturnResult.TargetBufPos = tmp.TargetBufPos
                        ReturnResult.TargetBeltNo = tmp.TargetBeltNo
                        Exit For
                    End If

                Next

            End If
        ElseIf bSearchStart Then
            ' When nothing feeds the target the search started at, a message box is shown. Either
            ' way the result is returned unfound.
            MsgBox("Error")
        End If

        Return ReturnResult
    End Function
    Private Sub AutomaticOrder(ByVal data As Main.TcpIpStream, ByVal MClass As Integer, ByVal MNo As Integer, ByVal ErrorState As Integer)
        ' The sending resource is the Int16 at header bytes 4 and 5.
        Dim ResourceId As Integer = BitConverter.ToInt16(data.Header, 4)
        Dim Reihen() As DataRow
        Dim i As Integer
        ' Only configured rows whose MClass, MNo and sending resource all match the message start
        ' anything. No match means no order.
        Reihen = dtAutomaticOrders.Select("MClass =" & MClass & " AND MNo =" & MNo & " AND ResourceIdSend = " & ResourceId)
        If Not Reihen Is Nothing Then
            If Reihen.Count > 0 Then
                For i = 0 To Reihen.Count - 1
                    Dim WPNo As Integer = CInt(Reihen(i).Item("WPNo"))
                    Dim ResourceIdAutoOrder As Integer = CInt(Reihen(i).Item("ResourceId"))
                    Dim BufNo As Integer = CInt(Reihen(i).Item("BufNo"))
                    Dim HighLimit As Integer = CInt(Reihen(i).Item("HighLimit"))
                    Dim LowLimit As Integer = CInt(Reihen(i).Item("LowLimit"))
                    Dim PNo As Integer = CInt(Reihen(i).Item("PNo"))
                    Dim AutoOrderType As Integer = CInt(Reihen(i).Item("AutoOrderType"))
                    Dim PNoChk As Integer = CInt(Reihen(i).Item("PNoChk"))
                    Dim Dispo As Boolean = CBool(Reihen(i).Item("Dispo"))
                    ' With both limits 0 the row is a plain trigger and orders a single piece.
                    ' Type 10 orders it on every match, while other types also require the part
                    ' number carried in the payload to match.
                    If HighLimit = 0 And LowLimit = 0 Then
                        If AutoOrderType = 10 Then
                            startAutoOrder(PNo, WPNo, 1, Dispo)
                            bRefreshUI = True
                        Else 'Statische Pnummer wird von speicher-pno verglichen
                            ' The Int16 at payload offset 36 needs 38 bytes. A shorter or missing
                            ' payload silently skips this row.
                            If data.Data IsNot Nothing AndAlso data.Data.Length >= 38 Then
                                Dim P As Integer = CInt((BitConverter.ToInt16(data.Data, 36)).ToString)
                                If Reihen(i).Item("PNo") = P Then
                                    startAutoOrder(PNo, WPNo, 1, Dispo)
                                    bRefreshUI = True
                                End If
                            End If
                        End If
                    Else
                        ' Counts the pieces of part PNoChk already stored in the configured buffer
                        ' of ResourceIdAutoOrder.
                        Dim dtManAutoOrders As DataTable = db.SqlCommand("SELECT Count(PNo) AS QuantityPNo FROM tblBufferPos WHERE ResourceID= " & ResourceIdAutoOrder & " AND BufNo= " & BufNo & " AND PNo= " & PNoChk & "")
                        Dim dtManAutoOrdersOrderPos As DataTable
                        ' With a work-plan number, open order positions are counted by WPNo with
                        ' State below 90. Without one, they are counted by part number through
                        ' tblParts with State below 99.
                        If WPNo <> 0 Then
                            dtManAutoOrdersOrderPos = db.SqlCommand("SELECT Count(WPNo) AS QuantityPONo FROM tblOrderPos WHERE State < 90 AND WPNo = " & WPNo & "")
                        Else
                            dtManAutoOrdersOrderPos = db.SqlCommand("SELECT Count([tblOrderPos].[WPNo]) AS QuantityPONo FROM tblParts INNER JOIN tblOrderPos ON tblParts.WPNo = tblOrderPos.WPNo WHERE (((tblOrderPos.[State])<99) AND ((tblParts.[PNo])=" & PNo & "));")
                        End If
                        Dim CountPNo As Integer = CInt(dtManAutoOrders.Rows(0).Item("QuantityPNo"))
                        Dim CountOrder As Integer = CInt(dtManAutoOrdersOrderPos.Rows(0).Item("QuantityPONo"))
                        Dim CountAll As Integer = CountPNo + CountOrder
                        ' Stock plus open orders is topped up to HighLimit once it falls to
                        ' LowLimit. For example, HighLimit 10, LowLimit 3, 2 stored and 1 open
                        ' gives a total of 3, which is at or below 3, so 7 pieces are ordered.
                        If LowLimit >= CountAll Then
                            startAutoOrder(PNo, WPNo, HighLimit - CountAll, Dispo)
                            bRefreshUI = True
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates one order for Quantity pieces of PNo with start times counted from now, stamps it
    ''' with the next order number, and runs disposition only when bDispo is set.
    ''' </summary>
    Private Sub startAutoOrder(ByVal PNo As Integer, ByVal WPNo As Integer, ByVal Quantity As Integer, ByVal bDispo As Boolean)
        Dim Order As New OrderManagement
        Order.InitOrderManagement()
        Dim Tables As DataSet = Order.GetTablesForPNo(PNo, WPNo, 1, Quantity, Nothing, 0)
        Tables = Order.CalculateTimes(Tables, Now)
        ' The order takes the number held before the counter moves, so the stored NextONo always
        ' names the order after this one.
        Dim Stamp As Integer = Main.dtConfigONo.Rows(0).Item("NextONo")
        ' The counter steps on only while the next value stays below maxONo and the current one is
        ' not below minONo; otherwise it wraps to minONo. For example, NextONo 995, Step 10 and
        ' maxONo 1000 give 1005, which is not below 1000, so the next number is minONo.
        If Main.dtConfigONo.Rows(0).Item("NextONo") + Main.dtConfigONo.Rows(0).Item("Step") < Main.dtConfigONo.Rows(0).Item("maxONo") And Main.dtConfigONo.Rows(0).Item("NextONo") >= Main.dtConfigONo.Rows(0).Item("minONo") Then
            Main.dtConfigONo.Rows(0).Item("NextONo") = (Main.dtConfigONo.Rows(0).Item("NextONo") + Main.dtConfigONo.Rows(0).Item("Step"))
        Else
            Main.dtConfigONo.Rows(0).Item("NextONo") = (Main.dtConfigONo.Rows(0).Item("minONo"))
        End If
        Order.WriteOrders(Tables, True, Stamp, Now, Now, 0)
        If bDispo Then
            Order.Disposition()
        End If
    End Sub
    ''' <summary>
    ''' Turns the text form in data.strData into header bytes, writing each name found in
    ''' dtHeaderGet into data.Header in place. data.Header must already be large enough for every
    ''' address used.
    ''' </summary>
    Private Function ConvertSimpleToFull(ByVal data As Main.TcpIpStream) As Main.TcpIpStream
        Static Deli As String = ";"

        Dim DataPayload() As String = data.strData.Split(Deli)
        Dim SimpleCounter As Integer
        Dim ErrorState As Integer
        ' Index 0 is the text before the first semicolon, so it is never read as a name=value
        ' pair.
        For SimpleCounter = 1 To DataPayload.Count - 1
            Dim values() As String = DataPayload(SimpleCounter).Split("=")
            ' Pieces without an equals sign are skipped. A numeric value that does not convert
            ' throws out of this function, since nothing here catches it.
            If values.Length > 1 Then
                Dim ItIsTheName As String = values(0).Trim ' MClass
                Dim ItIsTheValue As String = values(1).Trim ' 100101

                Select Case ItIsTheName
                    Case "MClass"
                        Dim MClass As Integer = CInt(ItIsTheValue)
                    Case "MNo"
                        Dim MNo As Integer = CInt(ItIsTheValue)
                End Select

                ' Names not listed in dtHeaderGet are dropped. For a listed name, only the first
                ' matching row's address and type are used.
                Dim Rows() As DataRow = dtHeaderGet.Select("ParameterName= '" & ItIsTheName & "'")
                If Rows.Count > 0 Then
                    Dim iAddress As Integer = CInt(Rows(0).Item("CoDeSysV3_Address"))
                    Select Case Rows(0).Item("Type")
                        ' Bytes are written in BitConverter's order, which matches the
                        ' BitConverter reads in ConvertFullToSimple.
                        Case 1 ' Int16
                            Dim int As Short = CShort(ItIsTheValue)
                            data.Header(iAddress) = System.BitConverter.GetBytes(int)(0)
                            data.Header(iAddress + 1) = System.BitConverter.GetBytes(int)(1)
                        Case 2 ' Int32
                            Dim int As Integer = CInt(ItIsTheValue)
                            data.Header(iAddress) = System.BitConverter.GetBytes(int)(0)
                            data.Header(iAddress + 1) = System.BitConverter.GetBytes(int)(1)
                            data.Header(iAddress + 2) = System.BitConverter.GetBytes(int)(2)
                            data.Header(iAddress + 3) = System.BitConverter.GetBytes(int)(3)


                    End Select
                End If
            End If
        Next
        ErrorState = 0
        Dim head(127) As Byte

        ' After the parsed fields are written, bytes 0 to 3 are set to the fixed values 33 33 33
        ' 02 hex and bytes 12 and 13 to ErrorState 0, overwriting anything parsed into those
        ' positions.
        data.Header(0) = &H33
        data.Header(1) = &H33
        data.Header(2) = &H33
        data.Header(3) = &H2
        data.Header(12) = System.BitConverter.GetBytes(ErrorState)(0)
        data.Header(13) = System.BitConverter.GetBytes(ErrorState)(1)

        Return data
    End Function
    ''' <summary>
    ''' Turns a binary frame into the ASCII text form. The text starts with "444", continues with
    ''' selected header fields and the decoded payload, and ends with a carriage return.
    ''' </summary>
    Private Function ConvertFullToSimple(ByVal data() As Byte) As Byte()
        Static Deli As String = ";"
        Dim myStreamParts As Main.TcpIpStream
        Dim strData As String = "444"
        Dim HSet As Byte()
        Dim DSet As Byte()
        Dim i As Integer
        Dim MClass As Integer = 0
        Dim MNo As Integer = 0

        myStreamParts.Data = data

        Dim iDataLength As Integer = 0
        If data.Length >= 14 Then
            iDataLength = CInt(BitConverter.ToInt16(data, 12))
        End If
        ' The payload length read from bytes 12 and 13 is clamped to what the frame holds. For
        ' example, a 200-byte frame claiming 100 bytes gets 72, and a frame of 128 bytes or fewer
        ' gets 0.
        iDataLength = Math.Max(0, Math.Min(iDataLength, data.Length - 128))

        HSet = New Byte(127) {}
        DSet = New Byte(iDataLength - 1) {}

        myStreamParts.Data = DSet
        myStreamParts.Header = HSet

        ' Frames shorter than 128 bytes fill only the start of the header, and the remaining bytes
        ' stay 0.
        For i = 0 To Math.Min(127, data.Length - 1)   ' 127
            myStreamParts.Header(i) = data(i)
        Next

        For i = 0 To iDataLength - 1
            myStreamParts.Data(i) = data(i + 128)
        Next
        Dim DbRows() As DataRow
        ' MClass and MNo are captured while reading the header, because they select the payload
        ' layout below.
        For Each row As DataRow In dtHeaderSend.Rows
            Dim value As String = Nothing
            Select Case row.Item("Type")
                Case 1 'Int16
                    Dim int As Int16
                    int = BitConverter.ToInt16(myStreamParts.Header, CInt(row.Item("CoDeSysV3_Address")))
                    value = int.ToString
                    Select Case row.Item("ParameterName")
                        Case "MClass"
                            MClass = CType(value, Integer)
                        Case "MNo"
                            MNo = CType(value, Integer)
                    End Select
                Case 2 ' Int32
                    Dim int As Int32
                    int = BitConverter.ToInt32(myStreamParts.Header, CInt(row.Item("CoDeSysV3_Address")))
                    value = int.ToString
            End Select
            Select Case row.Item("ParameterName")
                ' TcpIdent and DataLength are never written out. The four identifying fields are
                ' always written, and any other field only when it is greater than 0.
                Case "TcpIdent", "DataLength"
                Case "RequestID", "MClass", "MNo", "ErrorState"
                    strData &= Deli & row.Item("ParameterName") & "=" & value.ToString
                Case Else
                    If CDbl(value) > 0 Then
                        strData &= Deli & row.Item("ParameterName") & "=" & value.ToString
                    End If
            End Select

        Next
        ' dtSQLQuery maps the message class and number to AnswerParameterList, which names the
        ' parameter rows that describe the payload layout.
        DbRows = dtSQLQuery.Select("MClass = " & MClass & "AND MNo = " & MNo)
        If DbRows.Count > 0 Then
            Dim DbWithPara() As DataRow = dtSQLParameter.Select("ParameterListId = " & DbRows(0).Item("AnswerParameterList"))
            If DbWithPara.Count > 0 Then
                ' A read past the end of the payload throws. The Catch then ends decoding but
                ' keeps every pair already appended.
                Try
                    Dim i1 As Integer = 0
                    Dim DataCounter As Integer = 1
                    ' The parameter list is applied over and over until the payload ends. For
                    ' example, an Int16 and an Int32 over a 12-byte payload read two records of 6
                    ' bytes, each giving the same two names.
                    For i2 As Integer = 0 To myStreamParts.Data.Length - 1
                        Dim val2 As String = Nothing
                        Select Case DbWithPara(i1).Item("Type")
                            Case 1
                                val2 = BitConverter.ToInt16(myStreamParts.Data, i2)
                                i2 += 1
                            Case 2
                                val2 = BitConverter.ToInt32(myStreamParts.Data, i2)
                                i2 += 3
                            Case 3
                                val2 = (New ASCIIEncoding).GetString(myStreamParts.Data, i2, CInt(DbWithPara(i1).Item("StringLength")))
                                i2 = i2 + DbWithPara(i1).Item("StringLength")
                            Case 4
                                ' Type 4 reads 8 bytes and appends each byte's Hex with no
                                ' padding, so a byte of 0A hex adds only "A".
                                For a As Integer = 0 To 7
                                    val2 += Hex(myStreamParts.Data(i2 + a))
                                Next
                                i2 += 7
                        End Select
                        strData &= Deli & DbWithPara(i1).Item("ParameterName") & "=" & val2.ToString
                        DataCounter += 1
                        i1 += 1
                        If i1 > DbWithPara.Count - 1 Then
                            i1 = 0
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
        End If
        ' The carriage return ends the text, and the whole string is encoded as ASCII bytes.
        strData &= Chr(13)
        Return New ASCIIEncoding().GetBytes(strData)
    End Function

End Class
