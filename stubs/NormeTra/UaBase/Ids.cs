// Stand-in for the missing NormeTra UA SDK: the standard ids (attribute ids, node classes and the namespace-0
// node ids of the UA base model) that the callers in 012-020 and the server stand-in use.
using System;

namespace NormeTra.UaBase
{
    /// <summary>
    /// The attribute ids.
    /// </summary>
    public static class Attributes
    {
        public const uint NodeId = 1;
        public const uint NodeClass = 2;
        public const uint BrowseName = 3;
        public const uint DisplayName = 4;
        public const uint Description = 5;
        public const uint WriteMask = 6;
        public const uint UserWriteMask = 7;
        public const uint IsAbstract = 8;
        public const uint Symmetric = 9;
        public const uint InverseName = 10;
        public const uint ContainsNoLoops = 11;
        public const uint EventNotifier = 12;
        public const uint Value = 13;
        public const uint DataType = 14;
        public const uint ValueRank = 15;
        public const uint ArrayDimensions = 16;
        public const uint AccessLevel = 17;
        public const uint UserAccessLevel = 18;
        public const uint MinimumSamplingInterval = 19;
        public const uint Historizing = 20;
        public const uint Executable = 21;
        public const uint UserExecutable = 22;

        /// <summary>
        /// The name of an attribute id (its number if unknown).
        /// </summary>
        public static string GetDisplayText(uint attributeId)
        {
            foreach (System.Reflection.FieldInfo field in typeof(Attributes).GetFields())
            {
                if (field.IsLiteral && (uint)field.GetValue(null) == attributeId)
                {
                    return field.Name;
                }
            }

            return attributeId.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The type of an attribute's value.
        /// </summary>
        public static TypeInfo GetTypeInfo(uint attributeId)
        {
            switch (attributeId)
            {
                case NodeId: case DataType: return new TypeInfo(BuiltInType.NodeId, ValueRanks.Scalar);
                case NodeClass: case ValueRank: return new TypeInfo(BuiltInType.Int32, ValueRanks.Scalar);
                case BrowseName: return new TypeInfo(BuiltInType.QualifiedName, ValueRanks.Scalar);
                case DisplayName: case Description: case InverseName: return new TypeInfo(BuiltInType.LocalizedText, ValueRanks.Scalar);
                case WriteMask: case UserWriteMask: return new TypeInfo(BuiltInType.UInt32, ValueRanks.Scalar);
                case ArrayDimensions: return new TypeInfo(BuiltInType.UInt32, ValueRanks.OneDimension);
                case EventNotifier: case AccessLevel: case UserAccessLevel: return new TypeInfo(BuiltInType.Byte, ValueRanks.Scalar);
                case MinimumSamplingInterval: return new TypeInfo(BuiltInType.Double, ValueRanks.Scalar);
                case Value: return new TypeInfo(BuiltInType.Variant, ValueRanks.Any);
                default: return new TypeInfo(BuiltInType.Boolean, ValueRanks.Scalar);
            }
        }
    }

    /// <summary>
    /// The node classes (a bit mask).
    /// </summary>
    [Flags]
    public enum NodeClass
    {
        Unspecified = 0,
        Object = 1,
        Variable = 2,
        Method = 4,
        ObjectType = 8,
        VariableType = 16,
        ReferenceType = 32,
        DataType = 64,
        View = 128
    }

    /// <summary>
    /// Objects of the base model.
    /// </summary>
    public static class ObjectIds
    {
        public static readonly NodeId RootFolder = new NodeId(84);
        public static readonly NodeId ObjectsFolder = new NodeId(85);
        public static readonly NodeId TypesFolder = new NodeId(86);
        public static readonly NodeId ViewsFolder = new NodeId(87);
        public static readonly NodeId Server = new NodeId(2253);
        public static readonly NodeId Server_ServerDiagnostics = new NodeId(2274);
    }

    /// <summary>
    /// Object types of the base model.
    /// </summary>
    public static class ObjectTypeIds
    {
        public static readonly NodeId BaseObjectType = new NodeId(58);
        public static readonly NodeId FolderType = new NodeId(61);
        public static readonly NodeId ServerType = new NodeId(2004);
        public static readonly NodeId BaseEventType = new NodeId(2041);
        public static readonly NodeId RsaMinApplicationCertificateType = new NodeId(12557);
        public static readonly NodeId RsaSha256ApplicationCertificateType = new NodeId(12558);
    }

    /// <summary>
    /// Variable types of the base model.
    /// </summary>
    public static class VariableTypeIds
    {
        public static readonly NodeId BaseVariableType = new NodeId(62);
        public static readonly NodeId BaseDataVariableType = new NodeId(63);
        public static readonly NodeId PropertyType = new NodeId(68);
        public static readonly NodeId DataItemType = new NodeId(2365);
    }

    /// <summary>
    /// Variables of the base model.
    /// </summary>
    public static class VariableIds
    {
        public static readonly NodeId Server_ServerStatus = new NodeId(2256);
        public static readonly NodeId Server_ServerStatus_BuildInfo_ProductName = new NodeId(2261);
        public static readonly NodeId Server_ServerStatus_BuildInfo_ManufacturerName = new NodeId(2263);
        public static readonly NodeId Server_ServerStatus_BuildInfo_SoftwareVersion = new NodeId(2264);
        public static readonly NodeId Server_ServerStatus_BuildInfo_BuildNumber = new NodeId(2265);
        public static readonly NodeId Server_ServerStatus_BuildInfo_BuildDate = new NodeId(2266);
    }

    /// <summary>
    /// Reference types of the base model.
    /// </summary>
    public static class ReferenceTypeIds
    {
        public static readonly NodeId References = new NodeId(31);
        public static readonly NodeId HierarchicalReferences = new NodeId(33);
        public static readonly NodeId Organizes = new NodeId(35);
        public static readonly NodeId HasTypeDefinition = new NodeId(40);
        public static readonly NodeId HasSubtype = new NodeId(45);
        public static readonly NodeId HasProperty = new NodeId(46);
        public static readonly NodeId HasComponent = new NodeId(47);
    }

    /// <summary>
    /// Data types of the base model.
    /// </summary>
    public static class DataTypeIds
    {
        public static readonly NodeId Boolean = new NodeId(1);
        public static readonly NodeId Int32 = new NodeId(6);
        public static readonly NodeId UInt32 = new NodeId(7);
        public static readonly NodeId Double = new NodeId(11);
        public static readonly NodeId String = new NodeId(12);
        public static readonly NodeId DateTime = new NodeId(13);
        public static readonly NodeId Structure = new NodeId(22);
        public static readonly NodeId BaseDataType = new NodeId(24);
    }
}
