Imports System.IO
Imports System.Net.Sockets
''' <summary>Diese Klasse kopppelt eine TcpClient Instanz an ein
''' Stream Objekt um Ihnen den Datenaustausch über diesen Kanal zu ermöglichen '''</summary>
Public Class ClientStates

#Region "Felder"

    ' Der Stream kann geöffnet und geschlossen werden, obwohl ein Instanz
    ' der TcpState Verbindung bestehen bleibt
    Private closed_ As Boolean

    ' The associated Tcp Client
    Private client_ As TcpClient

    ' Der Stream zu setzen/komprimieren
    Private stream_ As Stream

#End Region

    ''' <summary>
    ''' The client must already be connected, since GetStream throws otherwise; one instance wraps
    ''' exactly one client.
    ''' </summary>
    Public Sub New(ByVal client As TcpClient)
        ' the only valid constructor
        Me.closed_ = False
        Me.client_ = client
        Me.stream_ = client.GetStream
        ' Writer and Reader share the one network stream. The writer buffers, so text reaches the
        ' peer only after Flush.
        Me.Writer_ = New StreamWriter(Me.stream_)
        Me.Reader_ = New StreamReader(Me.stream_)
    End Sub

#Region "Eigenschaften"

    ' Wahrheitswert, der Auskunft darüber gibt, ob wir das Objekt
    ' geschlossen haben oder nicht (soll die Verbindung getrennt werden?)
    Public ReadOnly Property Closed As Boolean
        Get
            Return Me.closed_
        End Get
    End Property

    ' Eigenschaftsbezeichner um elegant Zugriff auf Client-Eigenschaften
    ' zu erhalten
    Public ReadOnly Property Client As TcpClient
        Get
            Return Me.client_
        End Get
    End Property

#End Region

#Region "Reader und Writer"

    ' Stream Writer and Reader-Eigenschaften
    Private Writer_ As StreamWriter
    Private Reader_ As StreamReader

    ' Eigenschaftsbezeichner um einfach auf den Reader und den Writer
    ' zuzugreifen, ohne die Notwendigkeit den Reader oder Writer
    ' direkt instanziieren (erstellen) oder vom Stream ableiten
    Public ReadOnly Property Writer As StreamWriter
        Get
            Return Me.Writer_
        End Get
    End Property

    Public ReadOnly Property Reader As StreamReader
        Get
            Return Me.Reader_
        End Get
    End Property
  
#End Region
  
    ' Schließt die Verbindung, falls sie noch offen ist
    Public Sub Close()
        ' The flag makes repeated calls harmless: the client is closed at most once, and Closed
        ' stays true afterwards.
        If Not Me.closed_ Then
            Me.closed_ = True
            ' Closing the client also closes the stream under Reader and Writer; text still
            ' buffered in Writer is not sent.
            Me.client_.Close()
        End If
    End Sub

End Class

''' <summary>Sammelklasse für alle Clients welche die Verbindung zum Server
''' aufgebaut haben. Der TCP Server wird die Klasse direkt instanziieren,
''' aber von innen heraus zur Verfügung stellen, um das Abrufen aller
''' verbundenen Clients zu vereinfachen. '''</summary>
Public Class ClientStateCollection
    Inherits List(Of ClientStates)

    ' Benutzerdefinierter Indexer um direkt über einen Index auf den Client zugreifen
    ' zu können. Es besteht keine Notwendigkeit auf die Liste per List.Item eigenschaft
    ' zuzugreifen oder als Array zu indizieren, was eine Eigenschaft von IList(T) ist

    ' Beispiele: tcpStateList("TestClient"), tcpStateList.Item("TestClient")

    Public Default ReadOnly Property Item(ByVal name As String) As ClientStates
        Get
            ' Stays Nothing when no entry matches, so callers must check before use.
            Dim result As ClientStates = Nothing
            For Each client As ClientStates In Me
                ' Compares against the remote endpoint text, address and port, so a name without
                ' the port never matches; the first match wins.
                If client.Client.Client.RemoteEndPoint.ToString = name Then
                    result = client
                    Exit For
                End If
            Next
            Return result
        End Get
    End Property

End Class
''' <summary>Statische Hilfsklasse, welche die Funktionalität des TCP Servers
''' kapselt. Statt einer konkreten Instanz, können alle Eigenschaften statisch
''' aufgerufen werden. '''</summary>
Public Class TcpServerStates

#Region "Felder"

    ' Statische Instanz des TcpListener
    Private Shared listener_ As TcpListener
    ' Statische Sammelliste für alle Clientverbindungen
    Private Shared state_ As New ClientStateCollection
#End Region

#Region "Eigenschaften"

    ' Eigenschaftsbezeichner um Zugriff auf den TcpListener zu erhalten
    Public Shared ReadOnly Property Listener As TcpListener
        Get
            Return TcpServerStates.listener_
        End Get
    End Property

    ' Eigenschaftsbezeichner um Zugriff auf die Clients welche
    ' verbunden sind, zu erhalten.
    Public Shared ReadOnly Property State As ClientStateCollection
        Get
            ' Returns the shared list itself, so changes made through it are seen by every caller.
            Return TcpServerStates.state_
        End Get
    End Property

#End Region
    ' Prozedur um Client zur Sammelliste hinzuzufügen. Diese wird intern
    ' von der standardmäßigen Client Accept-Routine aufgerufen.
    Public Shared Sub AddClientStates(ByVal client As ClientStates)
        ' There is no duplicate check; adding the same instance twice lists it twice.
        TcpServerStates.state_.Add(client)
    End Sub

End Class
