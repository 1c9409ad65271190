// Stand-in for the UA SDK's client subscription (the SDK is not available): creates a subscription
// and its monitored items on the server over the loopback transport and raises DataChanged for the
// notifications the server publishes.
using System;
using System.Collections.Generic;
using System.Linq;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// An item a subscription monitors.
    /// </summary>
    public class MonitoredItem
    {
        public MonitoredItem(NodeId nodeId, uint attributeId)
        {
            NodeId = nodeId;
            AttributeId = attributeId;
            SamplingInterval = -1;
            QueueSize = 1;
            DiscardOldest = true;
        }

        public NodeId NodeId { get; private set; }
        public uint AttributeId { get; private set; }
        public int SamplingInterval { get; set; }
        public uint QueueSize { get; set; }
        public bool DiscardOldest { get; set; }
        public object UserData { get; set; }
        public uint MonitoredItemId { get; internal set; }
        internal uint ClientHandle { get; set; }
    }

    /// <summary>
    /// An item that monitors the value of a variable.
    /// </summary>
    public class DataMonitoredItem : MonitoredItem
    {
        public DataMonitoredItem(NodeId nodeId) : base(nodeId, Attributes.Value)
        {
        }
    }

    /// <summary>
    /// A subscription of a session.
    /// </summary>
    public class Subscription
    {
        private readonly Dictionary<uint, MonitoredItem> m_items = new Dictionary<uint, MonitoredItem>();
        private uint m_lastClientHandle;

        public Subscription(Session session)
        {
            Session = session;
            PublishingEnabled = true;
            PublishingInterval = 1000;
        }

        public Session Session { get; private set; }
        public uint Id { get; private set; }
        public bool PublishingEnabled { get; set; }
        public double PublishingInterval { get; set; }

        public event DataChangedEventHandler DataChanged;
        public event SubscriptionStatusChangedEventHandler StatusChanged;

        /// <summary>
        /// Creates the subscription on the server; the publishing interval becomes the one the server revised.
        /// </summary>
        public void Create()
        {
            LoopbackMessage request = Session.CreateRequest(LoopbackService.CreateSubscription);
            WriteSettings(request);
            ReadSettings(Session.Invoke(request, null));
            Session.AddSubscription(this);
            StatusChanged?.Invoke(this, new SubscriptionStatusChangedEventArgs(StatusCodes.Good));
        }

        /// <summary>
        /// Sends the publishing interval and enabled state to the server.
        /// </summary>
        public void Modify()
        {
            LoopbackMessage request = Session.CreateRequest(LoopbackService.ModifySubscription);
            request.Writer.Write(Id);
            WriteSettings(request);
            ReadSettings(Session.Invoke(request, null));
        }

        /// <summary>
        /// Deletes the subscription on the server.
        /// </summary>
        public void Delete()
        {
            LoopbackMessage request = Session.CreateRequest(LoopbackService.DeleteSubscription);
            request.Writer.Write(Id);
            Session.Invoke(request, null);
            Session.RemoveSubscription(this);
        }

        private void WriteSettings(LoopbackMessage request)
        {
            request.Writer.Write(PublishingInterval);
            request.Writer.Write(PublishingEnabled);
        }

        private void ReadSettings(LoopbackMessage response)
        {
            Id = response.Reader.ReadUInt32();
            PublishingInterval = response.Reader.ReadDouble();
        }

        public List<StatusCode> CreateMonitoredItems(List<MonitoredItem> monitoredItems)
        {
            return CallItems(LoopbackService.CreateMonitoredItems, monitoredItems, (request, item) =>
            {
                lock (m_items) item.ClientHandle = ++m_lastClientHandle;
                request.Writer.Write(item.ClientHandle);
                request.WriteReadValueId(new ReadValueId { NodeId = item.NodeId, AttributeId = item.AttributeId });
            });
        }

        public List<StatusCode> ModifyMonitoredItems(List<MonitoredItem> monitoredItems)
        {
            return CallItems(LoopbackService.ModifyMonitoredItems, monitoredItems, (request, item) => request.Writer.Write(item.MonitoredItemId));
        }

        public List<StatusCode> DeleteMonitoredItems(List<MonitoredItem> monitoredItems)
        {
            return CallItems(LoopbackService.DeleteMonitoredItems, monitoredItems, (request, item) => request.Writer.Write(item.MonitoredItemId));
        }

        /// <summary>
        /// Sends the items (with their sampling settings unless deleting) and applies the server's answers.
        /// </summary>
        private List<StatusCode> CallItems(LoopbackService service, List<MonitoredItem> monitoredItems, Action<LoopbackMessage, MonitoredItem> writeItem)
        {
            LoopbackMessage request = Session.CreateRequest(service);
            request.Writer.Write(Id);
            request.Writer.Write(monitoredItems.Count);

            foreach (MonitoredItem item in monitoredItems)
            {
                writeItem(request, item);

                if (service != LoopbackService.DeleteMonitoredItems)
                {
                    request.Writer.Write((double)item.SamplingInterval);
                    request.Writer.Write(item.QueueSize);
                    request.Writer.Write(item.DiscardOldest);
                }
            }

            LoopbackMessage response = Session.Invoke(request, null);
            List<StatusCode> results = new List<StatusCode>();

            for (int ii = response.Reader.ReadInt32() - 1, index = 0; ii >= 0; ii--, index++)
            {
                MonitoredItem item = monitoredItems[index];
                StatusCode status = new StatusCode(response.Reader.ReadUInt32());
                uint id = response.Reader.ReadUInt32();
                double sampling = response.Reader.ReadDouble();
                uint queueSize = response.Reader.ReadUInt32();
                results.Add(status);

                if (status.IsBad()) continue;

                lock (m_items)
                {
                    if (service == LoopbackService.DeleteMonitoredItems)
                    {
                        m_items.Remove(item.ClientHandle);
                        continue;
                    }

                    item.MonitoredItemId = id;
                    item.SamplingInterval = (int)sampling;
                    item.QueueSize = queueSize;
                    m_items[item.ClientHandle] = item;
                }
            }

            return results;
        }

        /// <summary>
        /// Raises DataChanged for a notification (client handle and value per change).
        /// </summary>
        internal void OnNotification(LoopbackMessage message)
        {
            List<DataChange> changes = new List<DataChange>();

            for (int count = message.Reader.ReadInt32(); count > 0; count--)
            {
                uint clientHandle = message.Reader.ReadUInt32();
                DataValue value = message.ReadDataValue();
                MonitoredItem item;

                lock (m_items)
                {
                    if (!m_items.TryGetValue(clientHandle, out item)) continue;
                }

                changes.Add(new DataChange { MonitoredItem = item, Value = value });
            }

            if (changes.Count > 0)
            {
                DataChanged?.Invoke(this, new DataChangedEventArgs(changes));
            }
        }
    }
}
