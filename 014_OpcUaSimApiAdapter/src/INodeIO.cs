/*
 * Internal contract for fetching the batches active on a node between two times.
 */
using System;
using System.Collections.Generic;
using OpcUaSimApi.Base;

namespace OpcUaSimApi.Adapter
{
    internal interface INodeIO
    {
        IList<BatchInfo> GetActiveBatches(INode node, DateTime beginTime, DateTime endTime);
    }
}
