// Stand-in for the UA TCP channel (the UA wire protocol and secure channel are not rebuilt): one TCP
// connection of the loopback transport, carrying length-prefixed LoopbackMessage frames. The client
// side matches responses to requests by request id; the server side hands requests to its handler.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace NormeTra.UaBase
{
    /// <summary>
    /// The states of a connection.
    /// </summary>
    public enum ConnectionState
    {
        Connected,
        Disconnected,
        Disposed
    }

    /// <summary>
    /// A connection of the transport.
    /// </summary>
    public interface IProtocolConnection
    {
        ConnectionState State { get; }
    }

    /// <summary>
    /// A connection of the loopback transport.
    /// </summary>
    internal sealed class LoopbackConnection : IProtocolConnection, IDisposable
    {
        private readonly TcpClient m_client;
        private readonly NetworkStream m_stream;
        private readonly object m_sendLock = new object();
        private readonly Dictionary<uint, LoopbackMessage> m_responses = new Dictionary<uint, LoopbackMessage>();
        private int m_lastRequestId;

        public LoopbackConnection(TcpClient client)
        {
            m_client = client;
            m_client.NoDelay = true;
            m_stream = client.GetStream();
            State = ConnectionState.Connected;
        }

        /// <summary>
        /// Connects to the host and port of the URL; "localhost" and this machine's name are the IPv4
        /// loopback address that the listeners use.
        /// </summary>
        public static LoopbackConnection Connect(Uri url, int timeout)
        {
            TcpClient client = new TcpClient(AddressFamily.InterNetwork);
            IAsyncResult result = url.IsLoopback || String.Equals(url.Host, Dns.GetHostName(), StringComparison.OrdinalIgnoreCase)
                ? client.BeginConnect(IPAddress.Loopback, url.Port, null, null)
                : client.BeginConnect(url.Host, url.Port, null, null);

            if (!result.AsyncWaitHandle.WaitOne(timeout))
            {
                client.Close();
                throw new StatusException(StatusCodes.BadTimeout, "No connection to " + url + ".");
            }

            try
            {
                client.EndConnect(result);
            }
            catch (SocketException e)
            {
                client.Close();
                throw new StatusException(StatusCodes.BadNotConnected, "No connection to " + url + ": " + e.Message);
            }

            return new LoopbackConnection(client);
        }

        public ConnectionState State { get; private set; }

        /// <summary>
        /// Raised on the reader thread for each request (server side) or notification (client side).
        /// </summary>
        public event Action<LoopbackConnection, LoopbackMessage> MessageReceived;

        /// <summary>
        /// Raised once when the connection is closed by either side.
        /// </summary>
        public event Action<LoopbackConnection> Closed;

        /// <summary>
        /// Starts the thread that reads the incoming frames.
        /// </summary>
        public void StartReading()
        {
            Thread thread = new Thread(ReadLoop) { IsBackground = true, Name = "LoopbackConnection" };
            thread.Start();
        }

        public void Send(LoopbackMessage message)
        {
            byte[] frame = message.ToFrame();

            lock (m_sendLock)
            {
                m_stream.Write(BitConverter.GetBytes(frame.Length), 0, 4);
                m_stream.Write(frame, 0, frame.Length);
            }
        }

        /// <summary>
        /// Creates a request with the next request id.
        /// </summary>
        public LoopbackMessage CreateRequest(LoopbackService service)
        {
            return new LoopbackMessage(service, (uint)Interlocked.Increment(ref m_lastRequestId));
        }

        /// <summary>
        /// Sends the request and waits for its response; a bad response status is thrown as StatusException.
        /// </summary>
        public LoopbackMessage Invoke(LoopbackMessage request, int timeout)
        {
            if (State != ConnectionState.Connected)
            {
                throw new StatusException(StatusCodes.BadNotConnected, "The connection is closed.");
            }

            LoopbackMessage response;
            Send(request);

            lock (m_responses)
            {
                DateTime deadline = DateTime.UtcNow.AddMilliseconds(timeout);

                while (!m_responses.TryGetValue(request.RequestId, out response))
                {
                    TimeSpan left = deadline - DateTime.UtcNow;

                    if (State != ConnectionState.Connected)
                    {
                        throw new StatusException(StatusCodes.BadConnectionClosed, "The connection was closed.");
                    }

                    if (left <= TimeSpan.Zero || !Monitor.Wait(m_responses, left))
                    {
                        throw new StatusException(StatusCodes.BadTimeout, "No response to " + request.Service + ".");
                    }
                }

                m_responses.Remove(request.RequestId);
            }

            if (new StatusCode(response.Status).IsBad())
            {
                throw new StatusException(new StatusCode(response.Status), response.ReadString());
            }

            return response;
        }

        private void ReadLoop()
        {
            try
            {
                byte[] length = new byte[4];

                while (ReadExactly(length))
                {
                    byte[] frame = new byte[BitConverter.ToInt32(length, 0)];

                    if (!ReadExactly(frame))
                    {
                        break;
                    }

                    LoopbackMessage message = LoopbackMessage.FromFrame(frame);

                    if (message.Service == LoopbackService.Response)
                    {
                        lock (m_responses)
                        {
                            m_responses[message.RequestId] = message;
                            Monitor.PulseAll(m_responses);
                        }
                    }
                    else if (MessageReceived != null)
                    {
                        MessageReceived(this, message);
                    }
                }
            }
            catch (IOException)
            {
            }
            catch (ObjectDisposedException)
            {
            }
            finally
            {
                Close(ConnectionState.Disconnected);
            }
        }

        private bool ReadExactly(byte[] buffer)
        {
            int offset = 0;

            while (offset < buffer.Length)
            {
                int count = m_stream.Read(buffer, offset, buffer.Length - offset);

                if (count <= 0)
                {
                    return false;
                }

                offset += count;
            }

            return true;
        }

        private void Close(ConnectionState state)
        {
            bool wasOpen;

            lock (m_responses)
            {
                wasOpen = State == ConnectionState.Connected;
                State = state;
                Monitor.PulseAll(m_responses);
            }

            if (wasOpen)
            {
                m_client.Close();
                Closed?.Invoke(this);
            }
        }

        public void Dispose()
        {
            Close(ConnectionState.Disposed);
        }
    }
}
