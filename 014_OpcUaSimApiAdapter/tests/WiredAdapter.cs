using System;
using System.Collections.Generic;
using System.Linq;
using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUaContract;

namespace OpcUaSimApi.Adapter.Tests
{
    /// <summary>
    /// The adapter as Connection's constructor wires it once its caller check has passed: the OPC UA connection opened
    /// with the settings of the configuration, then NodeIO, TagIO and the node tree. Connection itself refuses these tests.
    /// </summary>
    internal sealed class WiredAdapter : IDisposable
    {
        private readonly IOpcUaConnection connection;

        public WiredAdapter(IOpcUaConnection connection, Configuration configuration)
        {
            this.connection = connection;
            var logger = new FileLogger(configuration);
            OpenResult = connection.Open(Connection.GetConnectionSettings(configuration), logger);
            var nodeIO = new NodeIO(connection, logger, configuration);
            TagIO = new TagIO(connection, logger, configuration);
            Nodes = new NodeBuilder(connection, logger, configuration, nodeIO, TagIO).CollectNodes();
        }

        public OpenConnectionResult OpenResult { get; }
        public TagIO TagIO { get; }
        public IList<INode> Nodes { get; }

        /// <summary>The tags with their columns 0, 1, ... as TagIO takes them.</summary>
        public static IList<(ITag tag, int targetColumn)> Columns(IEnumerable<ITag> tags) => tags.Select((tag, column) => (tag, column)).ToList();

        public void Dispose() => connection.Dispose();
    }
}
