' Turns a binary robot telegram into a text message of fields separated by carriage returns,
' starting with "445", and converts small integers to packed BCD bytes. The 128-byte header is
' decoded from the layout rows in dtHeaderSend. The MClass and MNo values read there pick a row in
' dtSQLQuery, whose AnswerParameterList selects the dtSQLParameter layout used to decode the data
' block after the header. The file also declares the parameter structure, event delegates and
' topology structures shared by the Fifo class.
Imports System.Data
Imports System.Text
Imports Microsoft.VisualBasic
Imports MES4.gtGlobalFunctions
Imports MES4.gtGlobalTypes
Imports MES4.sglobalconst
Imports MES4.sGlobalVar
Imports System.threading

Partial Public Class Fifo
    Public Structure AdditionalParameters
        Dim existent As Boolean
        Dim Data() As Byte
    End Structure
    Public Delegate Sub CallBackEventEventHandler(ByVal sender As Object, ByVal e As System.EventArgs, ByVal CallBackType As Integer, ByVal ResourceId As Integer, ByVal BufNo As Integer, ByVal BufPos As Integer)
    Public Delegate Sub RefreshUIEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub SendDataEventHandler(ByVal sender As Object, ByVal e As System.EventArgs, ByVal Data As Byte(), ByVal Address As String)

    Private Structure TargetAGVTopologie
        Public bTargetFound As Boolean
        Public TargetId As Integer
        Public TargetBufNo As Integer
        Public TargetBufPos As Integer
        Public TargetBeltNo As Integer
    End Structure

    Private Structure TargetTopologie
        Public bTargetFound As Boolean
        Public SourceId As Integer
        Public SourcePositionId As Integer
        Public TargetId As Integer
        Public TargetPositionId As Integer
        Public ShuntId As Integer
    End Structure

    Private Function ConvertFullToSimpleRobot(ByVal data() As Byte) As Byte()
        Dim Message As String
        Static delimiter As String = Chr(13)

        Message = "445"

        Dim TcpIpStream As Main.TcpIpStream
        Dim ReturnValue As String = Nothing
        Dim Answer() As Byte

        Dim iIndex, i, j, AnswerLength As Integer
        Dim TargetData() As Byte

        Dim MClass As Integer = 0
        Dim MNo As Integer = 0

        TcpIpStream.Data = data
        ReDim Answer(127)
        ' The data length is read as an Int16 at byte offset 12 and clamped to the bytes actually
        ' following the header, so a 200-byte telegram claiming 100 data bytes yields 72, and a
        ' telegram shorter than 128 bytes yields 0.
        Dim iDataLength As Integer = System.BitConverter.ToInt16(data, 12)
        If iDataLength > data.Length - 128 Then
            iDataLength = data.Length - 128
        End If
        If iDataLength < 0 Then
            iDataLength = 0
        End If
        ' With a length of 0 this creates an empty array, so the data loop below never runs.
        ReDim TargetData(iDataLength - 1)
        TcpIpStream.Data = TargetData
        TcpIpStream.Header = Answer
        For ii As Integer = 0 To Math.Min(data.Length, 128) - 1
            TcpIpStream.Header(ii) = data(ii)
        Next
        For ii As Integer = 0 To iDataLength - 1
            TcpIpStream.Data(ii) = data(ii + 128)

        Next

        ' Type 1 rows read an Int16 and type 2 rows an Int32 at the row's CoDeSysV3_Address;
        ' TcpIdent and DataLength are decoded but left out of the message, while every other row
        ' is appended in table order.
        For Each Row As DataRow In (dtHeaderSend.Rows)

            ReturnValue = Nothing
            Select Case Row("Type")
                Case 1
                    iIndex = Row("CoDeSysV3_Address")
                    Dim iReturnValue As Int16 = BitConverter.ToInt16(TcpIpStream.Header, Row("CoDeSysV3_Address"))
                    ReturnValue = iReturnValue.ToString

                    Select Case Row("ParameterName")

                        Case "MClass"
                            MClass = ReturnValue
                        Case "MNo"
                            MNo = ReturnValue
                    End Select
                Case 2
                    iIndex = Row("CoDeSysV3_Address")
                    Dim iReturnValue As Int32 = BitConverter.ToInt32(TcpIpStream.Header, Row("CoDeSysV3_Address"))
                    ReturnValue = iReturnValue.ToString
            End Select
            Select Case Row("ParameterName")

                Case "TcpIdent", "DataLength"
                Case "RequestID", "MClass", "MNo", "ErrorState"

                    Message = Message & delimiter & ReturnValue.ToString

                Case Else
                    Message = Message & delimiter & ReturnValue.ToString

            End Select
        Next

        Dim mySelectedrows() As DataRow
        ' Only the first matching query row is used; with no match the message holds just the
        ' header fields.
        mySelectedrows = dtSQLQuery.Select("MClass = " & MClass & "AND MNo = " & MNo)
        If mySelectedrows.Count > 0 Then
            Dim mySelectedrowsParameter() As DataRow
            mySelectedrowsParameter = dtSQLParameter.Select("ParameterListId = " & mySelectedrows(0)("AnswerParameterList"))
            If mySelectedrowsParameter.Count > 0 Then

                Try
                    Dim iParam As Int32 = 0
                    Dim iCount As Int32 = 1
                    ' Each case advances i by the field width minus one because Next adds the
                    ' final byte, so an Int32 at offset 0 leaves the next read at offset 4.
                    For i = 0 To (TcpIpStream.Data.Length - 1)

                        Dim ReturnValue2 As String = Nothing

                        Select Case mySelectedrowsParameter(iParam)("Type")
                            Case 1
                                ReturnValue2 = BitConverter.ToInt16(TcpIpStream.Data, i)
                                i = i + 1
                            Case 2
                                ReturnValue2 = BitConverter.ToInt32(TcpIpStream.Data, i)

                                i = i + 3
                            Case 3 'String
                                ReturnValue2 = New ASCIIEncoding().GetString(TcpIpStream.Data, i, mySelectedrowsParameter(iParam)("StringLength"))
                                i = i + mySelectedrowsParameter(iParam)("StringLength")
                            Case 4 'Uni8
                                For iLauf As Integer = 0 To 7 'Uni8 geht von B0 bis B7
                                    ' Hex does not pad, so a byte of 5 adds "5" and a byte of 171
                                    ' adds "AB", giving a variable-length text for the eight
                                    ' bytes.
                                    ReturnValue2 = ReturnValue2 & Hex(TcpIpStream.Data(i + iLauf))
                                Next
                                i = i + 7
                        End Select

                        iCount = iCount + 1
                        iParam = iParam + 1

                        ' The parameter layout is applied cyclically: after its last entry
                        ' decoding restarts at the first, so repeated records in the data block
                        ' decode with the same layout.
                        If (iParam > mySelectedrowsParameter.Count - 1) Then
                            iParam = 0
                        End If
                        Message = Message & delimiter & ReturnValue2.ToString
                    Next
                Catch ex As Exception

                End Try
            End If
        End If
        ' The final carriage return terminates the message; the ASCII bytes of the whole string
        ' are returned in place of the binary telegram.
        Message = Message & Chr(13)
        Answer = (New ASCIIEncoding).GetBytes(Message)
        Return Answer
    End Function

    ''' <summary>
    ''' Packs tens into the high nibble and units into the low nibble: 42 gives 4*16+2 = 66, that is
    ''' 0x42. Only 0 to 99 map to valid BCD digits.
    ''' </summary>
    Private Function Int2BCD(ByVal IntValue As Integer) As Byte
        Dim LowNibble, HighNibble As Integer
        LowNibble = IntValue Mod 10
        HighNibble = IntValue \ 10
        Int2BCD = HighNibble * 16 + LowNibble
    End Function


End Class
