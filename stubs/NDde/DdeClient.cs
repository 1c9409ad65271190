// Stand-in for the NDde library's DDE client (NDde.Client.DdeClient over the Windows DDEML): a conversation with a
// DdeServer of this process, found by its service name (see DdeServer.cs). Requests, pokes, executes and advise
// loops call the server's handlers directly; a refused operation throws InvalidOperationException.
using System;
using NDde.Server;

namespace NDde.Client
{
    public sealed class DdeClient : IDisposable
    {
        private DdeServer m_server;
        private DdeConversation m_conversation;

        public DdeClient(string service, string topic)
        {
            Service = service;
            Topic = topic;
        }

        public string Service { get; private set; }
        public string Topic { get; private set; }
        public bool IsConnected { get { return m_conversation != null; } }

        /// <summary>Raised with the item name and data each time the server advises an item of an advise loop.</summary>
        public event EventHandler<DdeAdviseEventArgs> Advise;

        public void Connect()
        {
            m_conversation = DdeServer.Connect(Service, Topic, out m_server);
        }

        public void Disconnect()
        {
            if (m_conversation != null)
            {
                m_server.Disconnect(m_conversation);
                m_conversation = null;
            }
        }

        public byte[] Request(string item, int format)
        {
            DdeServer.RequestResult result = m_server.Request(Conversation(), item, format);
            if (!result.Processed)
            {
                throw new InvalidOperationException("The server did not process the request for " + item + ".");
            }
            return result.Data;
        }

        public void Poke(string item, byte[] data, int format)
        {
            if (!m_server.Poke(Conversation(), item, data, format).IsProcessed)
            {
                throw new InvalidOperationException("The server did not process the poke of " + item + ".");
            }
        }

        public void Execute(string command)
        {
            if (!m_server.Execute(Conversation(), command).IsProcessed)
            {
                throw new InvalidOperationException("The server did not process the command.");
            }
        }

        public void StartAdvise(string item, int format)
        {
            if (!m_server.StartAdvise(Conversation(), item, format, (name, data) => OnAdvise(name, data, format)))
            {
                throw new InvalidOperationException("The server refused the advise loop on " + item + ".");
            }
        }

        public void StopAdvise(string item)
        {
            m_server.StopAdvise(Conversation(), item);
        }

        public void Dispose()
        {
            Disconnect();
        }

        private void OnAdvise(string item, byte[] data, int format)
        {
            EventHandler<DdeAdviseEventArgs> handler = Advise;
            if (handler != null)
            {
                handler(this, new DdeAdviseEventArgs(item, data, format));
            }
        }

        private DdeConversation Conversation()
        {
            if (m_conversation == null)
            {
                throw new InvalidOperationException("The client is not connected.");
            }
            return m_conversation;
        }
    }

    public sealed class DdeAdviseEventArgs : EventArgs
    {
        public DdeAdviseEventArgs(string item, byte[] data, int format)
        {
            Item = item;
            Data = data;
            Format = format;
        }

        public string Item { get; private set; }
        public byte[] Data { get; private set; }
        public int Format { get; private set; }
    }
}
