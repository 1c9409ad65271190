/*
 * Defines the client-side OPC UA operations behind one disposable connection: opening with
 * settings and a logger, browsing references under a node, type and array-length queries, reading
 * current values and raw or modified history, writing history, and turning API data into a
 * DataValue for a node.
 */
using NormeTra.UaBase;
using NormeTra.UaClient;
using System;
using System.Collections.Generic;

namespace OpcUaSimApi.OpcUaContract
{
    public interface IOpcUaConnection : IDisposable
    {
        OpenConnectionResult Open(ConnectionSettings connectionSettings, ISimpleLogger logger);
        void Close();
        bool MFCSServerWithHistoryAndBatchName { get; }

        string GetDisplayName(NodeId nodeId);
        IList<ReferenceDescription> GetNodes(NodeId nodeId);
        /// <summary>
        /// Overload taking a browsed reference instead of a bare node id.
        /// </summary>
        IList<ReferenceDescription> GetNodes(ReferenceDescription node);
        bool IsVariableSubTypeOf(ExpandedNodeId subTypeId, ExpandedNodeId superTypeId);
        int GetArrayLength(NodeId nodeId);

        List<DataValue> ReadCurrentData(List<ReadValueId> nodesToRead);
        List<HistoryDataReadResult> ReadHistoricalData(List<HistoryReadValueId> nodesToRead, ReadRawModifiedDetails details);

        List<StatusCode> WriteHistoricalData(IList<WriteValue> nodesToWrite);

        DataValue ConvertSimApiDataToDataValue(object data, NodeId nodeId);
    }
}
