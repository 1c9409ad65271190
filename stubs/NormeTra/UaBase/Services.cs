// Stand-in for the missing NormeTra UA SDK: the service records (application and endpoint descriptions, user token
// policies, read/write/browse records, request settings) and small helpers (Namespaces, EncodeableFactory,
// StringCollection, ByteString, DecimalDataType, Range), written from the callers in 012-020.
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Serialization;

namespace NormeTra.UaBase
{
    #region Namespaces Class
    /// <summary>
    /// XML namespaces of the SDK's data contracts.
    /// </summary>
    public static class Namespaces
    {
        /// <summary>
        /// The namespace of the UA data types.
        /// </summary>
        public const string OpcUaXsd = "http://opcfoundation.org/UA/2008/02/Types.xsd";

        /// <summary>
        /// The namespace of the SDK's configuration schema (SecuredApplication and its settings sections).
        /// </summary>
        public const string UaSdkSchema = "http://normetra.example/UA/SDK/Configuration.xsd";
    }
    #endregion

    #region EncodeableFactory Class
    /// <summary>
    /// Knows the XML names of the SDK's contract types.
    /// </summary>
    public class EncodeableFactory
    {
        /// <summary>
        /// The factory shared by the application.
        /// </summary>
        public static EncodeableFactory GlobalFactory
        {
            get { return s_globalFactory; }
        }

        /// <summary>
        /// Returns the XML element name of a type from its DataContract, CollectionDataContract, XmlRoot or XmlType
        /// attribute; null if it has none.
        /// </summary>
        public static XmlQualifiedName GetXmlName(Type systemType)
        {
            if (systemType == null)
            {
                return null;
            }

            foreach (object attribute in systemType.GetCustomAttributes(false))
            {
                DataContractAttribute contract = attribute as DataContractAttribute;

                if (contract != null)
                {
                    return new XmlQualifiedName(contract.Name ?? systemType.Name, contract.Namespace ?? DefaultNamespace(systemType));
                }

                CollectionDataContractAttribute collection = attribute as CollectionDataContractAttribute;

                if (collection != null)
                {
                    return new XmlQualifiedName(collection.Name ?? systemType.Name, collection.Namespace ?? DefaultNamespace(systemType));
                }

                XmlRootAttribute root = attribute as XmlRootAttribute;

                if (root != null)
                {
                    return new XmlQualifiedName(root.ElementName ?? systemType.Name, root.Namespace ?? String.Empty);
                }

                XmlTypeAttribute xmlType = attribute as XmlTypeAttribute;

                if (xmlType != null)
                {
                    return new XmlQualifiedName(xmlType.TypeName ?? systemType.Name, xmlType.Namespace ?? String.Empty);
                }
            }

            return null;
        }

        private static string DefaultNamespace(Type systemType)
        {
            return "http://schemas.datacontract.org/2004/07/" + systemType.Namespace;
        }

        private static readonly EncodeableFactory s_globalFactory = new EncodeableFactory();
    }
    #endregion

    #region StringCollection Class
    /// <summary>
    /// A list of strings.
    /// </summary>
    [CollectionDataContract(Name = "ListOfString", Namespace = Namespaces.OpcUaXsd, ItemName = "String")]
    public class StringCollection : List<string>
    {
        public StringCollection()
        {
        }

        public StringCollection(IEnumerable<string> collection) : base(collection)
        {
        }
    }
    #endregion

    #region ByteString Class
    /// <summary>
    /// Helpers for byte strings (byte arrays).
    /// </summary>
    public static class ByteString
    {
        /// <summary>
        /// True if the byte string is null or empty.
        /// </summary>
        public static bool IsNull(byte[] value)
        {
            return value == null || value.Length == 0;
        }
    }
    #endregion

    #region MessageSecurityMode Enumeration
    /// <summary>
    /// The security of the messages on a channel.
    /// </summary>
    public enum MessageSecurityMode
    {
        Invalid = 0,
        None = 1,
        Sign = 2,
        SignAndEncrypt = 3
    }
    #endregion

    #region UserTokenType Enumeration
    /// <summary>
    /// The kinds of user identity token.
    /// </summary>
    public enum UserTokenType
    {
        Anonymous = 0,
        UserName = 1,
        Certificate = 2,
        IssuedToken = 3
    }
    #endregion

    #region ApplicationDescription Class
    /// <summary>
    /// Describes a UA application.
    /// </summary>
    public class ApplicationDescription
    {
        public string ApplicationUri { get; set; }

        public string ProductUri { get; set; }

        public LocalizedText ApplicationName { get; set; }

        public ApplicationType ApplicationType { get; set; }

        public StringCollection DiscoveryUrls { get; set; }

        public override string ToString()
        {
            return (ApplicationName != null) ? ApplicationName.Text : ApplicationUri;
        }
    }
    #endregion

    #region UserTokenPolicy Class
    /// <summary>
    /// A kind of user identity an endpoint accepts.
    /// </summary>
    public class UserTokenPolicy : ICloneable
    {
        public string PolicyId { get; set; }

        public UserTokenType TokenType { get; set; }

        public string IssuedTokenType { get; set; }

        public string IssuerEndpointUrl { get; set; }

        public string SecurityPolicyUri { get; set; }

        /// <summary>
        /// Returns a copy of the policy.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }
    }

    /// <summary>
    /// A list of user token policies.
    /// </summary>
    public class UserTokenPolicyCollection : List<UserTokenPolicy>
    {
    }
    #endregion

    #region EndpointDescription Class
    /// <summary>
    /// Describes an endpoint of a server: its URL, security and the user identities it accepts.
    /// </summary>
    public class EndpointDescription
    {
        public EndpointDescription()
        {
            UserIdentityTokens = new UserTokenPolicyCollection();
        }

        public EndpointDescription(string endpointUrl) : this()
        {
            EndpointUrl = endpointUrl;
        }

        public string EndpointUrl { get; set; }

        public ApplicationDescription Server { get; set; }

        public byte[] ServerCertificate { get; set; }

        public MessageSecurityMode SecurityMode { get; set; }

        public string SecurityPolicyUri { get; set; }

        public UserTokenPolicyCollection UserIdentityTokens { get; set; }

        public string TransportProfileUri { get; set; }

        public byte SecurityLevel { get; set; }

        /// <summary>
        /// Data the application keeps with the endpoint (its endpoint configuration).
        /// </summary>
        public object UserData { get; set; }

        /// <summary>
        /// Formats the URL with the security policy and mode, e.g. "opc.tcp://host:4840 [None, None]".
        /// </summary>
        public override string ToString()
        {
            return EndpointUrl + " [" + SecurityProfiles.GetDisplayName(SecurityPolicyUri) + ", " + SecurityMode + "]";
        }
    }

    /// <summary>
    /// A list of endpoint descriptions.
    /// </summary>
    public class EndpointDescriptionCollection : List<EndpointDescription>
    {
        public EndpointDescriptionCollection()
        {
        }

        public EndpointDescriptionCollection(IEnumerable<EndpointDescription> collection) : base(collection)
        {
        }
    }
    #endregion

    #region Read, Write and Browse Records
    /// <summary>
    /// Which timestamps a read returns.
    /// </summary>
    public enum TimestampsToReturn
    {
        Source = 0,
        Server = 1,
        Both = 2,
        Neither = 3
    }

    /// <summary>
    /// An attribute of a node to read.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class ReadValueId
    {
        public ReadValueId()
        {
            AttributeId = Attributes.Value;
        }

        [DataMember(Order = 1)]
        public NodeId NodeId { get; set; }

        [DataMember(Order = 2)]
        public uint AttributeId { get; set; }

        [DataMember(Order = 3)]
        public string IndexRange { get; set; }

        /// <summary>
        /// Data the caller keeps with the request.
        /// </summary>
        public object UserData { get; set; }
    }

    /// <summary>
    /// A list of read value ids.
    /// </summary>
    [CollectionDataContract(Name = "ListOfReadValueId", Namespace = Namespaces.OpcUaXsd, ItemName = "ReadValueId")]
    public class ReadValueIdCollection : List<ReadValueId>
    {
    }

    /// <summary>
    /// A value to write to an attribute of a node.
    /// </summary>
    public class WriteValue
    {
        public WriteValue()
        {
            AttributeId = Attributes.Value;
            Value = new DataValue();
        }

        public NodeId NodeId { get; set; }

        public uint AttributeId { get; set; }

        public string IndexRange { get; set; }

        public DataValue Value { get; set; }
    }

    /// <summary>
    /// The direction of the references to browse.
    /// </summary>
    public enum BrowseDirection
    {
        Forward = 0,
        Inverse = 1,
        Both = 2
    }

    /// <summary>
    /// Which fields of a reference description a browse returns.
    /// </summary>
    [Flags]
    public enum BrowseResultMask
    {
        None = 0,
        ReferenceTypeId = 1,
        IsForward = 2,
        NodeClass = 4,
        BrowseName = 8,
        DisplayName = 16,
        TypeDefinition = 32,
        All = 63
    }

    /// <summary>
    /// A reference found by browsing.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class ReferenceDescription
    {
        [DataMember(Order = 1)]
        public NodeId ReferenceTypeId { get; set; }

        [DataMember(Order = 2)]
        public bool IsForward { get; set; }

        [DataMember(Order = 3)]
        public ExpandedNodeId NodeId { get; set; }

        [DataMember(Order = 4)]
        public QualifiedName BrowseName { get; set; }

        [DataMember(Order = 5)]
        public LocalizedText DisplayName { get; set; }

        [DataMember(Order = 6)]
        public NodeClass NodeClass { get; set; }

        [DataMember(Order = 7)]
        public ExpandedNodeId TypeDefinition { get; set; }

        public override string ToString()
        {
            if (DisplayName != null && !String.IsNullOrEmpty(DisplayName.Text))
            {
                return DisplayName.Text;
            }

            return (BrowseName != null) ? BrowseName.ToString() : String.Empty;
        }
    }

    /// <summary>
    /// A list of reference descriptions.
    /// </summary>
    [CollectionDataContract(Name = "ListOfReferenceDescription", Namespace = Namespaces.OpcUaXsd, ItemName = "ReferenceDescription")]
    public class ReferenceDescriptionCollection : List<ReferenceDescription>
    {
    }

    /// <summary>
    /// Settings of a single request.
    /// </summary>
    public class RequestSettings
    {
        public RequestSettings()
        {
            OperationTimeout = 60000;
        }

        /// <summary>
        /// How long to wait for the response, in milliseconds.
        /// </summary>
        public int OperationTimeout { get; set; }
    }
    #endregion

    #region DecimalDataType Class
    /// <summary>
    /// A decimal number as a scale and an unscaled value.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class DecimalDataType : ICloneable
    {
        [DataMember(Order = 1)]
        public short Scale { get; set; }

        [DataMember(Order = 2)]
        public byte[] Value { get; set; }

        public object Clone()
        {
            DecimalDataType clone = (DecimalDataType)MemberwiseClone();
            clone.Value = (Value != null) ? (byte[])Value.Clone() : null;
            return clone;
        }
    }
    #endregion

    #region Range Class
    /// <summary>
    /// A range of values.
    /// </summary>
    [DataContract(Namespace = Namespaces.OpcUaXsd)]
    public class Range
    {
        [DataMember(Order = 1)]
        public double Low { get; set; }

        [DataMember(Order = 2)]
        public double High { get; set; }
    }
    #endregion
}
