// Stand-in for the UA SDK's server address space (the SDK is not available): the nodes with their
// attributes and references, the namespace table, and reading/writing of attributes of nodes the
// server keeps itself.
using System;
using System.Collections.Generic;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    /// <summary>
    /// Models a server address space as nodes in a dictionary keyed by NodeId, which also serves as
    /// the lock returned by Lock; the namespace table starts with the UA namespace and the
    /// application URI, and GetOrAddNamespace appends unknown URIs. Add and AddReference store each
    /// reference once and mirror it as an inverse on its target if that node is present, and Add
    /// also mirrors references that earlier nodes hold toward the new one. IsTypeOf follows inverse
    /// HasSubtype references for up to 32 levels. ReadAttribute answers only the attributes that
    /// fit the node class and returns BadAttributeIdInvalid for the rest; a value drawn from
    /// ValueSource is stamped with the read time. WriteValue accepts only a whole Value of a
    /// writable variable without ValueSource, and only when the new value's type matches the old
    /// one.
    /// </summary>
    internal sealed class UaReference
    {
        public NodeId ReferenceTypeId;
        public bool IsInverse;
        public NodeId TargetId;
    }

    internal sealed class UaNode
    {
        public NodeId NodeId;
        public NodeClass NodeClass;
        public QualifiedName BrowseName;
        public LocalizedText DisplayName;
        public LocalizedText Description;
        public NodeId DataType;
        public int ValueRank = ValueRanks.Scalar;
        public byte AccessLevel = AccessLevels.CurrentRead;
        public byte EventNotifier;
        public bool IsAbstract;
        public bool Symmetric;
        public LocalizedText InverseName;
        public object Value;
        public Func<object> ValueSource;
        public DateTime Timestamp = DateTime.UtcNow;
        public NodeHandle Handle;
        public BaseNodeManager NodeManager;
        public readonly List<UaReference> References = new List<UaReference>();

        /// <summary>
        /// A variable whose AccessLevel lets its history be read keeps history (ServerHistory).
        /// </summary>
        public bool Historizing
        {
            get { return NodeClass == NodeClass.Variable && (AccessLevel & AccessLevels.HistoryRead) != 0; }
        }

        public NodeId TypeDefinition
        {
            get
            {
                foreach (UaReference reference in References)
                {
                    if (!reference.IsInverse && reference.ReferenceTypeId == ReferenceTypeIds.HasTypeDefinition) return reference.TargetId;
                }

                return NodeId.Null;
            }
        }
    }

    /// <summary>
    /// The nodes of a server and its namespace table.
    /// </summary>
    internal sealed class AddressSpace
    {
        private readonly Dictionary<NodeId, UaNode> m_nodes = new Dictionary<NodeId, UaNode>();

        public AddressSpace(string applicationUri)
        {
            NamespaceUris = new List<string> { "http://opcfoundation.org/UA/", applicationUri };
        }

        public object Lock { get { return m_nodes; } }

        public List<string> NamespaceUris { get; private set; }

        public ushort GetOrAddNamespace(string uri)
        {
            lock (m_nodes)
            {
                int index = NamespaceUris.IndexOf(uri);

                if (index < 0)
                {
                    NamespaceUris.Add(uri);
                    index = NamespaceUris.Count - 1;
                }

                return (ushort)index;
            }
        }

        public UaNode Find(NodeId nodeId)
        {
            lock (m_nodes)
            {
                UaNode node;
                return nodeId != null && m_nodes.TryGetValue(nodeId, out node) ? node : null;
            }
        }

        public List<UaNode> FindAll(Predicate<UaNode> match)
        {
            lock (m_nodes)
            {
                return new List<UaNode>(m_nodes.Values).FindAll(match);
            }
        }

        /// <summary>
        /// Adds (or replaces) a node and the inverse of each of its references on the targets already present.
        /// </summary>
        public void Add(UaNode node)
        {
            lock (m_nodes)
            {
                m_nodes[node.NodeId] = node;

                foreach (UaReference reference in node.References.ToArray())
                {
                    AddInverse(node.NodeId, reference);
                }

                // references of nodes added earlier that point at this one.
                foreach (UaNode other in m_nodes.Values)
                {
                    if (other == node) continue;

                    foreach (UaReference reference in other.References)
                    {
                        if (reference.TargetId == node.NodeId) AddInverse(other.NodeId, reference);
                    }
                }
            }
        }

        public void AddReference(NodeId sourceId, NodeId referenceTypeId, bool isInverse, NodeId targetId)
        {
            lock (m_nodes)
            {
                UaNode source = Find(sourceId);
                UaReference reference = new UaReference { ReferenceTypeId = referenceTypeId, IsInverse = isInverse, TargetId = targetId };

                if (source != null && !HasReference(source, reference))
                {
                    source.References.Add(reference);
                }

                AddInverse(sourceId, reference);
            }
        }

        private void AddInverse(NodeId sourceId, UaReference reference)
        {
            UaNode target;

            if (m_nodes.TryGetValue(reference.TargetId, out target))
            {
                UaReference inverse = new UaReference { ReferenceTypeId = reference.ReferenceTypeId, IsInverse = !reference.IsInverse, TargetId = sourceId };

                if (!HasReference(target, inverse)) target.References.Add(inverse);
            }
        }

        private static bool HasReference(UaNode node, UaReference reference)
        {
            foreach (UaReference existing in node.References)
            {
                if (existing.IsInverse == reference.IsInverse && existing.ReferenceTypeId == reference.ReferenceTypeId && existing.TargetId == reference.TargetId)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Whether the type is the super type or one of its subtypes (following inverse HasSubtype references).
        /// </summary>
        public bool IsTypeOf(NodeId typeId, NodeId superTypeId)
        {
            lock (m_nodes)
            {
                for (int depth = 0; !NodeId.IsNull(typeId) && depth < 32; depth++)
                {
                    if (typeId == superTypeId) return true;

                    UaNode type = Find(typeId);
                    typeId = NodeId.Null;

                    if (type != null)
                    {
                        foreach (UaReference reference in type.References)
                        {
                            if (reference.IsInverse && reference.ReferenceTypeId == ReferenceTypeIds.HasSubtype) typeId = reference.TargetId;
                        }
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Reads an attribute of a node the server keeps itself.
        /// </summary>
        public DataValue ReadAttribute(UaNode node, uint attributeId)
        {
            bool variable = (node.NodeClass & (NodeClass.Variable | NodeClass.VariableType)) != 0;
            bool type = (node.NodeClass & (NodeClass.ObjectType | NodeClass.VariableType | NodeClass.ReferenceType | NodeClass.DataType)) != 0;
            object value;

            switch (attributeId)
            {
                case Attributes.NodeId: value = node.NodeId; break;
                case Attributes.NodeClass: value = (int)node.NodeClass; break;
                case Attributes.BrowseName: value = node.BrowseName; break;
                case Attributes.DisplayName: value = node.DisplayName; break;
                case Attributes.Description: value = node.Description ?? new LocalizedText(String.Empty); break;
                case Attributes.WriteMask:
                case Attributes.UserWriteMask: value = 0u; break;
                case Attributes.IsAbstract: if (!type) goto default; value = node.IsAbstract; break;
                case Attributes.Symmetric: if (node.NodeClass != NodeClass.ReferenceType) goto default; value = node.Symmetric; break;
                case Attributes.InverseName: if (node.NodeClass != NodeClass.ReferenceType) goto default; value = node.InverseName; break;
                case Attributes.EventNotifier: if ((node.NodeClass & (NodeClass.Object | NodeClass.View)) == 0) goto default; value = node.EventNotifier; break;
                case Attributes.Value:
                    if (!variable) goto default;
                    lock (m_nodes)
                    {
                        // a computed value is as of this read.
                        DateTime now = DateTime.UtcNow;
                        return new DataValue(new Variant(node.ValueSource != null ? node.ValueSource() : node.Value), node.ValueSource != null ? now : node.Timestamp) { ServerTimestamp = now };
                    }
                case Attributes.DataType: if (!variable) goto default; value = node.DataType ?? new NodeId(24); break;
                case Attributes.ValueRank: if (!variable) goto default; value = node.ValueRank; break;
                case Attributes.ArrayDimensions: if (!variable) goto default; value = new uint[0]; break;
                case Attributes.AccessLevel:
                case Attributes.UserAccessLevel: if (node.NodeClass != NodeClass.Variable) goto default; value = node.AccessLevel; break;
                case Attributes.MinimumSamplingInterval: if (node.NodeClass != NodeClass.Variable) goto default; value = 0.0; break;
                case Attributes.Historizing: if (node.NodeClass != NodeClass.Variable) goto default; value = node.Historizing; break;
                case Attributes.Executable:
                case Attributes.UserExecutable: if (node.NodeClass != NodeClass.Method) goto default; value = true; break;
                default: return new DataValue(StatusCodes.BadAttributeIdInvalid);
            }

            return new DataValue(new Variant(value)) { ServerTimestamp = DateTime.UtcNow };
        }

        /// <summary>
        /// Writes the value of a variable the server keeps itself.
        /// </summary>
        public StatusCode WriteValue(UaNode node, uint attributeId, string indexRange, DataValue value)
        {
            if (attributeId != Attributes.Value || node.NodeClass != NodeClass.Variable)
            {
                return StatusCodes.BadNotWritable;
            }

            if ((node.AccessLevel & AccessLevels.CurrentWrite) == 0 || node.ValueSource != null)
            {
                return StatusCodes.BadNotWritable;
            }

            if (!String.IsNullOrEmpty(indexRange))
            {
                return StatusCodes.BadIndexRangeInvalid;
            }

            object newValue = value == null ? null : value.Value;

            if (node.Value != null && newValue != null && newValue.GetType() != node.Value.GetType())
            {
                return StatusCodes.BadTypeMismatch;
            }

            lock (m_nodes)
            {
                node.Value = newValue;
                node.Timestamp = value.SourceTimestamp != DateTime.MinValue ? value.SourceTimestamp : DateTime.UtcNow;
            }

            return StatusCodes.Good;
        }
    }
}
