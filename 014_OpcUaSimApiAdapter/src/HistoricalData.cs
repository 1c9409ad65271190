/*
 * Turns raw OPC UA history into the host's fixed-interval rows, and turns a node's Name values
 * into batch spans. Both public methods read through ReadRaw, which requests raw values with
 * bounds and repeats the request for each node whose result is not yet complete. ReadRaw gathers
 * all of a node's values into one list per node id. ReadHistoricalData then walks each list
 * alongside the rows, carrying forward the last value at or before each row's time.
 * numValuesPerRead caps how many values a single read returns per node.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUaContract;
using NormeTra.UaBase;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// Reads raw history from the server and places it on the host's time grid: row k of a block
    /// holds, for each tag, the last value at or before begin + k·interval.
    /// </summary>
    internal class HistoricalData
    {
        private readonly IOpcUaConnection opcConnection;
        private readonly ILogger logger;
        private readonly uint numValuesPerRead;

        public HistoricalData(IOpcUaConnection opcConnection, ILogger logger, uint numValuesPerRead)
        {
            this.opcConnection = opcConnection;
            this.logger = logger;
            this.numValuesPerRead = numValuesPerRead;
        }

        /// <summary>
        /// data is rows by columns and must already be allocated, with every row long enough for
        /// each target column.
        /// </summary>
        public void ReadHistoricalData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[][] data, DateTime begin, TimeSpan interval)
        {
            // With no rows there is nothing to fill and no end time to compute, so no read is
            // made.
            if (data.Length == 0)
            {
                return;
            }

            // Keys are distinct node ids, and each key's value lists the tag and column pairs that
            // share that node, so a node is read only once.
            var tagsByNodeId = TagIO.CreateNodeIdToTagsDictionary(tagsAndColumns);
            // The end lies one interval past the last row's time: 4 rows of 10 s from begin ask
            // for begin to begin + 40 s.
            var values = ReadRaw(tagsByNodeId.Keys, begin, begin + TimeSpan.FromTicks(interval.Ticks * data.Length));

            foreach (var group in tagsByNodeId)
            {
                // ReadRaw creates a list for every requested id, so this lookup does not miss; a
                // node whose read failed just has an empty list.
                var nodeValues = values[group.Key];
                // next and current persist across rows, so with values in source-time order each
                // value is passed once.
                var next = 0;
                DataValue? current = null;
                for (var row = 0; row < data.Length; row++)
                {
                    var rowTime = begin + TimeSpan.FromTicks(interval.Ticks * row);
                    // Takes every value stamped at or before the row time and keeps the latest
                    // one. With values at −5, 10 and 25 s and rows at 0, 10, 20 and 30 s, the rows
                    // get the −5, 10, 10 and 25 s values. Rows before the first value keep current
                    // null.
                    while (next < nodeValues.Count && nodeValues[next].SourceTimestamp <= rowTime)
                    {
                        current = nodeValues[next++];
                    }

                    // The status check and conversion run for every row, because the carried value
                    // is placed again in each following row.
                    var value = TypeConverter.CheckStatusAndConvertToExpectedType(current, group.Key, logger);
                    foreach (var (tag, column) in group.Value)
                    {
                        data[row][column] = tag.GetValue(value);
                    }
                }
            }
        }

        /// <summary>
        /// The batches of a batch node: each new value of its Name tag starts a batch and ends the
        /// one before; an empty name means no batch runs.
        /// </summary>
        public IList<BatchInfo> GetActiveBatches(INode node, DateTime beginTime, DateTime endTime)
        {
            var batches = new List<BatchInfo>();
            // The batch tag is matched by name, either "Name" or "Name.Value"; without it or its
            // node id there are no batches.
            var nodeId = node.Tags.FirstOrDefault(tag => tag.Name == "Name" || tag.Name == "Name.Value")?.GetNodeId();
            if (nodeId == null)
            {
                logger?.LogWarningMessage("HistoricalData.GetActiveBatches", $"Node {node.Name} has no Name tag that identifies its batches.");
                return batches;
            }

            BatchInfo? running = null;
            // Only values with good status count, so a bad value neither starts nor ends a batch.
            // Because the read includes the bound before beginTime, a batch already running at
            // beginTime is reported with its earlier start.
            foreach (var value in ReadRaw(new[] { nodeId }, beginTime, endTime)[nodeId].Where(v => StatusCode.IsGood(v.StatusCode)))
            {
                var batchId = value.Value?.ToString();
                // A repeated name means the same batch is still running; while no batch runs, a
                // null value is skipped here.
                if (batchId == running?.BatchId)
                {
                    continue;
                }

                if (running != null)
                {
                    // The next name's time closes the previous batch; the last batch keeps its
                    // EndTime unset if no later name arrives.
                    running.EndTime = value.SourceTimestamp;
                }

                running = string.IsNullOrEmpty(batchId) ? null : new BatchInfo(batchId, value.SourceTimestamp);
                if (running != null)
                {
                    batches.Add(running);
                }
            }

            return batches;
        }

        /// <summary>
        /// Reads the raw values of the nodes in the time range, with the bounding values, in reads of
        /// at most numValuesPerRead values per node, following the continuation points.
        /// </summary>
        private Dictionary<NodeId, List<DataValue>> ReadRaw(IEnumerable<NodeId> nodeIds, DateTime begin, DateTime end)
        {
            var nodesToRead = new HistoryReadValueIdCollection();
            nodesToRead.AddRange(nodeIds.Select(nodeId => new HistoryReadValueId { NodeId = nodeId }));
            // Every requested id gets a list up front; ids must be distinct, because ToDictionary
            // throws on a repeated key.
            var values = nodesToRead.ToDictionary(node => node.NodeId, node => new List<DataValue>());
            // ReturnBounds adds the values just outside the range, which lets the first row take a
            // value stamped before begin.
            var details = new ReadRawModifiedDetails { StartTime = begin, EndTime = end, NumValuesPerNode = numValuesPerRead, ReturnBounds = true };

            // Each round sends only the nodes still unfinished, so the loop ends once every node
            // is complete or has failed.
            while (nodesToRead.Count > 0)
            {
                var results = HistoricalReadResult.Create(nodesToRead, opcConnection.ReadHistoricalData(nodesToRead, details));
                nodesToRead = new HistoryReadValueIdCollection();
                foreach (var result in results.Values)
                {
                    // A failing node is logged and dropped: values already gathered for it stay,
                    // and no further pages are requested.
                    if (StatusCode.IsBad(result.ReadResult.StatusCode))
                    {
                        logger?.LogWarningMessage("HistoricalData.ReadRaw",
                            $"Node {result.NodeId}: history read from {begin:o} to {end:o} failed with {result.ReadResult.StatusCode.Message}.");
                        continue;
                    }

                    values[result.NodeId].AddRange(result.ReadResult.DataValues);
                    // The point is stored on the same request object, so the next round resumes
                    // there; three values at two per read take two rounds.
                    result.Node.ContinuationPoint = result.ReadResult.ContinuationPoint;
                    if (!result.IsComplete)
                    {
                        nodesToRead.Add(result.Node);
                    }
                }
            }

            return values;
        }
    }
}
