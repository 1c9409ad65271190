' Wraps a TcpClient to connect to a server, send byte arrays and read one reply per send.
' Connect2Server must succeed before Send or Connected2Server is called, since both use the client
' it creates. Send writes the bytes, blocks reading up to 1400 bytes, and raises DataReceived with
' the whole buffer. Errors are shown in a message box rather than thrown.
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports System.IO

Public Class TcpIpClient

    'Wird verwendet um die Kommunikation zu einem Tcp Server aufzubauen, um Daten zu senden oder zu empfangen.

    Dim client As TcpClient
    Dim Listener As TcpListener
    Dim NetStream As NetworkStream
    Dim streamw As StreamWriter
    Dim streamr As StreamReader
    Dim ConIP As String
    Dim ConPort As String
    Dim tListen As Thread

    ''' <summary>
    ''' Shared, so handlers receive replies from every instance.
    ''' </summary>
    Public Shared Event DataReceived(sender As Object, e As EventArgs, Data() As Byte)

    Public Function Connect2Server(ip As String, port As Integer) As Boolean
        ' Any earlier connection is closed, so reconnecting replaces it.
        If client IsNot Nothing Then client.Close()
        client = New TcpClient
        Try

            client.Connect(ip, port)
            If client.Connected = True Then
                NetStream = client.GetStream
                streamw = New StreamWriter(NetStream)
                streamr = New StreamReader(NetStream)
                Connect2Server = True
                ConIP = ip
                ConPort = port
                Connect2Server = True
            Else
                Connect2Server = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            client.Close()
            Connect2Server = False
        End Try

    End Function

    Public Function Disconnect() As Boolean
        If client IsNot Nothing Then client.Close()
        Disconnect = True
    End Function

    Public Function Connected2Server() As Boolean
        Connected2Server = client.Connected()
    End Function

    Public Sub Send(ByVal sendArr() As Byte)
        Dim enc As System.Text.Encoding = System.Text.Encoding.Default
        Try
            NetStream = client.GetStream()
            NetStream.Write(sendArr, 0, sendArr.Length)
        Catch ex As Exception
            MsgBox("Schreiben nicht möglich" & vbNewLine & ex.Message)
            Exit Sub
        End Try
        NetStream = client.GetStream()
        ' Fixed 1400-byte buffer; unused bytes stay zero, and the count actually read is not
        ' passed on.
        Dim result(1399) As Byte
        NetStream.Read(result, 0, result.Count)
        ' Nothing compares as zero for a byte here, so a reply whose first byte is 0 raises no
        ' event.
        If result(0) <> Nothing Then
            RaiseEvent DataReceived(Me, New EventArgs, result)   ' Bytearray übergeben
        End If

    End Sub

End Class
