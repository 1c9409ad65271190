// Stand-in for the NDde library's DDE server (NDde.Server.DdeServer over the Windows DDEML). There is no DDEML here:
// a server registers its service name in a table of this process, and DdeClient (NDde.Client) finds it there and
// opens conversations, requests, pokes, executes and advise loops on it by direct calls. No window messages, no
// clipboard formats beyond the number the caller passes.
using System;
using System.Collections.Generic;

namespace NDde
{
}

namespace NDde.Server
{
    /// <summary>One client conversation with a server on a topic.</summary>
    public sealed class DdeConversation
    {
        private static long s_lastHandle;

        internal DdeConversation(string service, string topic)
        {
            Service = service;
            Topic = topic;
            Handle = new IntPtr(System.Threading.Interlocked.Increment(ref s_lastHandle));
        }

        public IntPtr Handle { get; private set; }
        public string Service { get; private set; }
        public string Topic { get; private set; }

        /// <summary>Advise loops of this conversation: item name to clipboard format and client callback.</summary>
        internal readonly Dictionary<string, KeyValuePair<int, Action<string, byte[]>>> AdviseLoops =
            new Dictionary<string, KeyValuePair<int, Action<string, byte[]>>>();
    }

    public abstract class DdeServer : IDisposable
    {
        private static readonly Dictionary<string, DdeServer> s_registered =
            new Dictionary<string, DdeServer>(StringComparer.OrdinalIgnoreCase);

        private readonly List<DdeConversation> m_conversations = new List<DdeConversation>();

        protected DdeServer(string service)
        {
            Service = service;
        }

        public string Service { get; private set; }

        public bool IsRegistered { get; private set; }

        /// <summary>Makes the service name known to clients; a name held by another server is refused.</summary>
        public virtual void Register()
        {
            lock (s_registered)
            {
                DdeServer current;
                if (s_registered.TryGetValue(Service, out current) && current != this)
                {
                    throw new InvalidOperationException("The service " + Service + " is already registered.");
                }
                s_registered[Service] = this;
                IsRegistered = true;
            }
        }

        /// <summary>Withdraws the service name and ends every open conversation.</summary>
        public virtual void Unregister()
        {
            DdeConversation[] open;
            lock (s_registered)
            {
                DdeServer current;
                if (s_registered.TryGetValue(Service, out current) && current == this)
                {
                    s_registered.Remove(Service);
                }
                IsRegistered = false;
                open = m_conversations.ToArray();
                m_conversations.Clear();
            }
            foreach (DdeConversation conversation in open)
            {
                OnDisconnect(conversation);
            }
        }

        /// <summary>Tells every advise loop on topic/item that the item changed: OnAdvise gives the data that each client receives.</summary>
        public void Advise(string topic, string item)
        {
            foreach (DdeConversation conversation in Conversations())
            {
                KeyValuePair<int, Action<string, byte[]>> loop;
                if (!string.Equals(conversation.Topic, topic, StringComparison.OrdinalIgnoreCase)) continue;
                lock (conversation.AdviseLoops)
                {
                    if (!conversation.AdviseLoops.TryGetValue(item, out loop)) continue;
                }
                byte[] data = OnAdvise(topic, item, loop.Key);
                if (data != null)
                {
                    loop.Value(item, data);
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

        private DdeConversation[] Conversations()
        {
            lock (s_registered)
            {
                return m_conversations.ToArray();
            }
        }

        // Entry points of the client side (NDde.Client.DdeClient).

        internal static DdeConversation Connect(string service, string topic, out DdeServer server)
        {
            lock (s_registered)
            {
                if (!s_registered.TryGetValue(service, out server))
                {
                    throw new InvalidOperationException("No DDE server registers the service " + service + ".");
                }
            }
            if (!server.OnBeforeConnect(topic))
            {
                throw new InvalidOperationException("The server refused the topic " + topic + ".");
            }
            DdeConversation conversation = new DdeConversation(service, topic);
            lock (s_registered)
            {
                server.m_conversations.Add(conversation);
            }
            server.OnAfterConnect(conversation);
            return conversation;
        }

        internal void Disconnect(DdeConversation conversation)
        {
            bool removed;
            lock (s_registered)
            {
                removed = m_conversations.Remove(conversation);
            }
            if (removed)
            {
                OnDisconnect(conversation);
            }
        }

        internal RequestResult Request(DdeConversation conversation, string item, int format)
        {
            return OnRequest(conversation, item, format);
        }

        internal PokeResult Poke(DdeConversation conversation, string item, byte[] data, int format)
        {
            return OnPoke(conversation, item, data, format);
        }

        internal ExecuteResult Execute(DdeConversation conversation, string command)
        {
            return OnExecute(conversation, command);
        }

        internal bool StartAdvise(DdeConversation conversation, string item, int format, Action<string, byte[]> callback)
        {
            if (!OnStartAdvise(conversation, item, format))
            {
                return false;
            }
            lock (conversation.AdviseLoops)
            {
                conversation.AdviseLoops[item] = new KeyValuePair<int, Action<string, byte[]>>(format, callback);
            }
            return true;
        }

        internal void StopAdvise(DdeConversation conversation, string item)
        {
            bool removed;
            lock (conversation.AdviseLoops)
            {
                removed = conversation.AdviseLoops.Remove(item);
            }
            if (removed)
            {
                OnStopAdvise(conversation, item);
            }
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
