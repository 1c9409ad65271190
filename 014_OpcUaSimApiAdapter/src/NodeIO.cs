using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUaContract;
using System;
using System.Collections.Generic;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// NodeIO class. For handling reading of information and data from OPC UA server.
    /// </summary>
    internal class NodeIO : INodeIO
    {
        private IOpcUaConnection connection;
        private ILogger logger;
        private Configuration configuration;

        public NodeIO(IOpcUaConnection opcConnection, ILogger logger, Configuration configuration)
        {
            connection = opcConnection;
            this.logger = logger;
            this.configuration = configuration;
        }

        /// <summary>
        /// Reads the active batches from the associated server.
        /// </summary>
        public IList<BatchInfo> GetActiveBatches(INode node, DateTime beginTime, DateTime endTime)
        {
            // A new reader is built for every call, so each request uses the currently configured
            // number of values per history read.
            HistoricalData reader = new HistoricalData(connection, logger, configuration.NumValuesPerRead);
            return reader.GetActiveBatches(node, beginTime, endTime);
        }
    }
}
