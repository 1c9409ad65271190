// Stand-in for the UA SDK's server subscriptions (the SDK is not available): samples the monitored
// items at their sampling intervals through the server's read path (so node managers' Read
// overrides are polled), queues changed values and sends them as notifications on the loopback
// connection at each publishing interval.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    internal sealed class ServerSubscription : IDisposable
    {
        private const double MinInterval = 50;
        private const double MaxInterval = 3600000;

        private sealed class Item
        {
            public uint ClientHandle;
            public ReadValueId NodeToRead;
            public double SamplingInterval;
            public uint QueueSize;
            public bool DiscardOldest;
            public DateTime NextSample;
            public DataValue LastValue;
            public readonly Queue<DataValue> Queue = new Queue<DataValue>();
        }

        private readonly ServerManager m_server;
        private readonly ServerSession m_session;
        private readonly Dictionary<uint, Item> m_items = new Dictionary<uint, Item>();
        private readonly Timer m_timer;
        private uint m_lastItemId;
        private double m_publishingInterval;
        private bool m_publishingEnabled;
        private DateTime m_nextPublish;
        private int m_busy;

        public ServerSubscription(ServerManager server, ServerSession session, uint id)
        {
            m_server = server;
            m_session = session;
            Id = id;
            m_timer = new Timer(OnTimer);
        }

        public uint Id { get; private set; }

        /// <summary>
        /// Sets publishing interval and enabled state; answers the id and the revised interval.
        /// </summary>
        public void Modify(LoopbackMessage request, LoopbackMessage response)
        {
            lock (m_items)
            {
                m_publishingInterval = Revise(request.Reader.ReadDouble());
                m_publishingEnabled = request.Reader.ReadBoolean();
                m_nextPublish = DateTime.UtcNow;
                response.Writer.Write(Id);
                response.Writer.Write(m_publishingInterval);
                Reschedule();
            }
        }

        public void Process(LoopbackMessage request, LoopbackMessage response)
        {
            switch (request.Service)
            {
                case LoopbackService.ModifySubscription:
                    Modify(request, response);
                    return;

                case LoopbackService.DeleteSubscription:
                    lock (m_session.Subscriptions) m_session.Subscriptions.Remove(Id);
                    Dispose();
                    return;

                case LoopbackService.CreateMonitoredItems:
                case LoopbackService.ModifyMonitoredItems:
                case LoopbackService.DeleteMonitoredItems:
                    int count = request.Reader.ReadInt32();
                    response.Writer.Write(count);

                    lock (m_items)
                    {
                        for (int ii = 0; ii < count; ii++) ProcessItem(request, response);
                        Reschedule();
                    }

                    return;
            }

            throw new StatusException(StatusCodes.BadServiceUnsupported, request.Service + " is not supported.");
        }

        /// <summary>
        /// Create: client handle, node, attribute, index range, sampling, queue size, discard oldest.
        /// Modify: item id, sampling, queue size, discard oldest. Delete: item id.
        /// Answers status, item id, revised sampling interval and queue size.
        /// </summary>
        private void ProcessItem(LoopbackMessage request, LoopbackMessage response)
        {
            Item item = null;
            uint id = 0;
            StatusCode status = StatusCodes.Good;

            if (request.Service == LoopbackService.CreateMonitoredItems)
            {
                item = new Item { ClientHandle = request.Reader.ReadUInt32(), NodeToRead = request.ReadReadValueId() };

                if (m_server.AddressSpace.Find(item.NodeToRead.NodeId) == null)
                {
                    status = StatusCodes.BadNodeIdUnknown;
                }
                else
                {
                    id = ++m_lastItemId;
                    m_items[id] = item;
                }
            }
            else
            {
                id = request.Reader.ReadUInt32();

                if (!m_items.TryGetValue(id, out item))
                {
                    status = StatusCodes.BadMonitoredItemIdInvalid;
                }
                else if (request.Service == LoopbackService.DeleteMonitoredItems)
                {
                    m_items.Remove(id);
                }
            }

            if (request.Service != LoopbackService.DeleteMonitoredItems)
            {
                double sampling = request.Reader.ReadDouble();
                uint queueSize = request.Reader.ReadUInt32();
                bool discardOldest = request.Reader.ReadBoolean();

                if (item != null)
                {
                    item.SamplingInterval = sampling < 0 ? m_publishingInterval : Revise(sampling);
                    item.QueueSize = Math.Max(1, queueSize);
                    item.DiscardOldest = discardOldest;
                    item.NextSample = DateTime.UtcNow;
                }
            }

            response.Writer.Write(status.Code);
            response.Writer.Write(id);
            response.Writer.Write(item != null ? item.SamplingInterval : 0);
            response.Writer.Write(item != null ? item.QueueSize : 0);
        }

        private static double Revise(double interval)
        {
            return Math.Min(MaxInterval, Math.Max(MinInterval, interval));
        }

        private void Reschedule()
        {
            double period = m_items.Values.Select(i => i.SamplingInterval).DefaultIfEmpty(m_publishingInterval).Min();
            period = Math.Min(period, m_publishingInterval);
            m_timer.Change(0, (long)period);
        }

        /// <summary>
        /// Samples the items that are due and publishes the queued changes when the interval has passed.
        /// </summary>
        private void OnTimer(object state)
        {
            if (Interlocked.Exchange(ref m_busy, 1) == 1) return;

            try
            {
                DateTime now = DateTime.UtcNow;
                List<KeyValuePair<uint, Item>> due;

                lock (m_items)
                {
                    due = m_items.Where(i => i.Value.NextSample <= now).ToList();
                    foreach (var entry in due) entry.Value.NextSample = now.AddMilliseconds(entry.Value.SamplingInterval);
                }

                DataValue[] values = due.Count == 0 ? new DataValue[0] : m_server.Read(m_session.Context, due.Select(i => i.Value.NodeToRead).ToList());
                List<KeyValuePair<uint, DataValue>> changes = new List<KeyValuePair<uint, DataValue>>();

                lock (m_items)
                {
                    for (int ii = 0; ii < due.Count; ii++) Enqueue(due[ii].Value, values[ii]);

                    if (!m_publishingEnabled || now < m_nextPublish) return;

                    m_nextPublish = now.AddMilliseconds(m_publishingInterval);

                    foreach (Item item in m_items.Values)
                    {
                        while (item.Queue.Count > 0) changes.Add(new KeyValuePair<uint, DataValue>(item.ClientHandle, item.Queue.Dequeue()));
                    }
                }

                if (changes.Count > 0) Publish(changes);
            }
            catch (Exception)
            {
                // the connection is gone: the session's close handler disposes the subscription.
            }
            finally
            {
                Interlocked.Exchange(ref m_busy, 0);
            }
        }

        private static void Enqueue(Item item, DataValue value)
        {
            if (item.LastValue != null && ServerHistory.IsSameValue(item.LastValue, value))
            {
                return;
            }

            item.LastValue = value;

            if (item.Queue.Count >= item.QueueSize)
            {
                if (!item.DiscardOldest) return;
                item.Queue.Dequeue();
            }

            item.Queue.Enqueue(value);
        }

        private void Publish(List<KeyValuePair<uint, DataValue>> changes)
        {
            LoopbackMessage notification = new LoopbackMessage(LoopbackService.Notification, 0);
            notification.Writer.Write(Id);
            notification.Writer.Write(changes.Count);

            foreach (var change in changes)
            {
                notification.Writer.Write(change.Key);
                notification.WriteDataValue(change.Value);
            }

            // Notifications are pushed on the connection as soon as they are due, with no sequence
            // number and no keep-alive when nothing changed; under OPC UA, they travel only in
            // responses to the client's Publish requests, numbered so that lost ones can be
            // republished.
            m_session.Connection.Send(notification);
        }

        public void Dispose()
        {
            m_timer.Dispose();
        }
    }
}
