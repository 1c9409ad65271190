// Part of the stand-in for the NDde library (see DdeServer.cs): the wire between a DdeClient and a DdeServer of any
// process on this machine. Each registered service listens on a loopback TCP port of its own, chosen free when it
// registers; a file named after the service in the services folder (NDDE_SERVICES, else NDde-<user> in the temp
// folder) holds that port, so that clients find it. A message is one record: operation, name, value, format, data.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace NDde
{
    internal enum DdeOperation : byte
    {
        Hello, Connect, Request, Poke, Execute, StartAdvise, StopAdvise, Reply, Advise
    }

    internal sealed class DdeMessage
    {
        public DdeOperation Operation;
        /// <summary>Service, item or command; in a refused reply the reason.</summary>
        public string Name = "";
        /// <summary>Topic of a Connect.</summary>
        public string Value = "";
        /// <summary>Clipboard format; in a reply 1 when the server processed the operation.</summary>
        public int Format;
        public byte[] Data;
    }

    internal sealed class DdeChannel : IDisposable
    {
        private readonly TcpClient m_client;
        private readonly NetworkStream m_stream;
        private readonly BinaryReader m_reader;

        public DdeChannel(TcpClient client)
        {
            m_client = client;
            // a request waits for its answer: no holding back of small messages.
            m_client.NoDelay = true;
            m_stream = client.GetStream();
            m_reader = new BinaryReader(m_stream);
        }

        /// <summary>
        /// Milliseconds a Receive waits before it throws an IOException; 0 waits without end.
        /// </summary>
        public int ReceiveTimeout
        {
            set { m_client.ReceiveTimeout = value; }
        }

        /// <summary>
        /// The file that holds the port of the service's server.
        /// </summary>
        public static string ServicePath(string service)
        {
            string folder = Environment.GetEnvironmentVariable("NDDE_SERVICES");
            if (String.IsNullOrEmpty(folder)) folder = Path.Combine(Path.GetTempPath(), "NDde-" + Environment.UserName);
            Directory.CreateDirectory(folder);
            return Path.Combine(folder, service.ToLowerInvariant() + ".port");
        }

        /// <summary>
        /// A channel to the port registered for the service; null when none is registered or nothing listens there.
        /// </summary>
        public static DdeChannel Open(string service)
        {
            string path = ServicePath(service);
            int port;
            if (!File.Exists(path) || !Int32.TryParse(File.ReadAllText(path).Trim(), out port)) return null;

            TcpClient client = new TcpClient();
            try
            {
                client.Connect(IPAddress.Loopback, port);
            }
            catch (SocketException)
            {
                client.Close();
                return null;
            }
            return new DdeChannel(client);
        }

        /// <summary>
        /// Writes the message to the connection in one piece.
        /// </summary>
        public void Send(DdeMessage message)
        {
            MemoryStream record = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(record);
            writer.Write((byte)message.Operation);
            writer.Write(message.Name ?? "");
            writer.Write(message.Value ?? "");
            writer.Write(message.Format);
            writer.Write(message.Data == null ? -1 : message.Data.Length);
            if (message.Data != null) writer.Write(message.Data);
            writer.Flush();

            lock (m_stream)
            {
                record.WriteTo(m_stream);
            }
        }

        /// <summary>
        /// The next message; an IOException once the other side has closed.
        /// </summary>
        public DdeMessage Receive()
        {
            DdeMessage message = new DdeMessage();
            message.Operation = (DdeOperation)m_reader.ReadByte();
            message.Name = m_reader.ReadString();
            message.Value = m_reader.ReadString();
            message.Format = m_reader.ReadInt32();
            int length = m_reader.ReadInt32();
            message.Data = length < 0 ? null : m_reader.ReadBytes(length);
            return message;
        }

        public void Dispose()
        {
            m_client.Close();
        }
    }
}
