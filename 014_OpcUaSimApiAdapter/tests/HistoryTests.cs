/*
 * Tests the history grid and batch spans with a connection wrapper that answers history reads from
 * three recorded values at Begin − 5 s, + 10 s and + 25 s. It pages them by NumValuesPerNode, uses
 * a one-byte offset as the continuation point, and counts the reads. Every other call goes to a
 * real OpcUaConnection, so the node tree is the test server's. The tests show rows taking the last
 * value at or before their time, one read per page, current values from history, and each new Name
 * value opening a batch.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NormeTra.UaBase;
using NormeTra.UaClient;
using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUa;
using OpcUaSimApi.OpcUaContract;
using Xunit;

namespace OpcUaSimApi.Adapter.Tests
{
    /// <summary>
    /// History on the host's time grid, at chosen times (the server stand-in stamps the history it keeps with the
    /// time of sampling or writing): the connection given to the adapter answers history reads from a recorded
    /// series (in pages of NumValuesPerNode values) and passes everything else to the real OpcUaConnection.
    /// </summary>
    public class HistoryTests : IClassFixture<TestServer>
    {
        /// <summary>
        /// Fixed once for the class, so Series and the tests refer to the same instants.
        /// </summary>
        private static readonly DateTime Begin = DateTime.UtcNow.AddMinutes(-5);
        private readonly TestServer server;

        public HistoryTests(TestServer server)
        {
            this.server = server;
        }

        private sealed class RecordedHistory : IOpcUaConnection
        {
            private readonly OpcUaConnection connection = new OpcUaConnection();
            /// <summary>
            /// Counts history read rounds, one per page.
            /// </summary>
            public int Reads;

            private static readonly DataValue[] Series = { Value(-5, 1.0), Value(10, 2.0), Value(25, 3.0) };

            private static DataValue Value(int seconds, double value) => new DataValue(new Variant(value)) { SourceTimestamp = Begin.AddSeconds(seconds) };

            public List<HistoryDataReadResult> ReadHistoricalData(List<HistoryReadValueId> nodesToRead, ReadRawModifiedDetails details)
            {
                Reads++;
                // Values lie in [StartTime, EndTime); with ReturnBounds the latest earlier value
                // goes first. From Begin to Begin + 40 s this gives 1.0 (the bound at −5 s), then
                // 2.0 and 3.0.
                var inRange = Series.Where(v => v.SourceTimestamp >= details.StartTime && v.SourceTimestamp < details.EndTime).ToList();
                if (details.ReturnBounds) inRange.InsertRange(0, Series.Where(v => v.SourceTimestamp < details.StartTime).Reverse().Take(1));
                return nodesToRead.Select(node =>
                {
                    // A first read has no continuation point and starts at offset 0.
                    var offset = node.ContinuationPoint?[0] ?? 0;
                    var page = inRange.Skip(offset).Take((int)details.NumValuesPerNode).ToList();
                    var next = offset + page.Count;
                    // A null point marks the node complete. With three values at two per page,
                    // offset 0 gives two values and point [2]; offset 2 gives one value and null.
                    return new HistoryDataReadResult { DataValues = page, ContinuationPoint = next < inRange.Count ? new[] { (byte)next } : null };
                }).ToList();
            }

            public OpenConnectionResult Open(ConnectionSettings connectionSettings, ISimpleLogger logger) => connection.Open(connectionSettings, logger);
            public void Close() => connection.Close();
            public bool MFCSServerWithHistoryAndBatchName => connection.MFCSServerWithHistoryAndBatchName;
            public string GetDisplayName(NodeId nodeId) => connection.GetDisplayName(nodeId);
            public IList<ReferenceDescription> GetNodes(NodeId nodeId) => connection.GetNodes(nodeId);
            public IList<ReferenceDescription> GetNodes(ReferenceDescription node) => connection.GetNodes(node);
            public bool IsVariableSubTypeOf(ExpandedNodeId subTypeId, ExpandedNodeId superTypeId) => connection.IsVariableSubTypeOf(subTypeId, superTypeId);
            public int GetArrayLength(NodeId nodeId) => connection.GetArrayLength(nodeId);
            public List<DataValue> ReadCurrentData(List<ReadValueId> nodesToRead) => connection.ReadCurrentData(nodesToRead);
            public List<StatusCode> WriteHistoricalData(IList<WriteValue> nodesToWrite) => connection.WriteHistoricalData(nodesToWrite);
            public DataValue ConvertSimApiDataToDataValue(object data, NodeId nodeId) => connection.ConvertSimApiDataToDataValue(data, nodeId);
            public void Dispose() => connection.Dispose();
        }

        /// <summary>
        /// Reactor is the top-level node, so Nodes[0] is Reactor and its Tags[0] is Temperature, as
        /// ConnectionTests list.
        /// </summary>
        private WiredAdapter Open(RecordedHistory history, Configuration configuration)
        {
            configuration.ServerAddress = server.Url;
            configuration.TopLevelNodeIds.Add("ns=2;s=Reactor");
            return new WiredAdapter(history, configuration);
        }

        [Fact]
        public void ReadHistoricalDataPlacesValuesOnGrid()
        {
            var history = new RecordedHistory();
            // Two values per read make the three recorded values take two pages.
            var configuration = new Configuration("AdapterTestsHistory") { NumValuesPerRead = 2 };

            using (var adapter = Open(history, configuration))
            {
                var tags = WiredAdapter.Columns(new[] { adapter.Nodes[0].Tags[0] });
                var data = Enumerable.Range(0, 4).Select(row => new object[1]).ToArray();

                // rows at 0, 10, 20 and 30 s take the last value at or before their time.
                adapter.TagIO.ReadHistoricalData(tags, data, Begin, TimeSpan.FromSeconds(10));

                // The doubles come back as floats: 0 s takes the −5 s value 1, 10 s takes 2, 20 s
                // keeps 2, and 30 s takes 3.
                Assert.Equal(new object[] { 1f, 2f, 2f, 3f }, data.Select(row => row[0]));
                // Two rounds: a page of two values, then a page of one.
                Assert.Equal(2, history.Reads);

                // current values from history: the last value before now.
                configuration.UseHistoryReadForCurrent = true;
                var current = new object[1];
                adapter.TagIO.ReadCurrentData(tags, current);
                // The last recorded value, 3.0 at + 25 s, comes back as the current value.
                Assert.Equal(3f, current[0]);
            }
        }

        [Fact]
        public void ActiveBatchesFollowTheNameTag()
        {
            using (var adapter = Open(new RecordedHistory(), new Configuration("AdapterTestsHistory")))
            {
                // The bound brings in the name from − 5 s, so the first batch starts before Begin.
                var batches = adapter.Nodes[0].GetActiveBatches(Begin, Begin.AddMinutes(1));

                Assert.Equal(new[] { "1", "2", "3" }, batches.Select(batch => batch.BatchId));
                Assert.Equal(new[] { Begin.AddSeconds(-5), Begin.AddSeconds(10), Begin.AddSeconds(25) }, batches.Select(batch => batch.StartTime));
                // Each batch ends when the next name arrives; the last has no later value and
                // keeps DateTime.MinValue.
                Assert.Equal(new[] { Begin.AddSeconds(10), Begin.AddSeconds(25), DateTime.MinValue }, batches.Select(batch => batch.EndTime));
            }
        }
    }
}
