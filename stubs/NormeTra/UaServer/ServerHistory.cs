// Stand-in for the UA SDK's server history (the SDK is not available): keeps in memory the values of
// the variables whose AccessLevel lets their history be read, as sampled each second through the
// server's read path (so node managers' Read overrides are polled) and as written, and answers raw
// history reads page by page with continuation points.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    internal sealed class ServerHistory : IDisposable
    {
        private const int SamplingInterval = 1000;

        private readonly ServerManager m_server;
        private readonly Dictionary<NodeId, List<DataValue>> m_values = new Dictionary<NodeId, List<DataValue>>();
        private readonly RequestContext m_context = new RequestContext();
        private readonly Timer m_timer;
        private int m_busy;

        public ServerHistory(ServerManager server)
        {
            m_server = server;
            m_timer = new Timer(Sample, null, 0, SamplingInterval);
        }

        /// <summary>
        /// Whether two values carry the same status and value.
        /// </summary>
        public static bool IsSameValue(DataValue a, DataValue b)
        {
            return a.StatusCode.Code == b.StatusCode.Code && StructuralComparisons.StructuralEqualityComparer.Equals(a.Value, b.Value);
        }

        /// <summary>
        /// Keeps a value of a historizing variable in the order of its source time (the time it is kept if
        /// it has none), unless the value before or after it in time is the same.
        /// </summary>
        public void Record(UaNode node, DataValue value)
        {
            if (!node.Historizing) return;

            DateTime now = DateTime.UtcNow;
            DataValue kept = Copy(value);
            if (kept.SourceTimestamp == DateTime.MinValue) kept.SourceTimestamp = now;
            kept.ServerTimestamp = now;

            lock (m_values)
            {
                List<DataValue> values;
                if (!m_values.TryGetValue(node.NodeId, out values)) m_values[node.NodeId] = values = new List<DataValue>();

                int index = values.FindLastIndex(v => v.SourceTimestamp <= kept.SourceTimestamp) + 1;
                if ((index > 0 && IsSameValue(values[index - 1], kept)) || (index < values.Count && IsSameValue(values[index], kept))) return;
                values.Insert(index, kept);
            }
        }

        /// <summary>
        /// HistoryReadRaw: time range, values per node (0: no limit), bounds, timestamps to return, then each
        /// node with its continuation point (the position of the next value among the node's values of the
        /// range). Answers for each node its status, the next continuation point (null when complete) and the values.
        /// </summary>
        public void ReadRaw(LoopbackMessage request, LoopbackMessage response)
        {
            DateTime start = new DateTime(request.Reader.ReadInt64(), DateTimeKind.Utc);
            DateTime end = new DateTime(request.Reader.ReadInt64(), DateTimeKind.Utc);
            uint valuesPerNode = request.Reader.ReadUInt32();
            bool returnBounds = request.Reader.ReadBoolean();
            TimestampsToReturn timestamps = (TimestampsToReturn)request.Reader.ReadInt32();
            int count = request.Reader.ReadInt32();
            response.Writer.Write(count);

            for (int ii = 0; ii < count; ii++)
            {
                UaNode node = m_server.AddressSpace.Find(request.ReadNodeId());
                byte[] continuationPoint = (byte[])request.ReadValue();
                int offset = continuationPoint == null ? 0 : continuationPoint.Length == 4 ? BitConverter.ToInt32(continuationPoint, 0) : -1;
                uint status = node == null ? StatusCodes.BadNodeIdUnknown : node.Historizing ? StatusCodes.Good : StatusCodes.BadHistoryOperationUnsupported;
                List<DataValue> page = new List<DataValue>();
                byte[] next = null;

                if (status == StatusCodes.Good)
                {
                    List<DataValue> values = InRange(node.NodeId, start, end, returnBounds);

                    if (offset < 0 || offset > values.Count)
                    {
                        status = StatusCodes.BadContinuationPointInvalid;
                    }
                    else
                    {
                        page = values.Skip(offset).Take(valuesPerNode == 0 ? int.MaxValue : (int)valuesPerNode).ToList();
                        if (offset + page.Count < values.Count) next = BitConverter.GetBytes(offset + page.Count);
                        if (values.Count == 0) status = StatusCodes.GoodNoData;
                    }
                }

                response.Writer.Write(status);
                response.WriteValue(next);
                response.Writer.Write(page.Count);
                foreach (DataValue value in page) response.WriteDataValue(ServerManager.ApplyTimestamps(Copy(value), timestamps));
            }
        }

        /// <summary>
        /// The values from start to before end in time order; with bounds also the value at or before start
        /// and the first at or after end.
        /// </summary>
        private List<DataValue> InRange(NodeId nodeId, DateTime start, DateTime end, bool returnBounds)
        {
            lock (m_values)
            {
                List<DataValue> values;
                if (!m_values.TryGetValue(nodeId, out values)) return new List<DataValue>();

                int first = values.Count(v => v.SourceTimestamp < start);
                int last = values.Count(v => v.SourceTimestamp < end);

                if (returnBounds && first > 0 && (first == values.Count || values[first].SourceTimestamp > start)) first--;
                if (returnBounds && last < values.Count) last++;

                return values.GetRange(first, Math.Max(0, last - first));
            }
        }

        private static DataValue Copy(DataValue value)
        {
            return new DataValue(value.WrappedValue, value.SourceTimestamp) { StatusCode = value.StatusCode, ServerTimestamp = value.ServerTimestamp };
        }

        /// <summary>
        /// Reads the historizing variables and keeps their values.
        /// </summary>
        private void Sample(object state)
        {
            if (Interlocked.Exchange(ref m_busy, 1) == 1) return;

            try
            {
                List<UaNode> nodes = m_server.AddressSpace.FindAll(node => node.Historizing);
                if (nodes.Count == 0) return;

                DataValue[] values = m_server.Read(m_context, nodes.Select(node => new ReadValueId { NodeId = node.NodeId }).ToList());
                for (int ii = 0; ii < nodes.Count; ii++) Record(nodes[ii], values[ii]);
            }
            catch (Exception)
            {
                // a node manager's Read failed: the next sample reads again.
            }
            finally
            {
                Interlocked.Exchange(ref m_busy, 0);
            }
        }

        public void Dispose()
        {
            m_timer.Dispose();
        }
    }
}
