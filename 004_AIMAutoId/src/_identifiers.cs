namespace AIM.AutoId {

    /// <summary>
    /// The namespace of the AutoId model.
    /// </summary>
    public static class Namespaces {
        public const string AutoId = "http://opcfoundation.org/UA/AutoID/";
    }

    /// <summary>
    /// The ids of the AutoId data types.
    /// </summary>
    public static class DataTypeIds {
        public static readonly NormeTra.UaBase.ExpandedNodeId RfidSighting = new NormeTra.UaBase.ExpandedNodeId(3001u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId Rotation = new NormeTra.UaBase.ExpandedNodeId(3002u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId ScanDataEpc = new NormeTra.UaBase.ExpandedNodeId(3003u, Namespaces.AutoId);
    }

    /// <summary>
    /// The ids of the AutoId objects: the encodings of the data types.
    /// </summary>
    public static class ObjectIds {
        public static readonly NormeTra.UaBase.ExpandedNodeId RfidSighting_Encoding_DefaultBinary = new NormeTra.UaBase.ExpandedNodeId(5001u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId Rotation_Encoding_DefaultBinary = new NormeTra.UaBase.ExpandedNodeId(5002u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId ScanDataEpc_Encoding_DefaultBinary = new NormeTra.UaBase.ExpandedNodeId(5003u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId RfidSighting_Encoding_DefaultXml = new NormeTra.UaBase.ExpandedNodeId(5011u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId Rotation_Encoding_DefaultXml = new NormeTra.UaBase.ExpandedNodeId(5012u, Namespaces.AutoId);
        public static readonly NormeTra.UaBase.ExpandedNodeId ScanDataEpc_Encoding_DefaultXml = new NormeTra.UaBase.ExpandedNodeId(5013u, Namespaces.AutoId);
    }

    /// <summary>
    /// The ids of the AutoId object types.
    /// </summary>
    public static class ObjectTypeIds {
        public static readonly NormeTra.UaBase.ExpandedNodeId RfidReaderDeviceType = new NormeTra.UaBase.ExpandedNodeId(1001u, Namespaces.AutoId);
    }

    /// <summary>
    /// The states a reader device reports in its DeviceStatus variable (an Int32).
    /// </summary>
    public enum DeviceStatusEnumeration {
        Idle = 0,
        Error = 1,
        Scanning = 2,
        Busy = 3
    }

    /// <summary>
    /// The result a reader method reports in its Status output argument (an Int32).
    /// </summary>
    public enum AutoIdOperationStatusEnumeration {
        SUCCESS = 0,
        MISC_ERROR_TOTAL = 1,
        OUT_OF_RANGE_ERROR = 2,
        NO_IDENTIFIER = 3,
        DEVICE_NOT_READY = 4
    }
}
