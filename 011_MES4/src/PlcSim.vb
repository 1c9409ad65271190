' Simulates a PLC client of an MES server over TCP. The user picks a message (MClass, MNo) from a
' database catalog and fills header and data parameters in two grids. Those values are packed into
' a 128-byte header plus a typed data area and sent, and the reply is split back into header
' fields and answer values. Load reads both header layouts from XML, fills the message list and
' combo boxes, and connects to the local server. Selecting a message rebuilds dtParameter and
' dtSendData, which the send button then serializes. iMClass and iMNo carry the current selection
' into sending, reply decoding and parameter edits, and SendTime links a send to the next reply's
' answer time.
Partial Public Class PlcSim
#Region "FieldDefinition"
#Region "DataTypes"
    ''' <summary>
    ''' Byte offsets of the fields inside the 128-byte header. Data is both the header size and the
    ''' start of the data area, so a packet is Data plus DataLength bytes long.
    ''' </summary>
    Public Enum TcpIpPackage As Int16
        TcpIdent = 0
        RequestID = 4
        MClass = 6
        MNo = 8
        ErrorState = 10
        DataLength = 12
        ResourceID = 14
        ONo = 16
        OPos = 20
        WPNo = 22
        OpNo = 24
        BufNo = 26
        BufPos = 28
        CarrierID = 30
        PalletID = 32
        BoxID = 34
        PNo = 36
        OPosID = 40
        BoxPos = 44
        Data = 128
    End Enum
#End Region
#Region "VariableDefinition"
    ''' <summary>
    ''' Selected message class and number. They are set on list selection and read when sending,
    ''' when decoding replies and when a parameter is edited.
    ''' </summary>
    Dim iMClass As Integer = 0
    Dim iMNo As Integer = 0
    Private WithEvents Client As New TcpIpClient
    Dim dtMessages As DataTable
    ''' <summary>
    ''' Header parameters the user edits. Its columns are added in Load, and its rows are rebuilt on
    ''' each message selection from HeaderGet rows with ID 7 or more.
    ''' </summary>
    Dim dtParameter As New DataTable("Parameter")
    ''' <summary>
    ''' Data-area values to send. Its columns depend on the source: either parameter definitions
    ''' plus a Parameter input column, or ParameterNo/Parameter from tblStepParameter for MClass
    ''' 101.
    ''' </summary>
    Dim dtSendData As New DataTable
    Dim dtHeaderGet As DataTable
    Dim dtHeaderSend As DataTable
    ''' <summary>
    ''' Set just before each send so the next reply can show the round-trip time.
    ''' </summary>
    Private SendTime As DateTime
#End Region
#End Region
#Region "Events"
    Public Sub ReceivedData(ByVal sender As Object, ByVal e As System.EventArgs, ByVal Data() As Byte) Handles Client.DataReceived
        Dim TimeDifference As Integer
        Try
            ' Before the first send SendTime holds DateTime.MinValue, and the millisecond
            ' difference is too large for an Integer. The conversion then throws and the time
            ' shows as 0.
            TimeDifference = DateTime.Now.Subtract(SendTime).TotalMilliseconds
        Catch ex As Exception
            TimeDifference = 0
        End Try

        Dim ReceivedStream As Main.TcpIpStream
        ReceivedStream.Data = Data

        ' A packet must hold at least the full 128-byte header; shorter or empty ones are dropped.
        If Data Is Nothing OrElse Data.Length < TcpIpPackage.Data Then Return
        Dim AnswerLength As Integer = BitConverter.ToInt16(Data, TcpIpPackage.DataLength)
        ' The declared data length must fit in what follows the header. A 140-byte packet accepts
        ' 0 to 12, so 13 or a negative value is rejected.
        If AnswerLength < 0 OrElse AnswerLength > Data.Length - TcpIpPackage.Data Then Return

        Dim Header = New Byte(127) {}
        ' Zero-filled array of exactly the declared answer length; any bytes after it in the
        ' packet are ignored.
        Dim Answer = New Byte(AnswerLength - 1) {}

        ReceivedStream.Data = Answer

        ' Only packets whose four identification bytes are all 51 are shown; anything else is
        ' silently ignored.
        If Data(0) = 51 And Data(1) = 51 And Data(2) = 51 And Data(3) = 51 Then
            'Zeit berechnen un Anzeigen
            txtPendingtime.Text = "Answer time [ms]: " & TimeDifference

            'Header and Answer seperate
            ReceivedStream.Address = "127.0.0.1"
            ReceivedStream.Header = Header
            ' Header and answer are copied into separate arrays so that the decoding below reads
            ' offsets relative to each part.
            For i = 0 To 127
                ReceivedStream.Header(i) = Data(i)
            Next
            For i = 0 To AnswerLength - 1
                ReceivedStream.Data(i) = Data(i + TcpIpPackage.Data)
            Next

            'Seperate Header
            lvReceiveParameter.Items.Clear()
            lvData.Items.Clear()

            ' Each HeaderSend.xml row names a byte offset and a type. Only types 1 and 2 get a
            ' value; other types are listed with an empty value.
            For Each HeaderRow_ As DataRow In dtHeaderSend.Rows
                Dim stringValue As String = Nothing
                Select Case HeaderRow_.Item("Type")
                    Case 1 'Int16
                        Dim position As Integer = HeaderRow_.Item("CoDeSysV3_Address")
                        Dim Value As Int16 = BitConverter.ToInt16(ReceivedStream.Header, CInt(HeaderRow_.Item("CoDeSysV3_Address")))
                        stringValue = Value.ToString
                    Case 2 'Int32
                        Dim position As Integer = HeaderRow_.Item("CoDeSysV3_Address")
                        Dim Value As Int32 = BitConverter.ToInt32(ReceivedStream.Header, CInt(HeaderRow_.Item("CoDeSysV3_Address")))
                        stringValue = Value.ToString
                End Select
                lvReceiveParameter.Items.Add(HeaderRow_.Item("ID"))
                lvReceiveParameter.Items(lvReceiveParameter.Items.Count - 1).SubItems.Add(HeaderRow_.Item("ParameterName"))
                lvReceiveParameter.Items(lvReceiveParameter.Items.Count - 1).SubItems.Add(HeaderRow_.Item("Type"))
                lvReceiveParameter.Items(lvReceiveParameter.Items.Count - 1).SubItems.Add(stringValue)
            Next

            'Read required Answer specifications
            Dim DbCommand_ As New DbCommand
            DbCommand_.Open()
            ' The answer layout comes from the message selected now, which need not be the one
            ' that was sent.
            Dim dtAnswerParameters As DataTable = DbCommand_.SqlCommand("SELECT tblSqlQueryParameter.* FROM tblDataType INNER JOIN (tblSqlQuery INNER JOIN tblSqlQueryParameter ON tblSqlQuery.AnswerParameterList = tblSqlQueryParameter.ParameterListId) ON tblDataType.ID = tblSqlQueryParameter.Type WHERE (((tblSqlQuery.MClass)= " & iMClass & " ) AND ((tblSqlQuery.MNo)=" & iMNo & "));")
            DbCommand_.Close()

            'Decode Answer
            Try
                ' Count indexes the answer parameter list and wraps to 0 after the last entry, so
                ' a reply with several records is decoded as the list repeated. ColCount numbers
                ' the shown rows.
                Dim Count As Integer = 0

                Dim ColCount = 1

                ' Each case moves i to the last byte of its field, and the loop's own step adds
                ' one more. Example with list Int16, Int32 and 12 answer bytes: fields start at 0,
                ' 2, 6 and 8, giving four rows.
                For i = 0 To ReceivedStream.Data.Length - 1
                    Dim stringValue As String = Nothing
                    Select Case dtAnswerParameters(Count).Item("Type")
                        Case 1 'Int16
                            stringValue = BitConverter.ToInt16(ReceivedStream.Data, i)
                            i = i + 1
                        Case 2 'Int32
                            stringValue = BitConverter.ToInt32(ReceivedStream.Data, i)
                            i = i + 3
                        Case 3 'String
                            ' A string shows StringLength bytes of text, but i then advances past
                            ' one more byte. This matches the StringLength + 1 bytes a string
                            ' occupies when sending.
                            stringValue = New System.Text.UTF8Encoding().GetString(ReceivedStream.Data, i, CInt(dtAnswerParameters(Count).Item("StringLength")))
                            i = i + dtAnswerParameters(Count).Item("StringLength")
                        Case 4 'Byte
                            For j As Integer = 0 To 7
                                Dim tmp As String
                                ' Eight bytes are shown as hex without padding, so a byte 0x0A
                                ' shows as A and the text length varies.
                                tmp = Hex(ReceivedStream.Data(i + j))
                                stringValue = stringValue & tmp
                            Next
                            i = i + 7
                    End Select
                    lvData.Items.Add(ColCount)
                    Dim headerText As String = dtAnswerParameters(Count).Item("ParameterName")

                    lvData.Items(lvData.Items.Count - 1).SubItems.Add(dtAnswerParameters(Count).Item("ParameterName"))
                    lvData.Items(lvData.Items.Count - 1).SubItems.Add(dtAnswerParameters(Count).Item("Type"))
                    lvData.Items(lvData.Items.Count - 1).SubItems.Add(stringValue)

                    ColCount += 1
                    Count += 1
                    If Count > dtAnswerParameters.Rows.Count - 1 Then Count = 0
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub bttSend_Click(sender As Object, e As EventArgs) Handles bttSend.Click
        Dim DbCommand_ As New DbCommand
        Dim sendStream As New Main.TcpIpStream
        sendStream.Address = "172.0.0.1"

        Dim ErrorCode As Integer = cbErrorCodes.SelectedValue
        Dim MClass As Integer = iMClass
        Dim MNo As Integer = iMNo
        Dim ResourceID As Integer = cbResourceId.SelectedValue

        sendStream.Header = Nothing
        sendStream.Data = Nothing

        'Build up Header
        Dim ByteCount = 14    'Byte where the Data field starts
        Dim DataLength = 0
        Dim Buffer() As Byte = {}
        ' 640-byte work buffer: 128 header bytes plus room for at most 512 data bytes. More data
        ' would index past its end.
        ReDim Buffer(639)

        ' Header parameters are packed in dtParameter row order directly after the DataLength
        ' field, 2 bytes for TypeID 1 and 4 for TypeID 2. They must end before offset 128, where
        ' data begins.
        For Each prow As DataRow In dtParameter.Rows
            Dim ID As Integer = prow.Item("ID")
            Dim TypeID As Integer = prow.Item("TypeID")
            Dim value() As Byte = Nothing
            ' Val takes the leading number of the cell text, so an empty or non-numeric value
            ' becomes 0.
            Dim stringValue As String = Val(prow.Item("Value").ToString)

            Select Case TypeID
                Case 1 'Int16
                    value = BitConverter.GetBytes(CType(stringValue, Int16))
                Case 2 'Int32
                    value = BitConverter.GetBytes(CType(stringValue, Int32))
            End Select

            For i As Integer = 0 To value.Length - 1
                Buffer(ByteCount + i) = value(i)
            Next

            ByteCount = ByteCount + value.Length
        Next

        ' The data area always starts at 128, whatever space the header parameters used.
        ByteCount = TcpIpPackage.Data

        'Build up Data
        If MClass = 101 And MNo <> 03 Then

            For Each d_row As DataRow In dtSendData.Rows

                Dim value() As Byte = Nothing

                value = BitConverter.GetBytes(CInt(Val(d_row.Item("Parameter").ToString)))
                For i As Integer = 0 To value.Length - 1
                    Buffer(ByteCount + i) = value(i)
                Next
                ByteCount = ByteCount + value.Length

            Next
            DataLength = dtSendData.Rows.Count * 4
        Else
            DataLength = 0
            'Erzeuge Data bytes
            For Each prow As DataRow In dtSendData.Rows
                Dim ParamterId As Integer = prow.Item("ParameterId")
                Dim MessageType As Integer = prow.Item("Type")
                Dim value() As Byte = Nothing
                Dim stringValue As String = prow.Item("Parameter").ToString

                Select Case MessageType
                    Case 1 'Int16
                        value = BitConverter.GetBytes(CType(Val(stringValue), Int16))
                        DataLength = DataLength + 2

                        For i As Integer = 0 To value.Length - 1
                            Buffer(ByteCount + i) = value(i)
                        Next
                        ByteCount = ByteCount + value.Length

                    Case 2 'Int32
                        value = BitConverter.GetBytes(CType(Val(stringValue), Int32))
                        DataLength = DataLength + 4

                        For i As Integer = 0 To value.Length - 1
                            Buffer(ByteCount + i) = value(i)
                        Next
                        ByteCount = ByteCount + value.Length
                    Case 3
                        Dim Stringlength As Integer = CInt(prow.Item("StringLength"))

                        Dim objEncoding As New System.Text.UTF8Encoding
                        Dim CurrentString As String = stringValue

                        Dim ByteArray() As Byte
                        ' ReDim with an upper bound of Stringlength gives Stringlength + 1 bytes,
                        ' zero-filled after the text. With Stringlength 10, "ABC" becomes 3 text
                        ' bytes and 8 zero bytes; a longer text is cut to the 11 bytes.
                        ReDim ByteArray(Stringlength)

                        value = objEncoding.GetBytes(CurrentString)
                        For i As Integer = 0 To Math.Min(value.Count, ByteArray.Length) - 1
                            ByteArray(i) = value(i)
                        Next

                        DataLength = DataLength + ByteArray.Count

                        For i As Integer = 0 To ByteArray.Length - 1
                            Buffer(ByteCount + i) = ByteArray(i)
                        Next
                        ByteCount = ByteCount + ByteArray.Length
                End Select
            Next
        End If

        'Build up Header
        Buffer(0) = 51
        Buffer(1) = 51
        Buffer(2) = 51
        ' Sent packets carry 1 in the fourth identification byte, while ReceivedData checks for 51
        ' there.
        Buffer(3) = 1

        ' Each fixed field takes the first two bytes of BitConverter's Int32 encoding, the low 16
        ' bits on a little-endian host. The ResourceID chosen in the combo fills the RequestID
        ' field. These fields end at offset 13 and the parameters start at 14, so they don't
        ' overlap.
        Buffer(TcpIpPackage.RequestID) = BitConverter.GetBytes(ResourceID)(0)
        Buffer(TcpIpPackage.RequestID + 1) = BitConverter.GetBytes(ResourceID)(1)

        Buffer(TcpIpPackage.MClass) = BitConverter.GetBytes(MClass)(0)
        Buffer(TcpIpPackage.MClass + 1) = BitConverter.GetBytes(MClass)(1)

        Buffer(TcpIpPackage.MNo) = BitConverter.GetBytes(MNo)(0)
        Buffer(TcpIpPackage.MNo + 1) = BitConverter.GetBytes(MNo)(1)

        Buffer(TcpIpPackage.ErrorState) = BitConverter.GetBytes(ErrorCode)(0)
        Buffer(TcpIpPackage.ErrorState + 1) = BitConverter.GetBytes(ErrorCode)(1)

        ' The receiver sizes the data area from this field.
        Buffer(TcpIpPackage.DataLength) = BitConverter.GetBytes(DataLength)(0)
        Buffer(TcpIpPackage.DataLength + 1) = BitConverter.GetBytes(DataLength)(1)

        Dim sendHex As String = Nothing
        For i = 0 To Buffer.Length - 1
            sendHex = sendHex & Buffer(i).ToString("X2") + " "
        Next
        ' Stamped before the send so the reply's answer time covers the whole round trip.
        SendTime = DateTime.Now

        ' Trims the buffer to header plus data; for example, DataLength 12 gives a 140-byte
        ' packet.
        ReDim Preserve Buffer(TcpIpPackage.Data + DataLength - 1)

        Client.Send(Buffer)

    End Sub
    Private Sub SendMessage_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim DsHeaderSend As New dsHeader
        Dim DsHeaderGet As New dsHeader

        ' Both header tables share the dsHeader schema. HeaderGet supplies the editable send
        ' parameters, and HeaderSend the layout used to decode received headers.
        dtHeaderGet = DsHeaderGet.dtHeader
        dtHeaderGet.ReadXml("Configuration\HeaderGet.xml")

        dtHeaderSend = DsHeaderSend.dtHeader
        dtHeaderSend.ReadXml("Configuration\HeaderSend.xml")

        ' Column order matters: the selection handler adds rows positionally as ID, Parameter,
        ' Type, Value, TypeID.
        Dim Col1 As New DataColumn("ID")
        Col1.DataType = GetType(Int32)
        Dim Col2 As New DataColumn("Parameter")
        Col2.DataType = GetType(String)
        Dim Col3 As New DataColumn("Type")
        Col3.DataType = GetType(String)
        Dim Col4 As New DataColumn("Value")
        Col4.DataType = GetType(Int32)
        Dim Col5 As New DataColumn("TypeID")
        Col5.DataType = GetType(Int32)

        dtParameter.Columns.Add(Col1)
        dtParameter.Columns.Add(Col2)
        dtParameter.Columns.Add(Col3)
        dtParameter.Columns.Add(Col4)
        dtParameter.Columns.Add(Col5)


        Dim DbCommand_ As New DbCommand
        DbCommand_.Open()
        dtMessages = DbCommand_.SqlCommand("SELECT tblSqlQuery.MClass, tblSqlQuery.MNo, tblSqlQuery.Short, tblSqlQuery.Description, tblSqlQuery.SqlString, tblSqlQuery.AnswerParameterList, tblSqlQuery.QueryParameterList  FROM tblSqlQuery ORDER BY tblSqlQuery.MClass, tblSqlQuery.MNo;")
        Dim dtTmp = DbCommand_.SqlCommand("SELECT * FROM tblResource")
        Dim dtErrorCodes = DbCommand_.SqlCommand("SELECT * FROM tblErrorCodes ORDER BY ErrorId")

        DbCommand_.Close()
        Dim I As Integer = dtMessages.Rows.Count
        ' A message row that fails to display is skipped without stopping the rest.
        For Each mRow As DataRow In dtMessages.Rows
            Try
                lvMessages.Items.Add(mRow.Item("MClass"))
                lvMessages.Items(lvMessages.Items.Count - 1).SubItems.Add(mRow.Item("MNo"))
                lvMessages.Items(lvMessages.Items.Count - 1).SubItems.Add(mRow.Item("Short"))
                lvMessages.Items(lvMessages.Items.Count - 1).SubItems.Add(mRow.Item("Description"))
            Catch ex As Exception
            End Try
        Next
        ' Combo values feed the RequestID and ErrorState header fields when sending.
        cbResourceId.DataSource = dtTmp
        cbResourceId.DisplayMember = "ResourceName"
        cbResourceId.ValueMember = "ResourceID"

        cbErrorCodes.DataSource = dtErrorCodes
        cbErrorCodes.DisplayMember = "Short"
        cbErrorCodes.ValueMember = "ErrorID"

        Try
            ' Connects to a server on the local machine; a failure only shows a message, and the
            ' form still opens.
            Client.Connect2Server("127.0.0.1", ServerPort)
        Catch ex As Exception
            MsgBox("No Connetion to Server")
        End Try
    End Sub
    Private Sub lvMessages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvMessages.SelectedIndexChanged
        ' Any failure ends the handler silently, keeping whatever was already changed. With an
        ' empty selection nothing changes, because SelectedItems(0) throws first.
        Try
            iMClass = CType(lvMessages.SelectedItems(0).Text, Integer)
            iMNo = CType(lvMessages.SelectedItems(0).SubItems(1).Text, Integer)

            dtParameter.Rows.Clear()

            For Each prow As DataRow In dtHeaderGet.Rows
                If prow.Item("ID") >= 7 Then
                    ' Header rows from ID 7 on become editable parameters with value 0. The Type
                    ' cell stays blank, and the header's type goes into TypeID, which the send
                    ' button uses for encoding.
                    dtParameter.Rows.Add(prow.Item("ID"), prow.Item("ParameterName"), " ", 0, prow.Item("Type"))
                End If
            Next
            dgvSendParameter.DataSource = dtParameter
            dgvSendParameter.Columns("Type").Visible = False
            dgvSendParameter.Columns("TypeID").Visible = False

            ' The first catalog row with the selected class and number supplies the SQL text and
            ' the parameter list IDs.
            Dim dr_Tmp() As DataRow = dtMessages.Select("MNo =" & iMNo & " AND MClass =" & iMClass)
            Dim sqlstring As String = dr_Tmp(0)("SqlString").ToString

            If dgvSendParameter.Rows.Count > 0 Then
                For i As Integer = 0 To dgvSendParameter.Rows.Count - 1
                    Dim ParameterName_Value As String
                    ParameterName_Value = dgvSendParameter.Rows(i).Cells("Parameter").Value
                    ' Green marks parameters whose name appears in the query text; #MaxRecords is
                    ' also marked when the message has an answer parameter list.
                    If sqlstring.Contains(ParameterName_Value) Then
                        dgvSendParameter.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen
                    End If

                    If ParameterName_Value = "#MaxRecords" And dr_Tmp(0)("AnswerParameterList") > 0 Then
                        dgvSendParameter.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen
                    End If

                Next
            End If

            'Wenn Query Parameter hat Fahrauftäge singulär und nicht für gewisesn Fahrauftag allgemein Data
            If (dr_Tmp(0)("QueryParameterList") > 0 And Not iMClass = 101) Or (dr_Tmp(0)("QueryParameterList") > 0 And iMClass = 101 And iMNo > 1) Then

                Dim DataParameterList As Integer
                DataParameterList = dr_Tmp(0)("QueryParameterList")

                Dim DbCommand_ As New DbCommand
                DbCommand_.Open()
                dtSendData = DbCommand_.SqlCommand("SELECT tblSqlQueryParameter.ParameterId, tblSqlQueryParameter.ParameterName, tblSqlQueryParameter.Type, tblSqlQueryParameter.StringLength FROM tblSqlQueryParameter WHERE (((tblSqlQueryParameter.ParameterListId)=" & DataParameterList & "));")
                DbCommand_.Close()
                ' An extra Parameter column holds the user's input, which the send button reads as
                ' text.
                Dim column As New DataColumn("Parameter")
                column.DataType = GetType(String)
                column.ColumnName = "Parameter"

                dtSendData.Columns.Add(column)
                dgvSendData.DataSource = dtSendData
                dgvSendData.Columns("Type").Visible = False
                dgvSendData.Columns("StringLength").Visible = False
            Else
                ' Without data parameters the send data is an empty table, so DataLength becomes
                ' 0.
                dtSendData = New DataTable
                dgvSendData.DataSource = Nothing
            End If
            ' Sorting is disabled so grid order stays row order, which is the byte order used when
            ' sending.
            For Each column As DataGridViewColumn In dgvSendData.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            For Each column As DataGridViewColumn In dgvSendParameter.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SendMessage_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Blocks the UI thread until the client reports it is disconnected, polling every
        ' millisecond.
        Client.Disconnect()
        Do While Client.Connected2Server
            Threading.Thread.Sleep(1)
        Loop
    End Sub
    Private Sub dgvSendParameter_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSendParameter.CellValueChanged
        ' Only MClass 101 fills the data grid from step parameters, keyed by three of the edited
        ' header values.
        If iMClass = 101 Then
            Dim StepNo As Integer
            Dim OPos As Integer
            Dim ONo As Integer

            ' IDs 8, 9 and 20 are sorted ascending, so they map in turn to ONo, OPos and StepNo.
            ' All three rows must exist in dtParameter; a cleared value counts as 0.
            Dim Values() As DataRow = dtParameter.Select("ID = 8 OR ID = 9 OR ID = 20", "ID ASC")

            ONo = Val(Values(0).Item("Value").ToString)
            OPos = Val(Values(1).Item("Value").ToString)
            StepNo = Val(Values(2).Item("Value").ToString)

            ' Data is looked up only when all three numbers are positive; otherwise the previous
            ' send data stays.
            If ONo > 0 And OPos > 0 And StepNo > 0 Then

                Dim DbCommand_ As New DbCommand
                DbCommand_.Open()
                ' The result has ParameterNo and Parameter columns, the shape the MClass 101
                ' branch of the send button reads. It sends one Int32 per row in ParameterNo
                ' order.
                dtSendData = DbCommand_.SqlCommand("SELECT ParameterNo,Parameter FROM tblStepParameter WHERE StepNo= " & StepNo & " AND ONo= " & ONo & " AND  OPos= " & OPos & " ORDER BY ParameterNo")
                DbCommand_.Close()
                dgvSendData.DataSource = dtSendData
            End If

        End If

    End Sub
#End Region
End Class
