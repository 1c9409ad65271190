using System;
using System.Collections.Generic;
using OpcUaSimApi.Base;
using NormeTra.UaBase;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    ///     This class represents a folder of the OPC UA node tree: an object, or a variable with
    ///     children, holding its child nodes and tags.
    /// </summary>
    public class Node : INode
    {
        private readonly INodeIO nodeIO;

        internal Node(string name, INodeIO nodeIO, NodeId nodeId)
        {
            Name = name;
            this.nodeIO = nodeIO;
            NodeId = nodeId;
        }

        public string Name { get; }
        public NodeId NodeId { get; }
        public IList<INode> Nodes { get; } = new List<INode>();
        public IList<ITag> Tags { get; } = new List<ITag>();

        public void AddNode(INode node) => Nodes.Add(node);

        public void AddTag(ITag tag) => Tags.Add(tag);

        public IList<BatchInfo> GetActiveBatches(DateTime beginTime, DateTime endTime) => nodeIO.GetActiveBatches(this, beginTime, endTime);

        public override string ToString()
        {
            return Name;
        }
    }

    public static class NodeExtensions
    {
        /// <summary>
        /// Yields null for any INode that is not a Node.
        /// </summary>
        public static NodeId? GetNodeId(this INode node) => (node as Node)?.NodeId;
    }
}
