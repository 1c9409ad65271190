using NormeTra.UaBase;
using System;
using System.Collections.Generic;

namespace YourCompany.GettingStarted
{
    #region BlockProperty Class
    /// <summary>
    /// Stores the configuration for a block.
    /// </summary>
    public class BlockProperty
    {
        public int Offset;
        public string Name;
        public NodeId DataType;
        public bool Writeable;
        public Range Range;
    }
    #endregion

    #region BlockConfiguration Class
    /// <summary>
    /// Stores the configuration for a block.
    /// </summary>
    public class BlockConfiguration
    {
        public int Address;
        public string Name;
        public int Type;
        /// <summary>
        /// Holds one entry per property the block exposes, each with its own offset, type and write
        /// flag.
        /// </summary>
        public List<BlockProperty> Properties;
    }
    #endregion
}
