// Stand-in for the UA binary encoding (not rebuilt): the message of the loopback transport. A frame
// on the wire is a 4-byte length followed by service, request id, status and a body written with
// BinaryWriter; the base types (NodeId as its text form, Variant by built-in type number) have their
// own encoding here.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace NormeTra.UaBase
{
    /// <summary>
    /// The services of the loopback channel.
    /// </summary>
    internal enum LoopbackService : byte
    {
        Response, Notification, ReverseHello, GetEndpoints, FindServers, ActivateSession, CloseSession,
        Browse, BrowseNext, Read, Write, CreateSubscription, ModifySubscription, DeleteSubscription,
        CreateMonitoredItems, ModifyMonitoredItems, DeleteMonitoredItems, Call, HistoryReadRaw
    }

    /// <summary>
    /// One request, response or notification with its encoded body.
    /// </summary>
    internal sealed class LoopbackMessage
    {
        private readonly MemoryStream m_body;

        public LoopbackMessage(LoopbackService service, uint requestId)
        {
            Service = service;
            RequestId = requestId;
            m_body = new MemoryStream();
            Writer = new BinaryWriter(m_body, Encoding.UTF8);
        }

        private LoopbackMessage(byte[] frame)
        {
            m_body = new MemoryStream(frame);
            Reader = new BinaryReader(m_body, Encoding.UTF8);
            Service = (LoopbackService)Reader.ReadByte();
            RequestId = Reader.ReadUInt32();
            Status = Reader.ReadUInt32();
        }

        public LoopbackService Service { get; private set; }
        public uint RequestId { get; private set; }
        public uint Status { get; set; }
        public BinaryWriter Writer { get; private set; }
        public BinaryReader Reader { get; private set; }

        /// <summary>
        /// Returns the frame body (without the length prefix).
        /// </summary>
        public byte[] ToFrame()
        {
            Writer.Flush();
            byte[] body = m_body.ToArray();
            // The 9-byte header is the service byte, the request id at offsets 1 to 4 and the
            // status at 5 to 8, in little-endian order where BitConverter runs on a little-endian
            // machine. A UA TCP message chunk carries no such fields: it has its own message
            // header, secure channel and sequence headers, none of which this stub writes.
            byte[] frame = new byte[body.Length + 9];
            frame[0] = (byte)Service;
            BitConverter.GetBytes(RequestId).CopyTo(frame, 1);
            BitConverter.GetBytes(Status).CopyTo(frame, 5);
            body.CopyTo(frame, 9);
            return frame;
        }

        public static LoopbackMessage FromFrame(byte[] frame)
        {
            return new LoopbackMessage(frame);
        }

        #region Encoding
        public void WriteString(string value)
        {
            // In this stub a string is a Boolean presence flag followed by BinaryWriter's
            // 7-bit-length-prefixed UTF-8. UA binary instead writes an Int32 byte length, with -1
            // for null, followed by the UTF-8 bytes.
            Writer.Write(value != null);
            if (value != null) Writer.Write(value);
        }

        public string ReadString()
        {
            return Reader.ReadBoolean() ? Reader.ReadString() : null;
        }

        public void WriteNodeId(NodeId value)
        {
            // In this stub a NodeId travels as its text form, or as a null string for a null id.
            // UA binary uses an encoding byte followed by a compact numeric, string, Guid or
            // opaque form.
            WriteString(NodeId.IsNull(value) ? null : value.ToString());
        }

        public NodeId ReadNodeId()
        {
            string text = ReadString();
            return text == null ? NodeId.Null : NodeId.Parse(text);
        }

        public void WriteStrings(IList<string> values)
        {
            Writer.Write(values == null ? 0 : values.Count);
            if (values != null) foreach (string value in values) WriteString(value);
        }

        public List<string> ReadStrings()
        {
            int count = Reader.ReadInt32();
            List<string> values = new List<string>(count);
            for (int ii = 0; ii < count; ii++) values.Add(ReadString());
            return values;
        }

        public void WriteQualifiedName(QualifiedName value)
        {
            Writer.Write(value == null ? (ushort)0 : value.NamespaceIndex);
            WriteString(value == null ? null : value.Name);
        }

        public QualifiedName ReadQualifiedName()
        {
            ushort ns = Reader.ReadUInt16();
            string name = ReadString();
            return name == null ? null : new QualifiedName(name, ns);
        }

        public void WriteLocalizedText(LocalizedText value)
        {
            // In this stub a LocalizedText is always two flagged strings, and reading gives null
            // when both are null. UA binary starts with a mask byte that says which of locale and
            // text follow.
            WriteString(value == null ? null : value.Locale);
            WriteString(value == null ? null : value.Text);
        }

        public LocalizedText ReadLocalizedText()
        {
            string locale = ReadString();
            string text = ReadString();
            return text == null && locale == null ? null : new LocalizedText(locale, text);
        }

        /// <summary>
        /// Writes a value of a built-in type (or a one-dimensional array of one) with its built-in type number.
        /// </summary>
        public void WriteValue(object value)
        {
            Array array = value as Array;

            if (array != null && !(value is byte[]))
            {
                BuiltInType elementType = GetBuiltInType(array.GetType().GetElementType());
                // The array flag 0x80 on the type byte matches the array bit of the UA Variant
                // encoding mask. This stub never writes array dimensions, so only one-dimensional
                // arrays round-trip.
                Writer.Write((byte)((byte)elementType | 0x80));
                Writer.Write(array.Length);
                foreach (object element in array) WriteScalar(elementType, element);
                return;
            }

            BuiltInType type = value == null ? BuiltInType.Null : GetBuiltInType(value.GetType());
            Writer.Write((byte)type);
            WriteScalar(type, value);
        }

        public object ReadValue()
        {
            byte tag = Reader.ReadByte();

            if ((tag & 0x80) == 0)
            {
                return ReadScalar((BuiltInType)tag);
            }

            BuiltInType elementType = (BuiltInType)(tag & 0x7F);
            Array array = Array.CreateInstance(GetSystemType(elementType), Reader.ReadInt32());
            for (int ii = 0; ii < array.Length; ii++) array.SetValue(ReadScalar(elementType), ii);
            return array;
        }

        public void WriteDataValue(DataValue value)
        {
            WriteValue(value == null ? null : value.WrappedValue.Value);
            // In this stub every DataValue carries the value, status and both timestamps, with no
            // mask or picoseconds. A null DataValue is written as a Null value, BadNoData and two
            // zero timestamps. UA binary starts with a mask byte and omits absent fields.
            Writer.Write(value == null ? StatusCodes.BadNoData : value.StatusCode.Code);
            Writer.Write(value == null ? 0L : value.SourceTimestamp.ToBinary());
            Writer.Write(value == null ? 0L : value.ServerTimestamp.ToBinary());
        }

        public DataValue ReadDataValue()
        {
            DataValue value = new DataValue();
            value.WrappedValue = new Variant(ReadValue());
            value.StatusCode = new StatusCode(Reader.ReadUInt32());
            value.SourceTimestamp = DateTime.FromBinary(Reader.ReadInt64());
            value.ServerTimestamp = DateTime.FromBinary(Reader.ReadInt64());
            return value;
        }

        private static BuiltInType GetBuiltInType(Type type)
        {
            BuiltInType builtInType = TypeUtils.GetBuiltInType(type);

            if (TypeUtils.GetSystemType(builtInType) != type)
            {
                throw new StatusException(StatusCodes.BadEncodingError, "The loopback transport cannot encode values of type " + type + ".");
            }

            return builtInType;
        }

        private static Type GetSystemType(BuiltInType type)
        {
            return TypeUtils.GetSystemType(type) ?? typeof(object);
        }

        private void WriteScalar(BuiltInType type, object value)
        {
            switch (type)
            {
                case BuiltInType.Null: break;
                case BuiltInType.Boolean: Writer.Write((bool)value); break;
                case BuiltInType.SByte: Writer.Write((sbyte)value); break;
                case BuiltInType.Byte: Writer.Write((byte)value); break;
                case BuiltInType.Int16: Writer.Write((short)value); break;
                case BuiltInType.UInt16: Writer.Write((ushort)value); break;
                case BuiltInType.Int32: Writer.Write((int)value); break;
                case BuiltInType.UInt32: Writer.Write((uint)value); break;
                case BuiltInType.Int64: Writer.Write((long)value); break;
                case BuiltInType.UInt64: Writer.Write((ulong)value); break;
                case BuiltInType.Float: Writer.Write((float)value); break;
                case BuiltInType.Double: Writer.Write((double)value); break;
                case BuiltInType.String: WriteString((string)value); break;
                // In this stub a DateTime is written with DateTime.ToBinary, which keeps the
                // DateTimeKind bits. UA binary writes an Int64 count of 100-nanosecond intervals
                // since 1601 UTC.
                case BuiltInType.DateTime: Writer.Write(((DateTime)value).ToBinary()); break;
                case BuiltInType.Guid: Writer.Write(((Guid)value).ToByteArray()); break;
                case BuiltInType.ByteString: Writer.Write(value == null ? -1 : ((byte[])value).Length); if (value != null) Writer.Write((byte[])value); break;
                case BuiltInType.NodeId: WriteNodeId((NodeId)value); break;
                case BuiltInType.StatusCode: Writer.Write(((StatusCode)value).Code); break;
                case BuiltInType.QualifiedName: WriteQualifiedName((QualifiedName)value); break;
                case BuiltInType.LocalizedText: WriteLocalizedText((LocalizedText)value); break;
            }
        }

        private object ReadScalar(BuiltInType type)
        {
            switch (type)
            {
                case BuiltInType.Boolean: return Reader.ReadBoolean();
                case BuiltInType.SByte: return Reader.ReadSByte();
                case BuiltInType.Byte: return Reader.ReadByte();
                case BuiltInType.Int16: return Reader.ReadInt16();
                case BuiltInType.UInt16: return Reader.ReadUInt16();
                case BuiltInType.Int32: return Reader.ReadInt32();
                case BuiltInType.UInt32: return Reader.ReadUInt32();
                case BuiltInType.Int64: return Reader.ReadInt64();
                case BuiltInType.UInt64: return Reader.ReadUInt64();
                case BuiltInType.Float: return Reader.ReadSingle();
                case BuiltInType.Double: return Reader.ReadDouble();
                case BuiltInType.String: return ReadString();
                case BuiltInType.DateTime: return DateTime.FromBinary(Reader.ReadInt64());
                case BuiltInType.Guid: return new Guid(Reader.ReadBytes(16));
                case BuiltInType.ByteString: int length = Reader.ReadInt32(); return length < 0 ? null : Reader.ReadBytes(length);
                case BuiltInType.NodeId: return ReadNodeId();
                case BuiltInType.StatusCode: return new StatusCode(Reader.ReadUInt32());
                case BuiltInType.QualifiedName: return ReadQualifiedName();
                case BuiltInType.LocalizedText: return ReadLocalizedText();
                // A built-in type not listed here, including Null, reads as null and consumes no
                // bytes.
                default: return null;
            }
        }
        #endregion
        #region Service Records
        public void WriteApplication(ApplicationDescription value)
        {
            WriteString(value.ApplicationUri);
            WriteString(value.ProductUri);
            WriteLocalizedText(value.ApplicationName);
            Writer.Write((int)value.ApplicationType);
            WriteStrings(value.DiscoveryUrls);
        }

        public ApplicationDescription ReadApplication()
        {
            ApplicationDescription value = new ApplicationDescription();
            value.ApplicationUri = ReadString();
            value.ProductUri = ReadString();
            value.ApplicationName = ReadLocalizedText();
            value.ApplicationType = (ApplicationType)Reader.ReadInt32();
            value.DiscoveryUrls = new StringCollection();
            value.DiscoveryUrls.AddRange(ReadStrings());
            return value;
        }

        public void WriteEndpoint(EndpointDescription value)
        {
            WriteString(value.EndpointUrl);
            WriteApplication(value.Server ?? new ApplicationDescription());
            Writer.Write((int)value.SecurityMode);
            WriteString(value.SecurityPolicyUri);
            WriteString(value.TransportProfileUri);
            Writer.Write(value.SecurityLevel);
            WriteValue(value.ServerCertificate);
            Writer.Write(value.UserIdentityTokens == null ? 0 : value.UserIdentityTokens.Count);

            foreach (UserTokenPolicy policy in value.UserIdentityTokens ?? new UserTokenPolicyCollection())
            {
                WriteString(policy.PolicyId);
                Writer.Write((int)policy.TokenType);
                WriteString(policy.SecurityPolicyUri);
            }
        }

        public EndpointDescription ReadEndpoint()
        {
            EndpointDescription value = new EndpointDescription(ReadString());
            value.Server = ReadApplication();
            value.SecurityMode = (MessageSecurityMode)Reader.ReadInt32();
            value.SecurityPolicyUri = ReadString();
            value.TransportProfileUri = ReadString();
            value.SecurityLevel = Reader.ReadByte();
            value.ServerCertificate = (byte[])ReadValue();

            for (int count = Reader.ReadInt32(); count > 0; count--)
            {
                value.UserIdentityTokens.Add(new UserTokenPolicy { PolicyId = ReadString(), TokenType = (UserTokenType)Reader.ReadInt32(), SecurityPolicyUri = ReadString() });
            }

            return value;
        }

        public void WriteReference(ReferenceDescription value)
        {
            WriteNodeId(value.ReferenceTypeId);
            Writer.Write(value.IsForward);
            WriteNodeId((NodeId)value.NodeId);
            WriteQualifiedName(value.BrowseName);
            WriteLocalizedText(value.DisplayName);
            Writer.Write((int)value.NodeClass);
            WriteNodeId(value.TypeDefinition == null ? null : (NodeId)value.TypeDefinition);
        }

        public ReferenceDescription ReadReference()
        {
            ReferenceDescription value = new ReferenceDescription();
            value.ReferenceTypeId = ReadNodeId();
            value.IsForward = Reader.ReadBoolean();
            value.NodeId = ReadNodeId();
            value.BrowseName = ReadQualifiedName();
            value.DisplayName = ReadLocalizedText();
            value.NodeClass = (NodeClass)Reader.ReadInt32();
            value.TypeDefinition = ReadNodeId();
            return value;
        }

        public void WriteReadValueId(ReadValueId value)
        {
            WriteNodeId(value.NodeId);
            Writer.Write(value.AttributeId);
            WriteString(value.IndexRange);
        }

        public ReadValueId ReadReadValueId()
        {
            return new ReadValueId { NodeId = ReadNodeId(), AttributeId = Reader.ReadUInt32(), IndexRange = ReadString() };
        }

        public void WriteWriteValue(WriteValue value)
        {
            WriteNodeId(value.NodeId);
            Writer.Write(value.AttributeId);
            WriteString(value.IndexRange);
            WriteDataValue(value.Value);
        }

        public WriteValue ReadWriteValue()
        {
            return new WriteValue { NodeId = ReadNodeId(), AttributeId = Reader.ReadUInt32(), IndexRange = ReadString(), Value = ReadDataValue() };
        }
        #endregion
    }
}
