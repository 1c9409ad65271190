// Stand-in for the missing NormeTra UA SDK: node identifiers and names (NodeId, ExpandedNodeId, QualifiedName,
// LocalizedText) with the UA text form ("i=85", "ns=2;i=6010", "ns=1;s=Name"). Written from the callers in 012-020.
using System;
using System.Globalization;
using System.Runtime.Serialization;

namespace NormeTra.UaBase
{
    #region IdType Enumeration
    /// <summary>
    /// The kind of identifier held by a NodeId.
    /// </summary>
    public enum IdType
    {
        Numeric = 0,
        String = 1,
        Guid = 2,
        Opaque = 3
    }
    #endregion

    #region NodeId Class
    /// <summary>
    /// Identifies a node in a server address space: a namespace index and an identifier.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class NodeId : IEquatable<NodeId>
    {
        #region Constructors
        /// <summary>
        /// Initializes a null node id.
        /// </summary>
        public NodeId()
        {
            m_identifier = 0u;
        }

        /// <summary>
        /// Initializes a numeric node id in namespace 0.
        /// </summary>
        public NodeId(uint value) : this(value, 0)
        {
        }

        /// <summary>
        /// Initializes a numeric node id.
        /// </summary>
        public NodeId(uint value, ushort namespaceIndex)
        {
            m_identifier = value;
            m_namespaceIndex = namespaceIndex;
        }

        /// <summary>
        /// Initializes a string node id.
        /// </summary>
        public NodeId(string value, ushort namespaceIndex)
        {
            m_identifier = value ?? String.Empty;
            m_namespaceIndex = namespaceIndex;
        }

        /// <summary>
        /// Initializes a guid node id.
        /// </summary>
        public NodeId(Guid value, ushort namespaceIndex)
        {
            m_identifier = value;
            m_namespaceIndex = namespaceIndex;
        }

        /// <summary>
        /// Initializes an opaque node id.
        /// </summary>
        public NodeId(byte[] value, ushort namespaceIndex)
        {
            m_identifier = value ?? new byte[0];
            m_namespaceIndex = namespaceIndex;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// The null node id (i=0).
        /// </summary>
        public static readonly NodeId Null = new NodeId();

        /// <summary>
        /// The namespace index.
        /// </summary>
        public ushort NamespaceIndex
        {
            get { return m_namespaceIndex; }
        }

        /// <summary>
        /// The kind of identifier.
        /// </summary>
        public IdType IdType
        {
            get
            {
                if (m_identifier is string) return IdType.String;
                if (m_identifier is Guid) return IdType.Guid;
                if (m_identifier is byte[]) return IdType.Opaque;
                return IdType.Numeric;
            }
        }

        /// <summary>
        /// The identifier (uint, string, Guid or byte[]).
        /// </summary>
        public object Identifier
        {
            get { return m_identifier; }
        }

        /// <summary>
        /// The text form, used when the node id is serialized.
        /// </summary>
        [DataMember(Name = "Identifier", Order = 1)]
        private string IdentifierText
        {
            get { return ToString(); }
            set
            {
                NodeId parsed = Parse(value);
                m_identifier = parsed.m_identifier;
                m_namespaceIndex = parsed.m_namespaceIndex;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// True if the node id is null or i=0 / empty.
        /// </summary>
        public static bool IsNull(NodeId nodeId)
        {
            if ((object)nodeId == null)
            {
                return true;
            }

            if (nodeId.m_namespaceIndex != 0)
            {
                return false;
            }

            switch (nodeId.IdType)
            {
                case IdType.Numeric: return (uint)nodeId.m_identifier == 0;
                case IdType.String: return ((string)nodeId.m_identifier).Length == 0;
                case IdType.Guid: return (Guid)nodeId.m_identifier == Guid.Empty;
                default: return ((byte[])nodeId.m_identifier).Length == 0;
            }
        }

        /// <summary>
        /// True if the expanded node id is null.
        /// </summary>
        public static bool IsNull(ExpandedNodeId nodeId)
        {
            return ExpandedNodeId.IsNull(nodeId);
        }

        /// <summary>
        /// Parses the text form "[ns=n;]i=|s=|g=|b=value"; a plain number is taken as i=. Other text throws FormatException.
        /// </summary>
        public static NodeId Parse(string text)
        {
            if (String.IsNullOrEmpty(text))
            {
                return new NodeId();
            }

            ushort namespaceIndex = 0;
            string rest = text.Trim();

            if (rest.StartsWith("ns=", StringComparison.Ordinal))
            {
                int index = rest.IndexOf(';');

                if (index < 0 || !UInt16.TryParse(rest.Substring(3, index - 3), NumberStyles.None, CultureInfo.InvariantCulture, out namespaceIndex))
                {
                    throw new FormatException(String.Format("Invalid namespace index in NodeId '{0}'.", text));
                }

                rest = rest.Substring(index + 1);
            }

            uint numeric;

            if (rest.Length > 2 && rest[1] == '=')
            {
                string value = rest.Substring(2);

                switch (rest[0])
                {
                    case 'i':
                        if (UInt32.TryParse(value, NumberStyles.None, CultureInfo.InvariantCulture, out numeric))
                        {
                            return new NodeId(numeric, namespaceIndex);
                        }
                        break;

                    case 's':
                        return new NodeId(value, namespaceIndex);

                    case 'g':
                        Guid guid;
                        if (Guid.TryParse(value, out guid))
                        {
                            return new NodeId(guid, namespaceIndex);
                        }
                        break;

                    case 'b':
                        try
                        {
                            return new NodeId(Convert.FromBase64String(value), namespaceIndex);
                        }
                        catch (FormatException)
                        {
                        }
                        break;
                }
            }
            else if (UInt32.TryParse(rest, NumberStyles.None, CultureInfo.InvariantCulture, out numeric))
            {
                return new NodeId(numeric, namespaceIndex);
            }

            throw new FormatException(String.Format("Cannot parse NodeId '{0}'.", text));
        }

        /// <summary>
        /// Returns the text form, e.g. "i=85" or "ns=2;i=6010".
        /// </summary>
        public override string ToString()
        {
            string prefix = (m_namespaceIndex != 0) ? "ns=" + m_namespaceIndex.ToString(CultureInfo.InvariantCulture) + ";" : String.Empty;

            switch (IdType)
            {
                case IdType.String: return prefix + "s=" + m_identifier;
                case IdType.Guid: return prefix + "g=" + m_identifier;
                case IdType.Opaque: return prefix + "b=" + Convert.ToBase64String((byte[])m_identifier);
                default: return prefix + "i=" + ((uint)m_identifier).ToString(CultureInfo.InvariantCulture);
            }
        }

        /// <inheritdoc/>
        public bool Equals(NodeId other)
        {
            if ((object)other == null)
            {
                return false;
            }

            return m_namespaceIndex == other.m_namespaceIndex && ToString() == other.ToString();
        }

        /// <inheritdoc/>
        public override bool Equals(object obj)
        {
            ExpandedNodeId expanded = obj as ExpandedNodeId;

            if (expanded != null)
            {
                return !expanded.IsAbsolute && Equals(expanded.InnerNodeId);
            }

            return Equals(obj as NodeId);
        }

        /// <inheritdoc/>
        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }

        public static bool operator ==(NodeId a, NodeId b)
        {
            if ((object)a == null)
            {
                return (object)b == null;
            }

            return a.Equals(b);
        }

        public static bool operator !=(NodeId a, NodeId b)
        {
            return !(a == b);
        }

        /// <summary>
        /// Converts a numeric id in namespace 0.
        /// </summary>
        public static implicit operator NodeId(uint value)
        {
            return new NodeId(value);
        }
        #endregion

        #region Private Fields
        private object m_identifier;
        private ushort m_namespaceIndex;
        #endregion
    }
    #endregion

    #region ExpandedNodeId Class
    /// <summary>
    /// A node id that may name its namespace by URI instead of by index.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class ExpandedNodeId : IEquatable<ExpandedNodeId>
    {
        /// <summary>
        /// Initializes a null id.
        /// </summary>
        public ExpandedNodeId() : this(new NodeId())
        {
        }

        /// <summary>
        /// Wraps a node id.
        /// </summary>
        public ExpandedNodeId(NodeId nodeId)
        {
            m_nodeId = nodeId ?? new NodeId();
        }

        /// <summary>
        /// Initializes a numeric id in the namespace with the given URI.
        /// </summary>
        public ExpandedNodeId(uint value, string namespaceUri)
        {
            m_nodeId = new NodeId(value, 0);
            m_namespaceUri = namespaceUri;
        }

        /// <summary>
        /// Initializes a string id in the namespace with the given URI.
        /// </summary>
        public ExpandedNodeId(string value, string namespaceUri)
        {
            m_nodeId = new NodeId(value, 0);
            m_namespaceUri = namespaceUri;
        }

        /// <summary>
        /// The namespace URI (null if the namespace is given by index).
        /// </summary>
        public string NamespaceUri
        {
            get { return m_namespaceUri; }
        }

        /// <summary>
        /// The namespace index of the inner node id.
        /// </summary>
        public ushort NamespaceIndex
        {
            get { return m_nodeId.NamespaceIndex; }
        }

        /// <summary>
        /// The identifier of the inner node id.
        /// </summary>
        public object Identifier
        {
            get { return m_nodeId.Identifier; }
        }

        /// <summary>
        /// The node id without the namespace URI.
        /// </summary>
        public NodeId InnerNodeId
        {
            get { return m_nodeId; }
        }

        /// <summary>
        /// True if the namespace is given by URI, or the node sits on another server.
        /// </summary>
        public bool IsAbsolute
        {
            get { return !String.IsNullOrEmpty(m_namespaceUri) || m_serverIndex != 0; }
        }

        /// <summary>
        /// The index of the server that holds the node (0 = this server).
        /// </summary>
        public uint ServerIndex
        {
            get { return m_serverIndex; }
            set { m_serverIndex = value; }
        }

        /// <summary>
        /// True if the id is null.
        /// </summary>
        public static bool IsNull(ExpandedNodeId nodeId)
        {
            return (object)nodeId == null || (NodeId.IsNull(nodeId.m_nodeId) && String.IsNullOrEmpty(nodeId.m_namespaceUri));
        }

        /// <summary>
        /// Resolves the id to a NodeId, looking the namespace URI up in the namespace table.
        /// Returns null if the URI is not in the table.
        /// </summary>
        public static NodeId ToNodeId(ExpandedNodeId nodeId, System.Collections.Generic.IList<string> namespaceTable)
        {
            if ((object)nodeId == null)
            {
                return null;
            }

            if (String.IsNullOrEmpty(nodeId.m_namespaceUri))
            {
                return nodeId.m_nodeId;
            }

            int index = (namespaceTable != null) ? namespaceTable.IndexOf(nodeId.m_namespaceUri) : -1;

            if (index < 0)
            {
                return null;
            }

            return WithNamespace(nodeId.m_nodeId, (ushort)index);
        }

        /// <summary>
        /// Resolves the id to a NodeId with the namespace table (see the static method).
        /// </summary>
        public NodeId ToNodeId(System.Collections.Generic.IList<string> namespaceTable)
        {
            return ToNodeId(this, namespaceTable);
        }

        private static NodeId WithNamespace(NodeId nodeId, ushort index)
        {
            switch (nodeId.IdType)
            {
                case IdType.String: return new NodeId((string)nodeId.Identifier, index);
                case IdType.Guid: return new NodeId((Guid)nodeId.Identifier, index);
                case IdType.Opaque: return new NodeId((byte[])nodeId.Identifier, index);
                default: return new NodeId((uint)nodeId.Identifier, index);
            }
        }

        /// <summary>
        /// Returns the text form, "nsu=uri;i=1" when the namespace is given by URI.
        /// </summary>
        public override string ToString()
        {
            string text = m_nodeId.ToString();

            if (!String.IsNullOrEmpty(m_namespaceUri))
            {
                text = "nsu=" + m_namespaceUri + ";" + text;
            }

            if (m_serverIndex != 0)
            {
                text = "svr=" + m_serverIndex.ToString(CultureInfo.InvariantCulture) + ";" + text;
            }

            return text;
        }

        /// <inheritdoc/>
        public bool Equals(ExpandedNodeId other)
        {
            return (object)other != null && ToString() == other.ToString();
        }

        /// <inheritdoc/>
        public override bool Equals(object obj)
        {
            NodeId nodeId = obj as NodeId;

            if (nodeId != null)
            {
                return !IsAbsolute && m_nodeId.Equals(nodeId);
            }

            return Equals(obj as ExpandedNodeId);
        }

        /// <inheritdoc/>
        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }

        public static bool operator ==(ExpandedNodeId a, ExpandedNodeId b)
        {
            return (object)a == null ? (object)b == null : a.Equals(b);
        }

        public static bool operator !=(ExpandedNodeId a, ExpandedNodeId b)
        {
            return !(a == b);
        }

        /// <summary>
        /// Wraps a node id.
        /// </summary>
        public static implicit operator ExpandedNodeId(NodeId nodeId)
        {
            return ((object)nodeId == null) ? null : new ExpandedNodeId(nodeId);
        }

        /// <summary>
        /// Returns the inner node id of an id that is not absolute.
        /// </summary>
        public static explicit operator NodeId(ExpandedNodeId nodeId)
        {
            if ((object)nodeId == null)
            {
                return null;
            }

            if (nodeId.IsAbsolute)
            {
                throw new InvalidCastException("Cannot cast an absolute ExpandedNodeId to a NodeId: " + nodeId);
            }

            return nodeId.m_nodeId;
        }

        [DataMember(Name = "Identifier", Order = 1)]
        private string IdentifierText
        {
            get { return ToString(); }
            set
            {
                string text = value ?? String.Empty;

                if (text.StartsWith("svr=", StringComparison.Ordinal))
                {
                    int index = text.IndexOf(';');
                    m_serverIndex = UInt32.Parse(text.Substring(4, index - 4), CultureInfo.InvariantCulture);
                    text = text.Substring(index + 1);
                }

                if (text.StartsWith("nsu=", StringComparison.Ordinal))
                {
                    int index = text.IndexOf(';');
                    m_namespaceUri = text.Substring(4, index - 4);
                    text = text.Substring(index + 1);
                }

                m_nodeId = NodeId.Parse(text);
            }
        }

        private NodeId m_nodeId;
        private string m_namespaceUri;
        private uint m_serverIndex;
    }
    #endregion

    #region QualifiedName Class
    /// <summary>
    /// A name qualified by a namespace index ("2:Name" in text form).
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class QualifiedName : IEquatable<QualifiedName>
    {
        public QualifiedName() : this(null, 0)
        {
        }

        public QualifiedName(string name) : this(name, 0)
        {
        }

        public QualifiedName(string name, ushort namespaceIndex)
        {
            Name = name;
            NamespaceIndex = namespaceIndex;
        }

        [DataMember(Order = 1)]
        public ushort NamespaceIndex { get; private set; }

        [DataMember(Order = 2)]
        public string Name { get; private set; }

        /// <summary>
        /// True if the name is null or empty.
        /// </summary>
        public static bool IsNull(QualifiedName name)
        {
            return (object)name == null || String.IsNullOrEmpty(name.Name);
        }

        /// <summary>
        /// Parses "n:Name" (or "Name" in namespace 0).
        /// </summary>
        public static QualifiedName Parse(string text)
        {
            if (text == null)
            {
                return new QualifiedName();
            }

            int index = text.IndexOf(':');
            ushort namespaceIndex;

            if (index > 0 && UInt16.TryParse(text.Substring(0, index), NumberStyles.None, CultureInfo.InvariantCulture, out namespaceIndex))
            {
                return new QualifiedName(text.Substring(index + 1), namespaceIndex);
            }

            return new QualifiedName(text);
        }

        public override string ToString()
        {
            return (NamespaceIndex != 0) ? NamespaceIndex.ToString(CultureInfo.InvariantCulture) + ":" + Name : Name;
        }

        public bool Equals(QualifiedName other)
        {
            return (object)other != null && other.NamespaceIndex == NamespaceIndex && other.Name == Name;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as QualifiedName);
        }

        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }
    }
    #endregion

    #region LocalizedText Class
    /// <summary>
    /// A text with its locale.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class LocalizedText : IEquatable<LocalizedText>
    {
        public LocalizedText() : this(null, null)
        {
        }

        public LocalizedText(string text) : this(null, text)
        {
        }

        public LocalizedText(string locale, string text)
        {
            Locale = locale;
            Text = text;
        }

        [DataMember(Order = 1)]
        public string Locale { get; private set; }

        [DataMember(Order = 2)]
        public string Text { get; private set; }

        public static bool IsNullOrEmpty(LocalizedText text)
        {
            return (object)text == null || String.IsNullOrEmpty(text.Text);
        }

        public override string ToString()
        {
            return Text;
        }

        public bool Equals(LocalizedText other)
        {
            return (object)other != null && other.Locale == Locale && other.Text == Text;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as LocalizedText);
        }

        public override int GetHashCode()
        {
            return (Text ?? String.Empty).GetHashCode();
        }

        public static bool operator ==(LocalizedText a, LocalizedText b)
        {
            return (object)a == null ? (object)b == null : a.Equals(b);
        }

        public static bool operator !=(LocalizedText a, LocalizedText b)
        {
            return !(a == b);
        }

        public static implicit operator LocalizedText(string text)
        {
            return new LocalizedText(text);
        }
    }
    #endregion
}
