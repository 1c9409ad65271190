// Stand-in for the UA SDK's nodeset import (the SDK is not available): reads a UANodeSet XML
// document (namespace table, aliases, UAObject/UAVariable/... elements with their references and
// scalar values) into the server's address space, mapping the file's namespace indexes to the
// server's namespace table.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    internal sealed class NodesetImporter
    {
        private readonly AddressSpace m_addressSpace;
        private readonly BaseNodeManager m_nodeManager;
        private readonly List<ushort> m_namespaceMap = new List<ushort> { 0 };
        private readonly Dictionary<string, string> m_aliases = new Dictionary<string, string>();

        private static readonly Dictionary<string, NodeClass> s_nodeClasses = new Dictionary<string, NodeClass>
        {
            { "UAObject", NodeClass.Object }, { "UAVariable", NodeClass.Variable }, { "UAMethod", NodeClass.Method },
            { "UAObjectType", NodeClass.ObjectType }, { "UAVariableType", NodeClass.VariableType },
            { "UAReferenceType", NodeClass.ReferenceType }, { "UADataType", NodeClass.DataType }, { "UAView", NodeClass.View }
        };

        public NodesetImporter(AddressSpace addressSpace, BaseNodeManager nodeManager)
        {
            m_addressSpace = addressSpace;
            m_nodeManager = nodeManager;
        }

        /// <summary>
        /// Imports the nodes of the document; returns their ids.
        /// </summary>
        public List<NodeId> Import(XDocument document)
        {
            XElement root = document.Root;
            XNamespace ns = root.Name.Namespace;

            XElement uris = root.Element(ns + "NamespaceUris");
            if (uris != null)
            {
                foreach (XElement uri in uris.Elements(ns + "Uri"))
                {
                    m_namespaceMap.Add(m_addressSpace.GetOrAddNamespace(uri.Value.Trim()));
                }
            }

            XElement aliases = root.Element(ns + "Aliases");
            if (aliases != null)
            {
                foreach (XElement alias in aliases.Elements(ns + "Alias"))
                {
                    m_aliases[(string)alias.Attribute("Alias")] = alias.Value.Trim();
                }
            }

            List<UaNode> nodes = new List<UaNode>();

            foreach (XElement element in root.Elements())
            {
                NodeClass nodeClass;

                if (s_nodeClasses.TryGetValue(element.Name.LocalName, out nodeClass))
                {
                    nodes.Add(ReadNode(element, nodeClass));
                }
            }

            foreach (UaNode node in nodes)
            {
                m_addressSpace.Add(node);
            }

            return nodes.Select(n => n.NodeId).ToList();
        }

        private UaNode ReadNode(XElement element, NodeClass nodeClass)
        {
            XNamespace ns = element.Name.Namespace;
            UaNode node = new UaNode
            {
                NodeId = ToNodeId((string)element.Attribute("NodeId")),
                NodeClass = nodeClass,
                BrowseName = ToQualifiedName((string)element.Attribute("BrowseName")),
                NodeManager = m_nodeManager,
                IsAbstract = (bool?)element.Attribute("IsAbstract") ?? false,
                Symmetric = (bool?)element.Attribute("Symmetric") ?? false,
                EventNotifier = (byte?)(int?)element.Attribute("EventNotifier") ?? 0,
                AccessLevel = (byte?)(int?)element.Attribute("AccessLevel") ?? AccessLevels.CurrentRead,
                ValueRank = (int?)element.Attribute("ValueRank") ?? ValueRanks.Scalar,
            };

            // The Locale attribute of DisplayName, Description and InverseName is ignored here,
            // and only the text is kept, unlike the UA SDK, which keeps each LocalizedText's
            // locale.
            string displayName = (string)element.Element(ns + "DisplayName");
            node.DisplayName = new LocalizedText(displayName ?? node.BrowseName.Name);
            string description = (string)element.Element(ns + "Description");
            node.Description = description == null ? null : new LocalizedText(description);
            string inverseName = (string)element.Element(ns + "InverseName");
            node.InverseName = inverseName == null ? null : new LocalizedText(inverseName);

            if (nodeClass == NodeClass.Variable || nodeClass == NodeClass.VariableType)
            {
                node.DataType = ToNodeId((string)element.Attribute("DataType") ?? "BaseDataType");
                XElement value = element.Element(ns + "Value");
                node.Value = value == null ? null : ReadValue(value.Elements().FirstOrDefault());
            }

            XElement references = element.Element(ns + "References");
            if (references != null)
            {
                foreach (XElement reference in references.Elements(ns + "Reference"))
                {
                    node.References.Add(new UaReference
                    {
                        ReferenceTypeId = ToNodeId((string)reference.Attribute("ReferenceType")),
                        IsInverse = !((bool?)reference.Attribute("IsForward") ?? true),
                        TargetId = ToNodeId(reference.Value.Trim())
                    });
                }
            }

            return node;
        }

        /// <summary>
        /// Reads a scalar value or a ListOf... element of the UA XML types schema.
        /// </summary>
        private static object ReadValue(XElement value)
        {
            if (value == null) return null;

            string name = value.Name.LocalName;

            if (name.StartsWith("ListOf", StringComparison.Ordinal))
            {
                List<object> items = value.Elements().Select(ReadValue).ToList();
                Type elementType = items.Count > 0 && items[0] != null ? items[0].GetType() : typeof(object);
                Array array = Array.CreateInstance(elementType, items.Count);
                for (int ii = 0; ii < items.Count; ii++) array.SetValue(items[ii], ii);
                return array;
            }

            string text = value.Value.Trim();
            CultureInfo inv = CultureInfo.InvariantCulture;

            // Only these scalar types, and ListOf arrays of them, are decoded in this stub.
            // ExtensionObject, NodeId, Guid, ByteString, QualifiedName and the other UA XML types
            // fall to the default case and give a null value. The UA SDK instead decodes them into
            // typed values.
            switch (name)
            {
                case "Boolean": return Boolean.Parse(text);
                case "SByte": return SByte.Parse(text, inv);
                case "Byte": return Byte.Parse(text, inv);
                case "Int16": return Int16.Parse(text, inv);
                case "UInt16": return UInt16.Parse(text, inv);
                case "Int32": return Int32.Parse(text, inv);
                case "UInt32": return UInt32.Parse(text, inv);
                case "Int64": return Int64.Parse(text, inv);
                case "UInt64": return UInt64.Parse(text, inv);
                case "Float": return Single.Parse(text, inv);
                case "Double": return Double.Parse(text, inv);
                case "String": return value.Value;
                case "DateTime": return DateTime.Parse(text, inv, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal);
                // Only the Text child is read and Locale is dropped, unlike the UA SDK, which
                // keeps the locale of a LocalizedText value.
                case "LocalizedText": return new LocalizedText(value.Elements().Where(e => e.Name.LocalName == "Text").Select(e => e.Value).FirstOrDefault());
                default: return null;
            }
        }

        private NodeId ToNodeId(string text)
        {
            string alias;

            if (m_aliases.TryGetValue(text, out alias)) text = alias;

            NodeId nodeId = NodeId.Parse(text);
            return nodeId.NamespaceIndex == 0 ? nodeId : WithNamespace(nodeId, MapNamespace(nodeId.NamespaceIndex));
        }

        private QualifiedName ToQualifiedName(string text)
        {
            int colon = text.IndexOf(':');
            ushort index;

            if (colon > 0 && UInt16.TryParse(text.Substring(0, colon), out index))
            {
                return new QualifiedName(text.Substring(colon + 1), MapNamespace(index));
            }

            return new QualifiedName(text, 0);
        }

        private ushort MapNamespace(ushort index)
        {
            return index < m_namespaceMap.Count ? m_namespaceMap[index] : index;
        }

        /// <summary>
        /// The same identifier in another namespace.
        /// </summary>
        private static NodeId WithNamespace(NodeId nodeId, ushort namespaceIndex)
        {
            switch (nodeId.IdType)
            {
                case IdType.Numeric: return new NodeId((uint)nodeId.Identifier, namespaceIndex);
                case IdType.String: return new NodeId((string)nodeId.Identifier, namespaceIndex);
                case IdType.Guid: return new NodeId((Guid)nodeId.Identifier, namespaceIndex);
                default: return new NodeId((byte[])nodeId.Identifier, namespaceIndex);
            }
        }
    }
}
