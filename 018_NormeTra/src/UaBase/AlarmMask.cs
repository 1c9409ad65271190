using System;
using System.Runtime.Serialization;

namespace NormeTra.UaBase
{
    #region AlarmMask Enumeration

    /// <summary>
    /// A mask used to select the conditions to include in an event notification.
    /// </summary>
    [DataContract(Namespace = "http://opcfoundation.org/UA/2008/02/Types.xsd")]
    [Flags]
    public enum AlarmMask : ushort
    {
        /// <summary>
        /// No events.
        /// </summary>
        [EnumMember(Value = "None_0")]
        None = 0x0000,

        /// <summary>
        /// When the condition occurs.
        /// </summary>
        [EnumMember(Value = "Active_1")]
        Active = 0x0001,

        /// <summary>
        /// Each time the condition is acknowledged.
        /// </summary>
        [EnumMember(Value = "Unacknowledged_2")]
        Unacknowledged = 0x0002,

        /// <summary>
        /// Each time the condition is confirmed.
        /// </summary>
        [EnumMember(Value = "Unconfirmed_4")]
        Unconfirmed = 0x0004
    }
    #endregion
}
