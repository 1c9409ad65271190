' A TCP server that accepts up to a set number of client connections on one port, reads messages
' from each client on its own thread and hands every message to DataReceived as a
' Main.TcpIpStream. StartTcpServer runs StartServer on a new thread. StartServer sizes the
' per-slot arrays Client, stream, t and arrVerbindungenTcp and fills free slots with accepted
' clients. RecieveStream tells binary messages (a 128-byte header plus a data part) from text
' messages ended by a carriage return, and frees its slot when the connection ends. SendStream
' finds a slot by its remote endpoint string, and CloseTcpServer shuts down every connection and
' the listener.
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports System.Text
Imports System.IO
Imports System.io.ports
Public Class TcpIp

    'Variablen TCPClient
    Private Listener As TcpListener
    Private NetSream As NetworkStream
    Private MainThread As Thread

    'Variablen TCP-Server
    Private Client() As TcpClient
    ''' <summary>
    ''' Shared by all instances, unlike Client, which each instance holds itself.
    ''' </summary>
    Private Shared stream() As NetworkStream
    Private Server As TcpListener
    Private t() As Threading.Thread
    Private Ausgabe As String
    Private TcpServergestartet As Boolean
    ''' <summary>
    ''' Remote endpoint text per slot; SendStream matches against it, and an empty entry marks a
    ''' freed slot.
    ''' </summary>
    Public Shared arrVerbindungenTcp() As String

    ''' <summary>
    ''' Lets the port and the client count travel to the server thread as one start argument.
    ''' </summary>
    Private Structure ServerData
        Public Port As Integer
        ''' <summary>
        ''' A Byte, so a client count above 255 throws an OverflowException when StartTcpServer
        ''' assigns it.
        ''' </summary>
        Public Clients As Byte
    End Structure

    Event DataReceived(ByVal sender As System.Object, ByVal e As System.EventArgs, ByVal Data As Main.TcpIpStream)

    'Enumeration  der TCP/Ip Programmierung
    Enum TcpIpPackage As Short
        ''' <summary>
        ''' The values are byte offsets into the 128-byte header; Haeder and TcpIdent share offset
        ''' 0, and DataLength is used below as offset 12.
        ''' </summary>
        Haeder = 0
        TcpIdent = 0
        PlcType = 3
        RequestId = 4
        MClass = 6
        MNo = 8
        ErrorState = 10
        DataLength = 12
        MaxRecords = 46
        Data = 128
    End Enum

#Region "TCPIP - Server"

    Public Sub StartTcpServer(ByVal Clients As Integer, ByVal Port As Integer)

        Dim Data As New ServerData
        Data.Clients = Clients
        Data.Port = Port

        Try
            MainThread = New Thread(AddressOf StartServer)
            MainThread.Start(Data)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Sub CloseTcpServer()
        Try
            'verbindungen Schliessen
            For x = 0 To arrVerbindungenTcp.Length - 1
                ' Any error is swallowed, including the one when the server was never started and
                ' the arrays are still Nothing.
                If Not stream(x) Is Nothing Then
                    stream(x).Close()
                End If
                If Not Client(x) Is Nothing Then
                    Client(x).Close()
                End If
            Next

            'server herunterfahren
            Server.Stop()
            ' Server.Stop makes the blocking AcceptTcpClient throw, so StartServer leaves its loop
            ' and clears the flag, which ends this wait.
            While (TcpServergestartet)
                Threading.Thread.Sleep(1)
            End While
        Catch ex As Exception

        End Try


    End Sub

    Private Sub StartServer(ByVal ServerData As ServerData)
        Try
            ' The upper bound is Clients - 1, so Clients = 4 gives slots 0 to 3 in every array.
            ReDim Client(ServerData.Clients - 1)
            ReDim stream(ServerData.Clients - 1)
            ReDim t(ServerData.Clients - 1)
            ReDim arrVerbindungenTcp(ServerData.Clients - 1)

            'server instanzieren
            Server = New TcpListener(New IPEndPoint(IPAddress.Any, ServerData.Port))
            Server.Start()
            TcpServergestartet = True

            While (TcpServergestartet)

                Try

                    ' AcceptTcpClient blocks, so free slots are filled one at a time. When all
                    ' slots are taken, the loop only sleeps and rescans for slots that
                    ' RecieveStream has set back to Nothing.
                    For index As Integer = 0 To ServerData.Clients - 1
                        If (Client(index) Is Nothing) Then

                            'Neuen Client annehmen
                            Client(index) = Server.AcceptTcpClient()
                            stream(index) = Client(index).GetStream()
                            arrVerbindungenTcp(index) = Client(index).Client.RemoteEndPoint.ToString

                            'In neuen Thread legen
                            t(index) = New Threading.Thread(AddressOf RecieveStream)
                            t(index).Priority = ThreadPriority.AboveNormal
                            ' The slot number is the thread argument and selects this client's
                            ' entries in the shared arrays.
                            t(index).Start(index)

                        End If
                    Next index

                Catch ex As Exception
                    Exit While

                End Try

                Threading.Thread.Sleep(10)

            End While


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        TcpServergestartet = False
    End Sub

    Private Sub RecieveStream(ByVal index As Byte)
        Dim TcpIPDataPresent As Boolean = False
        'Endlosthread starten, der in der reto kommt, solage der client verbunden ist
        Try
            While (Client(index).Connected)
                Dim intIndex As Integer = index
                Try
                    'Buffer erstellen
                    Dim GetBuffer(Client(intIndex).ReceiveBufferSize) As Byte
                    stream(intIndex).Read(GetBuffer, 0, 2)
                    ' A Byte compared with Nothing is compared with 0, so a first byte of 0 counts
                    ' as no message.
                    If Not GetBuffer(0) = Nothing Then
                        TcpIPDataPresent = True
                        Dim strData As String
                        Dim input As Integer

                        'Daten verarbeiten-----------------------------------------------------------------------------------
                        Dim TcpIpData As New Main.TcpIpStream
                        TcpIpData.Address = arrVerbindungenTcp(intIndex) 'IP-Adresse

                        ' Two marker bytes of 51 select binary framing: the header is read in
                        ' full, then the data length taken from it.
                        If GetBuffer(0) = 51 And GetBuffer(1) = 51 Then 'Binary Data

                            'Nicht einfache Kommunikation soll der Mes in diesem Fall nicht auf das senden  reagieren
                            ''mit einfacher tcp/ip Kommunikation binär' wäre oben 34 und 33
                            TcpIpData.bSimple = False

                            'Headerdaten aus dem Buffer lesen
                            TcpIpData.strData = ""
                            ' The header holds the two marker bytes, followed by the 126 bytes
                            ' that ReadAll reads to the start of GetBuffer.
                            Dim ByteArrHeader(127) As Byte
                            TcpIpData.Header = ByteArrHeader
                            TcpIpData.Header(0) = GetBuffer(0)
                            TcpIpData.Header(1) = GetBuffer(1)
                            ReadAll(stream(intIndex), GetBuffer, 126)

                            'Header
                            For i = 0 To 125
                                TcpIpData.Header(i + 2) = GetBuffer(i)
                            Next


                            'Datengröße aus dem Haeder auslesen
                            Dim Datalength As Integer
                            ' Header byte 3, the PlcType offset, sets the byte order of the length
                            ' at offsets 12 and 13. With type 2 and bytes 0x00, 0x10, tmp becomes
                            ' 0x10, 0x00, which gives 16. Any other type leaves Datalength at 0.
                            If TcpIpData.Header(3) = 1 Then  '1=SPS; 2=Server
                                'Little endian
                                Datalength = BitConverter.ToInt16(TcpIpData.Header, TcpIpPackage.DataLength)
                            ElseIf TcpIpData.Header(3) = 2 Then  '1=SPS; 2=Server
                                'Big Endian
                                Dim tmp(1) As Byte
                                For i = 0 To 1
                                    tmp(1 - i) = TcpIpData.Header(TcpIpPackage.DataLength + i)
                                Next
                                Datalength = BitConverter.ToInt16(tmp, 0)
                            End If


                            'Datenteil einlesen
                            Dim BytArrData(Datalength - 1) As Byte
                            If Datalength > 0 Then
                                ReadAll(stream(intIndex), BytArrData, Datalength)
                            End If
                            TcpIpData.Data = BytArrData
                            'Data Recieved Event verschicken-----------------------------------------------------------------------------------
                            Dim evendata As New EventArgs
                            'Falls die Datenverarbeitung des Main forms, woanders noch nicht fertig ist
                            While (Main.bBusy)
                                Threading.Thread.Sleep(1)
                            End While
                            RaiseEvent DataReceived(Me, evendata, TcpIpData)

                        ElseIf GetBuffer(0) = 52 And GetBuffer(1) = 52 Then 'Simple Data

                            'Bis Anfang von Readstream buffer einlesen
                            Dim bytarr(0) As Byte
                            bytarr(0) = 0
                            Dim i As Integer = 0
                            ' Reads one byte at a time up to and including the carriage return and
                            ' stores it after the two marker bytes. A line longer than the buffer
                            ' throws and ends the connection loop.
                            While Not bytarr(0) = 13 'Bis zum Ende der Übertragung= Carrige Return
                                stream(intIndex).Read(bytarr, 0, 1)
                                GetBuffer(i + 2) = bytarr(0)
                                i += 1
                                Threading.Thread.Sleep(1)
                            End While

                            'Text decodieren
                            Dim strText As String = Encoding.ASCII.GetString(GetBuffer)

                            'Nur einfache TCP/ip Kommunikation, und Str
                            TcpIpData.bSimple = True
                            ' The decoded text covers the whole buffer: the two marker bytes, the
                            ' carriage return and the unused zero bytes, which become null
                            ' characters.
                            TcpIpData.strData = strText
                            'Binäre Daten sind leer
                            Dim barr(127) As Byte
                            ' Text messages still carry a 128-byte header, with every byte zero.
                            TcpIpData.Header = barr

                            'Data Recieved Event verschicken-----------------------------------------------------------------------------------
                            Dim evendata As New EventArgs
                            'Falls die Datenverarbeitung des Main forms, woanders noch nicht fertig ist
                            While (Main.bBusy)
                                Threading.Thread.Sleep(1)
                            End While

                            RaiseEvent DataReceived(Me, evendata, TcpIpData)
                        End If
                    End If

                    ' A single zero byte goes back to the client only when no message was
                    ' recognised in this pass.
                    If Not TcpIPDataPresent Then
                        'Kein senden bei einfacher Kommunikation
                        Dim buffer(0) As Byte
                        stream(intIndex).Write(buffer, 0, 1)
                    End If

                    TcpIPDataPresent = False
                Catch e As Exception
                    ' Any read or event error ends the loop, and the cleanup below then frees the
                    ' slot.
                    Exit While
                End Try

                Threading.Thread.Sleep(1)
            End While

            'Close client on disconnect
            stream(index).Close()
            Client(index).Close()
            Client(index) = Nothing
            arrVerbindungenTcp(index) = ""
        Catch e As Exception
        End Try
    End Sub
#End Region


    'Liest Count Bytes ganz, auch wenn sie in mehreren Segmenten ankommen; eine getrennte Verbindung wirft
    Private Shared Sub ReadAll(ByVal Source As NetworkStream, ByVal Buffer() As Byte, ByVal Count As Integer)
        Dim Gelesen As Integer = 0
        While Gelesen < Count
            Dim Anzahl As Integer = Source.Read(Buffer, Gelesen, Count - Gelesen)
            If Anzahl = 0 Then Throw New IOException("Verbindung getrennt")
            Gelesen += Anzahl
        End While
    End Sub

    ''' <summary>
    ''' Only the first slot whose endpoint text equals Address is written to; an address with no
    ''' match sends nothing and raises no error.
    ''' </summary>
    Public Sub SendStream(ByVal SendArr() As Byte, ByVal Address As String)

        Try


            For i = 0 To arrVerbindungenTcp.Length - 1
                Dim index As Integer
                If arrVerbindungenTcp(i) = Address Then
                    index = i

                    ' Fetches the client's stream again rather than using the stream array, and
                    ' keeps it in NetSream.
                    NetSream = Client(index).GetStream()
                    NetSream.Write(SendArr, 0, SendArr.Length)

                    Exit For
                End If
            Next

        Catch ex As Exception
            Dim msg As New clMessage
            ' Send failures are not thrown to the caller; they are only passed to clMessage.
            msg.WriteMessage(0, "Error on send to plc: " & ex.Message, 2)
        End Try
    End Sub

End Class
