using System.Collections.Generic;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// Used to store the history read results from the server.
    /// </summary>
    internal class HistoricalReadResult
    {
        public HistoricalReadResult(HistoryReadValueId node, HistoryDataReadResult readResult)
        {
            Node = node;
            ReadResult = readResult;
        }

        public HistoryReadValueId Node { get; set; }

        public HistoryDataReadResult ReadResult { get; set; }

        public NodeId NodeId => Node.NodeId;

        /// <summary>
        /// Is true if the process of reading historical data from the server is complete.
        /// </summary>
        public bool IsComplete => ByteString.IsNull(ReadResult.ContinuationPoint);

        /// <summary>
        /// Initializes the historical read results based the provided nodes to read.
        /// </summary>
        /// <returns>Returns a dictionary with NodeId as key and the historical read results</returns>
        public static Dictionary<NodeId, HistoricalReadResult> Initialize(HistoryReadValueIdCollection nodesToRead)
        {
            return Create(nodesToRead, null);
        }

        /// <summary>
        /// Creates the historical read results with the provided nodes to read and the read results.
        /// </summary>
        /// <returns>Returns a dictionary with NodeId as key and the historical read results</returns>
        public static Dictionary<NodeId, HistoricalReadResult> Create(HistoryReadValueIdCollection nodesToRead, List<HistoryDataReadResult> readResults)
        {
            var results = new Dictionary<NodeId, HistoricalReadResult>();
            for (int i = 0; i < nodesToRead.Count; i++)
            {
                HistoryReadValueId nodeToRead = nodesToRead[i];
                HistoryDataReadResult historicalReadResult = readResults?[i];
                results.Add(nodeToRead.NodeId, new HistoricalReadResult(nodeToRead, historicalReadResult));
            }
            return results;
        }
    }
}
