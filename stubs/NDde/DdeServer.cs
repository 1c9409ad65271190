// Stand-in for the NDde library's DDE server (NDde.Server.DdeServer over the Windows DDEML). There is no DDEML here:
// Register listens on a loopback port and publishes it under the service name (DdeChannel.cs), where a DdeClient
// (NDde.Client) of any process on this machine finds it. Each client connection is one conversation: connect with
// service and topic, requests, pokes, executes and advise loops reach the overrides, and Advise pushes the data of
// OnAdvise to the clients that advise the item. The overrides run one at a time, as on DDEML's one thread. No window
// messages, no clipboard formats beyond the number the caller passes.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace NDde.Server
{
    /// <summary>One client conversation with a server on a topic.</summary>
    public sealed class DdeConversation
    {
        private static long s_lastHandle;

        internal DdeConversation(string service, string topic, DdeChannel channel)
        {
            Service = service;
            Topic = topic;
            Channel = channel;
            Handle = new IntPtr(Interlocked.Increment(ref s_lastHandle));
        }

        public IntPtr Handle { get; private set; }
        public string Service { get; private set; }
        public string Topic { get; private set; }

        internal DdeChannel Channel { get; private set; }

        /// <summary>Advise loops of this conversation: item name to clipboard format.</summary>
        internal readonly Dictionary<string, int> AdviseLoops = new Dictionary<string, int>();
    }

    public abstract class DdeServer : IDisposable
    {
        /// <summary>Milliseconds Register waits for the answer of the server registered before it.</summary>
        private const int HelloTimeout = 5000;

        private readonly List<DdeConversation> m_conversations = new List<DdeConversation>();
        /// <summary>Held while an override runs.</summary>
        private readonly object m_sync = new object();
        private TcpListener m_listener;

        protected DdeServer(string service)
        {
            Service = service;
        }

        public string Service { get; private set; }

        public bool IsRegistered { get { return m_listener != null; } }

        /// <summary>
        /// Makes the service name known to clients; a name that a running server holds is refused. A name left behind
        /// by a server whose process ended is taken over.
        /// </summary>
        public virtual void Register()
        {
            lock (m_sync)
            {
                if (IsRegistered) return;
                if (IsServed(Service))
                {
                    throw new InvalidOperationException("The service " + Service + " is already registered.");
                }

                TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
                listener.Start();
                File.WriteAllText(DdeChannel.ServicePath(Service), ((IPEndPoint)listener.LocalEndpoint).Port.ToString());
                m_listener = listener;
                new Thread(() => Accept(listener)) { IsBackground = true, Name = "DDE server " + Service }.Start();
            }
        }

        /// <summary>Withdraws the service name and ends every open conversation.</summary>
        public virtual void Unregister()
        {
            DdeConversation[] open;
            lock (m_sync)
            {
                if (m_listener != null)
                {
                    m_listener.Stop();
                    m_listener = null;
                    File.Delete(DdeChannel.ServicePath(Service));
                }
                open = m_conversations.ToArray();
                m_conversations.Clear();
                foreach (DdeConversation conversation in open)
                {
                    OnDisconnect(conversation);
                }
            }
            foreach (DdeConversation conversation in open)
            {
                conversation.Channel.Dispose();
            }
        }

        /// <summary>Tells every advise loop on topic/item that the item changed: OnAdvise gives the data that each client receives.</summary>
        public void Advise(string topic, string item)
        {
            lock (m_sync)
            {
                foreach (DdeConversation conversation in m_conversations)
                {
                    int format;
                    if (!string.Equals(conversation.Topic, topic, StringComparison.OrdinalIgnoreCase)) continue;
                    if (!conversation.AdviseLoops.TryGetValue(item, out format)) continue;
                    byte[] data = OnAdvise(topic, item, format);
                    if (data == null) continue;
                    try
                    {
                        conversation.Channel.Send(new DdeMessage { Operation = DdeOperation.Advise, Name = item, Format = format, Data = data });
                    }
                    catch (IOException)
                    {
                        // the client is gone: its connection ends the conversation.
                    }
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing && IsRegistered)
            {
                Unregister();
            }
        }

        protected virtual bool OnBeforeConnect(string topic) { return true; }
        protected virtual void OnAfterConnect(DdeConversation conversation) { }
        protected virtual void OnDisconnect(DdeConversation conversation) { }
        protected virtual bool OnStartAdvise(DdeConversation conversation, string item, int format) { return false; }
        protected virtual void OnStopAdvise(DdeConversation conversation, string item) { }
        protected virtual ExecuteResult OnExecute(DdeConversation conversation, string command) { return ExecuteResult.NotProcessed; }
        protected virtual PokeResult OnPoke(DdeConversation conversation, string item, byte[] data, int format) { return PokeResult.NotProcessed; }
        protected virtual RequestResult OnRequest(DdeConversation conversation, string item, int format) { return RequestResult.NotProcessed; }
        protected virtual byte[] OnAdvise(string topic, string item, int format) { return null; }

        /// <summary>
        /// Whether a running server answers for the service at the port registered for it. A program that took the
        /// port over after the server's process ended may answer nothing: the name is then free.
        /// </summary>
        private static bool IsServed(string service)
        {
            using (DdeChannel channel = DdeChannel.Open(service))
            {
                if (channel == null) return false;
                try
                {
                    channel.ReceiveTimeout = HelloTimeout;
                    channel.Send(new DdeMessage { Operation = DdeOperation.Hello, Name = service });
                    return channel.Receive().Format == 1;
                }
                catch (IOException)
                {
                    return false;
                }
            }
        }

        private void Accept(TcpListener listener)
        {
            try
            {
                while (true)
                {
                    DdeChannel channel = new DdeChannel(listener.AcceptTcpClient());
                    new Thread(() => Serve(channel)) { IsBackground = true, Name = "DDE conversation " + Service }.Start();
                }
            }
            catch (Exception exception) when (exception is SocketException || exception is ObjectDisposedException || exception is InvalidOperationException)
            {
                // Unregister stopped the listener.
            }
        }

        /// <summary>
        /// Answers the messages of one client connection until it closes; its conversation then ends.
        /// </summary>
        private void Serve(DdeChannel channel)
        {
            DdeConversation conversation = null;
            try
            {
                while (true)
                {
                    DdeMessage message = channel.Receive();
                    DdeMessage reply = new DdeMessage { Operation = DdeOperation.Reply };
                    if (message.Operation == DdeOperation.Hello)
                    {
                        // answered at once, also while an override runs.
                        reply.Format = string.Equals(message.Name, Service, StringComparison.OrdinalIgnoreCase) ? 1 : 0;
                    }
                    else
                    {
                        lock (m_sync)
                        {
                            if (message.Operation == DdeOperation.Connect)
                            {
                                conversation = Connect(channel, message.Name, message.Value, reply);
                            }
                            else if (conversation == null)
                            {
                                reply.Name = "The client is not connected.";
                            }
                            else
                            {
                                Answer(conversation, message, reply);
                            }
                        }
                    }
                    channel.Send(reply);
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
                if (conversation != null) Disconnect(conversation);
                channel.Dispose();
            }
        }

        private DdeConversation Connect(DdeChannel channel, string service, string topic, DdeMessage reply)
        {
            if (!IsRegistered || !string.Equals(service, Service, StringComparison.OrdinalIgnoreCase))
            {
                reply.Name = "No DDE server registers the service " + service + ".";
                return null;
            }
            if (!OnBeforeConnect(topic))
            {
                reply.Name = "The server refused the topic " + topic + ".";
                return null;
            }
            DdeConversation conversation = new DdeConversation(Service, topic, channel);
            m_conversations.Add(conversation);
            OnAfterConnect(conversation);
            reply.Format = 1;
            return conversation;
        }

        private void Disconnect(DdeConversation conversation)
        {
            lock (m_sync)
            {
                if (m_conversations.Remove(conversation))
                {
                    OnDisconnect(conversation);
                }
            }
        }

        /// <summary>
        /// Hands a request, poke, execute or advise start/stop to its override; reply.Format 1 when processed.
        /// </summary>
        private void Answer(DdeConversation conversation, DdeMessage message, DdeMessage reply)
        {
            bool processed = false;
            switch (message.Operation)
            {
                case DdeOperation.Request:
                    RequestResult result = OnRequest(conversation, message.Name, message.Format);
                    processed = result.Processed;
                    reply.Data = result.Data;
                    break;
                case DdeOperation.Poke:
                    processed = OnPoke(conversation, message.Name, message.Data, message.Format).IsProcessed;
                    break;
                case DdeOperation.Execute:
                    processed = OnExecute(conversation, message.Name).IsProcessed;
                    break;
                case DdeOperation.StartAdvise:
                    processed = OnStartAdvise(conversation, message.Name, message.Format);
                    if (processed) conversation.AdviseLoops[message.Name] = message.Format;
                    break;
                case DdeOperation.StopAdvise:
                    if (conversation.AdviseLoops.Remove(message.Name)) OnStopAdvise(conversation, message.Name);
                    processed = true;
                    break;
            }
            reply.Format = processed ? 1 : 0;
        }

        /// <summary>Answer to a request: the data, or NotProcessed.</summary>
        public struct RequestResult
        {
            public static readonly RequestResult NotProcessed = new RequestResult();

            public RequestResult(byte[] data)
                : this()
            {
                Data = data;
                Processed = true;
            }

            public byte[] Data { get; private set; }
            public bool Processed { get; private set; }
        }

        public struct ExecuteResult
        {
            public static readonly ExecuteResult Processed = new ExecuteResult { IsProcessed = true };
            public static readonly ExecuteResult NotProcessed = new ExecuteResult();

            public bool IsProcessed { get; private set; }
        }

        public struct PokeResult
        {
            public static readonly PokeResult Processed = new PokeResult { IsProcessed = true };
            public static readonly PokeResult NotProcessed = new PokeResult();

            public bool IsProcessed { get; private set; }
        }
    }
}
