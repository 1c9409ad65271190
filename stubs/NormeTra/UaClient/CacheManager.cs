// Stand-in for the UA SDK's client-side node cache (the SDK is not available): attributes and type relations
// are read from the server through the session once and kept.
using System;
using System.Collections.Generic;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// Caches attributes of the server's nodes and the super types of its types.
    /// </summary>
    public class CacheManager
    {
        private readonly Session m_session;
        private readonly Dictionary<string, object> m_attributes = new Dictionary<string, object>();
        private readonly Dictionary<NodeId, NodeId> m_superTypes = new Dictionary<NodeId, NodeId>();

        public CacheManager(Session session)
        {
            m_session = session;
        }

        public T GetAttribute<T>(NodeId nodeId, uint attributeId)
        {
            return GetAttribute(nodeId, attributeId, default(T));
        }

        /// <summary>
        /// Returns an attribute of a node, or the default value when it can't be read or is of another type.
        /// </summary>
        public T GetAttribute<T>(NodeId nodeId, uint attributeId, T defaultValue)
        {
            string key = nodeId + "/" + attributeId;
            object value;

            lock (m_attributes)
            {
                if (!m_attributes.TryGetValue(key, out value))
                {
                    DataValue result = m_session.Read(new List<ReadValueId> { new ReadValueId { NodeId = nodeId, AttributeId = attributeId } })[0];
                    value = result.StatusCode.IsGood() ? result.Value : null;
                    m_attributes[key] = value;
                }
            }

            // enumerations (NodeClass) travel as integers.
            if (typeof(T).IsEnum && value is int)
            {
                return (T)Enum.ToObject(typeof(T), value);
            }

            return value is T ? (T)value : defaultValue;
        }

        /// <summary>
        /// Returns the display name of a node, or the text of its id when it has none; empty for a null id.
        /// </summary>
        public string GetDisplayText(ExpandedNodeId nodeId)
        {
            if (ExpandedNodeId.IsNull(nodeId))
            {
                return String.Empty;
            }

            LocalizedText displayName = nodeId.IsAbsolute ? null : GetAttribute<LocalizedText>((NodeId)nodeId, Attributes.DisplayName);
            return LocalizedText.IsNullOrEmpty(displayName) ? nodeId.ToString() : displayName.Text;
        }

        /// <summary>
        /// Whether the type is the super type or one of its subtypes (following inverse HasSubtype references).
        /// </summary>
        public bool IsTypeOf(ExpandedNodeId subTypeId, ExpandedNodeId superTypeId)
        {
            if (ExpandedNodeId.IsNull(subTypeId) || ExpandedNodeId.IsNull(superTypeId) || subTypeId.IsAbsolute || superTypeId.IsAbsolute)
            {
                return false;
            }

            NodeId superType = (NodeId)superTypeId;

            for (NodeId typeId = (NodeId)subTypeId; typeId != null; typeId = GetSuperType(typeId))
            {
                if (typeId == superType) return true;
            }

            return false;
        }

        private NodeId GetSuperType(NodeId typeId)
        {
            lock (m_superTypes)
            {
                NodeId superType;

                if (!m_superTypes.TryGetValue(typeId, out superType))
                {
                    BrowseContext context = new BrowseContext { BrowseDirection = BrowseDirection.Inverse, ReferenceTypeId = ReferenceTypeIds.HasSubtype, IncludeSubtypes = false };
                    byte[] continuationPoint;
                    List<ReferenceDescription> references = m_session.Browse(typeId, context, null, out continuationPoint);
                    superType = references.Count > 0 ? (NodeId)references[0].NodeId : null;
                    m_superTypes[typeId] = superType;
                }

                return superType;
            }
        }
    }
}
