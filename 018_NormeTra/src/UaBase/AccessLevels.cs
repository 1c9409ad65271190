using System;
using System.Runtime.Serialization;

namespace NormeTra.UaBase
{
    #region AccessLevelExType Enumeration

    /// <summary>
    /// Describes the current and historical access to the value of a node.
    /// </summary>
    [DataContract(Namespace = "http://opcfoundation.org/UA/2008/02/Types.xsd")]
    [Flags]
    public enum AccessLevelExType : uint
    {
        /// <summary>
        /// The node is not readable or writeable.
        /// </summary>
        [EnumMember(Value = "None_0")]
        None = 0x00000000,

        /// <summary>
        /// The current value is readable.
        /// </summary>
        [EnumMember(Value = "CurrentRead_1")]
        CurrentRead = 0x00000001,

        /// <summary>
        /// The current value is writable.
        /// </summary>
        [EnumMember(Value = "CurrentWrite_2")]
        CurrentWrite = 0x00000002,

        /// <summary>
        /// The history of the value is readable.
        /// </summary>
        [EnumMember(Value = "HistoryRead_4")]
        HistoryRead = 0x00000004,

        /// <summary>
        /// The history of the value is writeable.
        /// </summary>
        [EnumMember(Value = "HistoryWrite_8")]
        HistoryWrite = 0x00000008,

        /// <summary>
        /// The node generates semantic changed events when its value changes.
        /// </summary>
        [EnumMember(Value = "SemanticChange_16")]
        SemanticChange = 0x00000010,

        /// <summary>
        /// The StatusCode for the value is writeable.
        /// </summary>
        [EnumMember(Value = "StatusWrite_32")]
        StatusWrite = 0x00000020,

        /// <summary>
        /// The SourceTimestamp for the value is writeable.
        /// </summary>
        [EnumMember(Value = "TimestampWrite_64")]
        TimestampWrite = 0x00000040,

        /// <summary>
        /// Non atomic read operations are supported.
        /// </summary>
        [EnumMember(Value = "NonatomicRead_256")]
        NonatomicRead = 0x00000100,

        /// <summary>
        /// Non atomic write operations are supported.
        /// </summary>
        [EnumMember(Value = "NonatomicWrite_512")]
        NonatomicWrite = 0x00000200,

        /// <summary>
        /// Array can only be written as a whole. 
        /// </summary>
        [EnumMember(Value = "WriteFullArrayOnly_1024")]
        WriteFullArrayOnly = 0x00000400,

        /// <summary>
        /// Sub-TypeDefinitions shall not be written to the server (DataType memberName.subelement) or used as method input parameter (use scalar value instead).
        /// </summary>
        [EnumMember(Value = "NoSubDataTypes_2048")]
        NoSubDataTypes = 0x00000800,

        /// <summary>
        /// The Value attribute is NonVolatile.
        /// </summary>
        [EnumMember(Value = "NonVolatile_4096")]
        NonVolatile = 0x00001000,

        /// <summary>
        /// The Value attribute is Constant.
        /// </summary>
        [EnumMember(Value = "Constant_8192")]
        Constant = 0x00002000,
    }
    #endregion

    #region AccessLevelType Enumeration

    /// <summary>
    /// Describes the access levels for the value of a variable.
    /// </summary>
    [DataContract(Namespace = "http://opcfoundation.org/UA/2008/02/Types.xsd")]
    [Flags]
    public enum AccessLevelType : byte
    {
        /// <summary>
        /// The node is not readable or writeable.
        /// </summary>
        [EnumMember(Value = "None_0")]
        None = 0x00,

        /// <summary>
        /// The current value is readable.
        /// </summary>
        [EnumMember(Value = "CurrentRead_1")]
        CurrentRead = 0x01,

        /// <summary>
        /// The current value is writable.
        /// </summary>
        [EnumMember(Value = "CurrentWrite_2")]
        CurrentWrite = 0x02,

        /// <summary>
        /// The history of the value is readable.
        /// </summary>
        [EnumMember(Value = "HistoryRead_4")]
        HistoryRead = 0x04,

        /// <summary>
        /// The history of the value is writeable.
        /// </summary>
        [EnumMember(Value = "HistoryWrite_8")]
        HistoryWrite = 0x08,

        /// <summary>
        /// The node generates semantic changed events when its value changes.
        /// </summary>
        [EnumMember(Value = "SemanticChange_16")]
        SemanticChange = 0x10,

        /// <summary>
        /// The StatusCode for the value is writeable.
        /// </summary>
        [EnumMember(Value = "StatusWrite_32")]
        StatusWrite = 0x20,

        /// <summary>
        /// The SourceTimestamp for the value is writeable.
        /// </summary>
        [EnumMember(Value = "TimestampWrite_64")]
        TimestampWrite = 0x40
    }
    #endregion

    #region AccessLevels Derived Class
    /// <summary>
    /// Access level constants.
    /// </summary>
    public static class AccessLevels
    {
        /// <summary>
        /// The node is not readable or writeable.
        /// </summary>
        public const byte None = 0;

        /// <summary>
        /// The current value is readable.
        /// </summary>
        public const byte CurrentRead = 1;

        /// <summary>
        /// The current value is writable.
        /// </summary>
        public const byte CurrentWrite = 2;

        /// <summary>
        /// The current value is readable or writable.
        /// </summary>
        public const byte CurrentReadOrWrite = 3;

        /// <summary>
        /// The history of the value is readable.
        /// </summary>
        public const byte HistoryRead = 4;

        /// <summary>
        /// The history of the value is writeable.
        /// </summary>
        public const byte HistoryWrite = 8;

        /// <summary>
        /// The history of the value is readable or writeable.
        /// </summary>
        public const byte HistoryReadOrWrite = 12;

        /// <summary>
        /// The node generates semantic changed events when its value changes.
        /// </summary>
        public const byte SemanticChange = 16;

        /// <summary>
        /// The StatusCode for the value is writeable.
        /// </summary>
        public const byte StatusWrite = 32;

        /// <summary>
        /// The SourceTimestamp for the value is writeable.
        /// </summary>
        public const byte TimestampWrite = 64;
    }
    #endregion

    #region AccessRestrictionType Enumeration

    /// <summary>
    /// A set of flags that describe restrictions on the node.
    /// </summary>
    [DataContract(Namespace = "http://opcfoundation.org/UA/2008/02/Types.xsd")]
    [Flags]
    public enum AccessRestrictionType : ushort
    {
        /// <summary>
        /// There are no access restrictions.
        /// </summary>
        [EnumMember(Value = "None_0")]
        None = 0x0000,

        /// <summary>
        /// Access to the node requires a digital signature.
        /// </summary>
        [EnumMember(Value = "SigningRequired_1")]
        SigningRequired = 0x0001,

        /// <summary>
        /// Access to the node requires encryption.
        /// </summary>
        [EnumMember(Value = "EncryptionRequired_2")]
        EncryptionRequired = 0x0002,
        /// <summary>
        /// Access to the node requires a SessionId.
        /// </summary>
        [EnumMember(Value = "SessionRequired_4")]
        SessionRequired = 0x0004,

        /// <summary>
        /// The restrictions also apply to the Browse service.
        /// </summary>
        [EnumMember(Value = "ApplyRestrictionsToBrowse_8")]
        ApplyRestrictionsToBrowse = 0x0008
    }
    #endregion

    #region AggregateBits Enumeration

    /// <summary>
    /// Bits used as flags in HistoryData Properties type, to indicate details of calculated values.
    /// </summary>
    [Flags]
    public enum AggregateBits
    {
        /// <summary>
        /// Raw data value.
        /// </summary>
        Raw = 0x00,

        /// <summary>
        /// Data value is calculated.
        /// </summary>
        Calculated = 0x01,

        /// <summary>
        /// Data value is interpolated.
        /// </summary>
        Interpolated = 0x02,

        /// <summary>
        /// Mask for Server specific data source bits.
        /// </summary>
        DataSourceMask = 0x03,

        /// <summary>
        /// Calculated over incomplete data period due to start or end of period.
        /// </summary>
        Partial = 0x04,

        /// <summary>
        /// ExtraData property is set.
        /// </summary>
        ExtraData = 0x08,

        /// <summary>
        /// Multiple Values were found in the aggregation interval and one Value was returned.
        /// </summary>
        MultipleValues = 0x10
    }
    #endregion
}
