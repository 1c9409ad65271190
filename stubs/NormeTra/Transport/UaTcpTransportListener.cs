// Stand-in for the UA SDK's TCP transport listener (the UA wire protocol is not rebuilt): listens on
// the loopback address at the port of an opc.tcp URL and serves LoopbackConnection frames; a client
// connection that opens with a ReverseHello frame is reported as an incoming reverse connection.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;

namespace NormeTra.UaBase
{
    /// <summary>
    /// A listener of the transport.
    /// </summary>
    public interface ITransportListener : IDisposable
    {
        event EventHandler<IncomingReverseConnectionOpenedEventArgs> IncomingReverseConnectionOpened;
        event EventHandler<IncomingReverseConnectionClosedEventArgs> IncomingReverseConnectionClosed;
        void Close();
    }

    /// <summary>
    /// The settings a listener is opened with.
    /// </summary>
    public class TransportListenerSettings
    {
        public IProtocolFactory ProtocolFactory { get; set; }
        public object ProtocolSettings { get; set; }
        public EndpointConfiguration Configuration { get; set; }
        public ISecurityProvider SecurityProvider { get; set; }
        public bool EnableReverseConnect { get; set; }
        public bool DisableNormalConnect { get; set; }
        public MessageContext MessageContext { get; set; }

        /// <summary>
        /// Processes a request (fills the response); set by the server that opens the listener.
        /// </summary>
        internal Action<LoopbackConnection, LoopbackMessage, LoopbackMessage> RequestHandler { get; set; }
    }

    /// <summary>
    /// What a server sends in its reverse hello.
    /// </summary>
    public class ReverseConnectData
    {
        public string ServerUri { get; set; }
        public string EndpointUrl { get; set; }
    }

    public class IncomingReverseConnectionOpenedEventArgs : EventArgs
    {
        public IProtocolConnection Connection { get; set; }
        public ReverseConnectData ConnectData { get; set; }
    }

    public class IncomingReverseConnectionClosedEventArgs : EventArgs
    {
        public IProtocolConnection Connection { get; set; }
    }

    /// <summary>
    /// Listens on the loopback address at the port of the URL.
    /// </summary>
    public class UaTcpTransportListener : ITransportListener
    {
        private TcpListener m_listener;
        private TransportListenerSettings m_settings;
        private readonly List<LoopbackConnection> m_connections = new List<LoopbackConnection>();

        public event EventHandler<IncomingReverseConnectionOpenedEventArgs> IncomingReverseConnectionOpened;
        public event EventHandler<IncomingReverseConnectionClosedEventArgs> IncomingReverseConnectionClosed;

        /// <summary>
        /// Starts listening at the port of the URL (default 4840).
        /// </summary>
        public void Open(Uri url, TransportListenerSettings settings)
        {
            m_settings = settings ?? new TransportListenerSettings();
            m_listener = new TcpListener(IPAddress.Loopback, url.Port > 0 ? url.Port : 4840);
            m_listener.Start();
            m_listener.BeginAcceptTcpClient(OnAccept, m_listener);
        }

        private void OnAccept(IAsyncResult result)
        {
            TcpListener listener = (TcpListener)result.AsyncState;
            LoopbackConnection connection;

            try
            {
                connection = new LoopbackConnection(listener.EndAcceptTcpClient(result));
                listener.BeginAcceptTcpClient(OnAccept, listener);
            }
            catch (ObjectDisposedException)
            {
                return;
            }
            catch (SocketException)
            {
                return;
            }

            lock (m_connections)
            {
                m_connections.Add(connection);
            }

            connection.MessageReceived += OnMessage;
            connection.Closed += OnClosed;
            connection.StartReading();
        }

        private void OnMessage(LoopbackConnection connection, LoopbackMessage request)
        {
            if (request.Service == LoopbackService.ReverseHello)
            {
                if (m_settings.EnableReverseConnect)
                {
                    ReverseConnectData data = new ReverseConnectData { ServerUri = request.ReadString(), EndpointUrl = request.ReadString() };
                    IncomingReverseConnectionOpened?.Invoke(this, new IncomingReverseConnectionOpenedEventArgs { Connection = connection, ConnectData = data });
                }

                return;
            }

            LoopbackMessage response = new LoopbackMessage(LoopbackService.Response, request.RequestId);

            try
            {
                if (m_settings.DisableNormalConnect || m_settings.RequestHandler == null)
                {
                    throw new StatusException(StatusCodes.BadServiceUnsupported, "The listener accepts no requests.");
                }

                m_settings.RequestHandler(connection, request, response);
            }
            catch (Exception e)
            {
                StatusException se = e as StatusException;
                response = new LoopbackMessage(LoopbackService.Response, request.RequestId);
                response.Status = se != null ? se.StatusCode.Code : StatusCodes.BadInternalError;
                response.WriteString(e.Message);
            }

            try
            {
                connection.Send(response);
            }
            catch (Exception)
            {
                connection.Dispose();
            }
        }

        private void OnClosed(LoopbackConnection connection)
        {
            lock (m_connections)
            {
                m_connections.Remove(connection);
            }

            IncomingReverseConnectionClosed?.Invoke(this, new IncomingReverseConnectionClosedEventArgs { Connection = connection });
        }

        /// <summary>
        /// Stops listening and closes the open connections.
        /// </summary>
        public void Close()
        {
            if (m_listener != null)
            {
                m_listener.Stop();
                m_listener = null;
            }

            LoopbackConnection[] connections;

            lock (m_connections)
            {
                connections = m_connections.ToArray();
            }

            foreach (LoopbackConnection connection in connections)
            {
                connection.Dispose();
            }
        }

        public void Dispose()
        {
            Close();
        }
    }
}
