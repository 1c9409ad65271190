/*
 * Implements ITag over a name, an ITagIO and an OPC UA NodeId, and adds an extension that recovers
 * the NodeId from any ITag.
 */
using System;
using OpcUaSimApi.Base;
using NormeTra.UaBase;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    ///     This class represents an OPC UA tag.
    /// </summary>
    public class Tag : ITag
    {
        public Tag(string name, ITagIO tagIO, NodeId nodeId)
        {
            Name = name;
            TagIO = tagIO;
            NodeId = nodeId;
        }

        public string Name { get; }
        public ITagIO TagIO { get; }
        public NodeId NodeId { get; }
        /// <summary>
        /// The clock is read on every access, so two reads can differ.
        /// </summary>
        public DateTime UpdateTime => DateTime.UtcNow;

        public override string ToString()
        {
            return Name;
        }

        public virtual object? GetValue(object? value)
        {
            return value;
        }
    }

    public static class TagExtensions
    {
        /// <summary>
        /// Yields null for a null tag or for any ITag that is not a Tag.
        /// </summary>
        public static NodeId? GetNodeId(this ITag tag) => (tag as Tag)?.NodeId;
    }
}
