// Stand-in for the missing NormeTra UA SDK: records and helpers that 004, 014-016 and 020 call (encodeable
// interfaces, history read records, event filter operands, display names of profiles and browse paths).
using System;
using System.Collections.Generic;
using System.Linq;

namespace NormeTra.UaBase
{
    #region Encodeable Interfaces
    /// <summary>
    /// A structured value that writes itself to an encoder and reads itself from a decoder.
    /// </summary>
    public interface IEncodeable
    {
        ExpandedNodeId TypeId { get; }

        ExpandedNodeId BinaryEncodingId { get; }

        ExpandedNodeId XmlEncodingId { get; }

        void Encode(IEncoder encoder);

        void Decode(IDecoder decoder);

        bool IsEqual(IEncodeable encodeable);
    }

    /// <summary>
    /// Writes the fields of structured values.
    /// </summary>
    public interface IEncoder
    {
        void PushNamespace(string namespaceUri);

        void PopNamespace();

        void WriteInt32(string fieldName, int value);

        void WriteUInt16(string fieldName, ushort value);

        void WriteDouble(string fieldName, double value);

        void WriteDateTime(string fieldName, DateTime value);

        void WriteByteString(string fieldName, byte[] value);
    }

    /// <summary>
    /// Reads the fields of structured values.
    /// </summary>
    public interface IDecoder
    {
        void PushNamespace(string namespaceUri);

        void PopNamespace();

        int ReadInt32(string fieldName);

        ushort ReadUInt16(string fieldName);

        double ReadDouble(string fieldName);

        DateTime ReadDateTime(string fieldName);

        byte[] ReadByteString(string fieldName);
    }
    #endregion

    #region History Records
    /// <summary>
    /// A node whose history is read.
    /// </summary>
    public class HistoryReadValueId
    {
        public NodeId NodeId { get; set; }

        public string IndexRange { get; set; }

        /// <summary>
        /// Continues a read that returned a continuation point.
        /// </summary>
        public byte[] ContinuationPoint { get; set; }
    }

    public class HistoryReadValueIdCollection : List<HistoryReadValueId>
    {
    }

    /// <summary>
    /// The raw or modified values of a time range.
    /// </summary>
    public class ReadRawModifiedDetails
    {
        public bool IsReadModified { get; set; }

        public DateTime StartTime { get; set; }

        public DateTime EndTime { get; set; }

        public uint NumValuesPerNode { get; set; }

        public bool ReturnBounds { get; set; }
    }

    /// <summary>
    /// The values read from the history of one node.
    /// </summary>
    public class HistoryDataReadResult
    {
        public HistoryDataReadResult()
        {
            DataValues = new List<DataValue>();
        }

        public StatusCode StatusCode { get; set; }

        /// <summary>
        /// Null or empty when the read is complete.
        /// </summary>
        public byte[] ContinuationPoint { get; set; }

        public List<DataValue> DataValues { get; set; }
    }
    #endregion

    #region Event Filter Records
    /// <summary>
    /// A structure wrapped for transfer.
    /// </summary>
    public class ExtensionObject
    {
        public ExtensionObject(object body)
        {
            Body = body;
        }

        public object Body { get; private set; }

        public override string ToString()
        {
            return (Body != null) ? Body.ToString() : String.Empty;
        }
    }

    public class ExtensionObjectCollection : List<ExtensionObject>
    {
    }

    /// <summary>
    /// The operators of content filters.
    /// </summary>
    public enum FilterOperator
    {
        Equals = 0,
        IsNull = 1,
        GreaterThan = 2,
        LessThan = 3,
        GreaterThanOrEqual = 4,
        LessThanOrEqual = 5,
        Like = 6,
        Not = 7,
        Between = 8,
        InList = 9,
        And = 10,
        Or = 11,
        Cast = 12,
        InView = 13,
        OfType = 14,
        RelatedTo = 15,
        BitwiseAnd = 16,
        BitwiseOr = 17
    }

    /// <summary>
    /// An operand of a content filter element.
    /// </summary>
    public abstract class FilterOperand : ICloneable
    {
        public virtual object Clone()
        {
            return MemberwiseClone();
        }
    }

    /// <summary>
    /// A value given in the filter.
    /// </summary>
    public class LiteralOperand : FilterOperand
    {
        public Variant Value { get; set; }

        public override string ToString()
        {
            return Value.ToString();
        }
    }

    /// <summary>
    /// The result of another element of the filter, by index.
    /// </summary>
    public class ElementOperand : FilterOperand
    {
        public uint Index { get; set; }

        public override string ToString()
        {
            return "Element[" + Index + "]";
        }
    }

    /// <summary>
    /// An attribute of a node reached by a browse path from an event type.
    /// </summary>
    public class SimpleAttributeOperand : FilterOperand
    {
        public SimpleAttributeOperand()
        {
            AttributeId = Attributes.Value;
            BrowsePath = new List<QualifiedName>();
        }

        public NodeId TypeDefinitionId { get; set; }

        public List<QualifiedName> BrowsePath { get; set; }

        public uint AttributeId { get; set; }

        public override object Clone()
        {
            SimpleAttributeOperand clone = (SimpleAttributeOperand)base.Clone();
            clone.BrowsePath = new List<QualifiedName>(BrowsePath);
            return clone;
        }

        public override string ToString()
        {
            return TypeDefinitionId + AbsoluteName.ToString(BrowsePath);
        }
    }

    /// <summary>
    /// An operator with its operands.
    /// </summary>
    public class ContentFilterElement
    {
        public ContentFilterElement()
        {
            FilterOperands = new ExtensionObjectCollection();
        }

        public FilterOperator FilterOperator { get; set; }

        public ExtensionObjectCollection FilterOperands { get; set; }
    }

    /// <summary>
    /// A filter of elements (the first element is the result).
    /// </summary>
    public class ContentFilter
    {
        public ContentFilter()
        {
            Elements = new List<ContentFilterElement>();
        }

        public List<ContentFilterElement> Elements { get; set; }
    }
    #endregion

    #region Display Names
    /// <summary>
    /// Browse paths as text.
    /// </summary>
    public static class AbsoluteName
    {
        /// <summary>
        /// Formats a browse path as "/1:Name/2:Child".
        /// </summary>
        public static string ToString(IList<QualifiedName> browsePath)
        {
            if (browsePath == null)
            {
                return String.Empty;
            }

            return String.Concat(browsePath.Select(name => "/" + name));
        }
    }

    /// <summary>
    /// Names of security policies.
    /// </summary>
    public static class SecurityProfiles
    {
        /// <summary>
        /// The short name of a security policy URI (the part after '#').
        /// </summary>
        public static string GetDisplayName(string profileUri)
        {
            if (String.IsNullOrEmpty(profileUri))
            {
                return String.Empty;
            }

            int index = profileUri.LastIndexOf('#');
            return (index >= 0) ? profileUri.Substring(index + 1) : profileUri;
        }
    }

    /// <summary>
    /// Names of transport profiles.
    /// </summary>
    public static class TransportProfiles
    {
        /// <summary>
        /// The short name of a transport profile URI ("UA-TCP" for opc.tcp, else the last part of the URI).
        /// </summary>
        public static string GetDisplayName(string profileUri)
        {
            if (profileUri == DefaultProtocolFactory.UaTcpTransport)
            {
                return "UA-TCP";
            }

            if (String.IsNullOrEmpty(profileUri))
            {
                return String.Empty;
            }

            return profileUri.Substring(profileUri.LastIndexOf('/') + 1);
        }
    }
    #endregion
}
