// Stand-in for the NDde library's DDE client (NDde.Client.DdeClient over the Windows DDEML): a conversation with the
// DdeServer that registers the service, in this process or another one on this machine (see DdeChannel.cs). Requests,
// pokes, executes and advise starts wait for the server's answer; the data of advise loops arrives on a thread of the
// client and raises Advise. A refused operation throws InvalidOperationException.
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Threading;

namespace NDde.Client
{
    public sealed class DdeClient : IDisposable
    {
        private readonly object m_call = new object();
        private DdeChannel m_channel;
        private BlockingCollection<DdeMessage> m_replies;

        public DdeClient(string service, string topic)
        {
            Service = service;
            Topic = topic;
        }

        public string Service { get; private set; }
        public string Topic { get; private set; }
        public bool IsConnected { get { return m_channel != null; } }

        /// <summary>Raised with the item name and data each time the server advises an item of an advise loop.</summary>
        public event EventHandler<DdeAdviseEventArgs> Advise;

        public void Connect()
        {
            DdeChannel channel = DdeChannel.Open(Service);
            if (channel == null)
            {
                // A connect that fails throws InvalidOperationException in this stub, where NDde
                // throws its DdeException; the refusals of Request, Poke, Execute and StartAdvise
                // below differ in the same way.
                throw new InvalidOperationException("No DDE server registers the service " + Service + ".");
            }
            BlockingCollection<DdeMessage> replies = new BlockingCollection<DdeMessage>();
            m_channel = channel;
            m_replies = replies;
            new Thread(() => Receive(channel, replies)) { IsBackground = true, Name = "DDE client " + Service }.Start();

            DdeMessage reply = Call(new DdeMessage { Operation = DdeOperation.Connect, Name = Service, Value = Topic });
            if (reply.Format != 1)
            {
                Disconnect();
                throw new InvalidOperationException(reply.Name);
            }
        }

        public void Disconnect()
        {
            if (m_channel != null)
            {
                m_channel.Dispose();
                m_channel = null;
            }
        }

        public byte[] Request(string item, int format)
        {
            DdeMessage reply = Call(new DdeMessage { Operation = DdeOperation.Request, Name = item, Format = format });
            if (reply.Format != 1)
            {
                throw new InvalidOperationException("The server did not process the request for " + item + ".");
            }
            return reply.Data;
        }

        public void Poke(string item, byte[] data, int format)
        {
            if (Call(new DdeMessage { Operation = DdeOperation.Poke, Name = item, Data = data, Format = format }).Format != 1)
            {
                throw new InvalidOperationException("The server did not process the poke of " + item + ".");
            }
        }

        public void Execute(string command)
        {
            if (Call(new DdeMessage { Operation = DdeOperation.Execute, Name = command }).Format != 1)
            {
                throw new InvalidOperationException("The server did not process the command.");
            }
        }

        public void StartAdvise(string item, int format)
        {
            if (Call(new DdeMessage { Operation = DdeOperation.StartAdvise, Name = item, Format = format }).Format != 1)
            {
                throw new InvalidOperationException("The server refused the advise loop on " + item + ".");
            }
        }

        public void StopAdvise(string item)
        {
            Call(new DdeMessage { Operation = DdeOperation.StopAdvise, Name = item });
        }

        public void Dispose()
        {
            Disconnect();
        }

        /// <summary>
        /// Sends one message and waits for the server's answer.
        /// </summary>
        private DdeMessage Call(DdeMessage message)
        {
            lock (m_call)
            {
                DdeChannel channel = m_channel;
                if (channel == null)
                {
                    throw new InvalidOperationException("The client is not connected.");
                }
                DdeMessage reply;
                try
                {
                    channel.Send(message);
                }
                catch (IOException)
                {
                }
                // In this stub every call waits without limit for the server's answer, unlike
                // NDde, whose Request, Poke, Execute, StartAdvise and StopAdvise each take a
                // timeout in milliseconds.
                if (!m_replies.TryTake(out reply, Timeout.Infinite))
                {
                    throw new InvalidOperationException("The server ended the conversation.");
                }
                return reply;
            }
        }

        /// <summary>
        /// Reads the server's messages until the connection closes: answers go to Call, advised data to Advise.
        /// </summary>
        private void Receive(DdeChannel channel, BlockingCollection<DdeMessage> replies)
        {
            try
            {
                while (true)
                {
                    DdeMessage message = channel.Receive();
                    if (message.Operation == DdeOperation.Advise)
                    {
                        OnAdvise(message.Name, message.Data, message.Format);
                    }
                    else
                    {
                        replies.Add(message);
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
                replies.CompleteAdding();
            }
        }

        private void OnAdvise(string item, byte[] data, int format)
        {
            EventHandler<DdeAdviseEventArgs> handler = Advise;
            if (handler != null)
            {
                handler(this, new DdeAdviseEventArgs(item, data, format));
            }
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
