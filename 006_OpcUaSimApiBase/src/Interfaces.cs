using System;
using System.Collections.Generic;

namespace OpcUaSimApi.Base
{
    /// <summary>
    /// A value source of the host, such as one OPC UA variable.
    /// </summary>
    public interface ITag
    {
        string Name { get; }
        ITagIO TagIO { get; }
        DateTime UpdateTime { get; }
    }

    /// <summary>
    /// A folder of the host's tree, holding child nodes and tags.
    /// </summary>
    public interface INode
    {
        string Name { get; }
        IList<INode> Nodes { get; }
        IList<ITag> Tags { get; }

        /// <summary>
        /// The batches that ran on this node within the given times.
        /// </summary>
        IList<BatchInfo> GetActiveBatches(DateTime beginTime, DateTime endTime);
    }

    /// <summary>
    /// Reads and writes the values of tags. Each tag comes with the column of the data row it
    /// belongs to.
    /// </summary>
    public interface ITagIO
    {
        void ReadCurrentData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[] data);
        void ReadHistoricalData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[][] data, DateTime begin, TimeSpan interval);
        void ReadBatchData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[] data, string batchId, DateTime hint);
        void ReadDiscreteData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[][] data, string batchId, DateTime hint);
        void WriteHistoricalData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[][] data, DateTime begin, TimeSpan interval);
        void WriteBatchData(IList<(ITag tag, int targetColumn)> tagsAndColumns, object[] data, string batchId, DateTime hint);
    }

    /// <summary>
    /// A connection of the host to a data source: its node tree, data access and logging.
    /// </summary>
    public interface IConnection : ILogger, IDisposable
    {
        IList<INode> Nodes { get; }
        DateTime CurrentTime { get; }

        void ReadCurrentData(IList<ITag> tags, object[] data);
        void ReadHistoricalData(IList<ITag> tags, object[][] data, DateTime begin, TimeSpan interval);
        void ReadBatchData(IList<ITag> tags, object[] data, string batchId, DateTime hint);
        void ReadDiscreteData(IList<ITag> tags, object[][] data, string batchId, DateTime hint);
        void WriteHistoricalData(IList<ITag> tags, object[][] data, DateTime begin, TimeSpan interval);
        void WriteBatchData(IList<ITag> tags, object[] data, string batchId, DateTime hint);
    }

    /// <summary>
    /// One batch: its identifier and the time it ran. An end of <see cref="Constants.EmptyDateTime"/>
    /// means the batch is still running.
    /// </summary>
    public class BatchInfo
    {
        public BatchInfo(string batchId, DateTime startTime)
        {
            BatchId = batchId;
            StartTime = startTime;
        }

        public string BatchId { get; }
        public DateTime StartTime { get; }
        public DateTime EndTime { get; set; } = Constants.EmptyDateTime;
    }
}
