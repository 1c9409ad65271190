using NormeTra.UaBase;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace YourCompany.GettingStarted
{
    #region UnderlyingSystem Class
    /// <summary>
    /// The system behind the Lesson3a node manager: blocks at addresses, each with properties at
    /// offsets, as described by their BlockConfiguration.
    /// </summary>
    class UnderlyingSystem
    {
        #region Public Methods
        /// <summary>
        /// Creates the blocks of the system with their initial values.
        /// </summary>
        public void Initialize()
        {
            lock (m_lock)
            {
                m_blocks.Clear();
                m_values.Clear();

                // the controller whose value the DI_test variable ns=2;i=6010 shows.
                AddBlock(new BlockConfiguration()
                {
                    Address = ControllerAddress,
                    Name = "Controller1",
                    Type = 1,
                    Properties = new List<BlockProperty>()
                    {
                        new BlockProperty() { Offset = ValueOffset, Name = "Value", DataType = DataTypeIds.Double, Writeable = true, Range = new Range() { Low = 0, High = 10000 } },
                        new BlockProperty() { Offset = 1, Name = "State", DataType = DataTypeIds.Int32, Writeable = false }
                    }
                });
            }
        }

        /// <summary>
        /// Writes the value of a block property. Returns false if the address or offset is unknown,
        /// the property is not writeable, or the value does not convert to its type or lies outside
        /// its range.
        /// </summary>
        public bool Write(int address, int offset, object value)
        {
            lock (m_lock)
            {
                BlockConfiguration block;

                if (!m_blocks.TryGetValue(address, out block))
                {
                    return false;
                }

                BlockProperty property = block.Properties.Find(p => p.Offset == offset);

                if (property == null || !property.Writeable)
                {
                    return false;
                }

                object converted;

                try
                {
                    converted = property.DataType == DataTypeIds.Double
                        ? (object)Convert.ToDouble(value, CultureInfo.InvariantCulture)
                        : Convert.ToInt32(value, CultureInfo.InvariantCulture);
                }
                catch (Exception)
                {
                    return false;
                }

                if (property.Range != null)
                {
                    double number = Convert.ToDouble(converted, CultureInfo.InvariantCulture);

                    if (number < property.Range.Low || number > property.Range.High)
                    {
                        return false;
                    }
                }

                m_values[address][offset] = converted;
                return true;
            }
        }
        #endregion

        #region Private Methods
        private void AddBlock(BlockConfiguration block)
        {
            m_blocks[block.Address] = block;
            m_values[block.Address] = new Dictionary<int, object>();

            foreach (BlockProperty property in block.Properties)
            {
                m_values[block.Address][property.Offset] = property.DataType == DataTypeIds.Double ? (object)0.0 : 0;
            }
        }
        #endregion

        #region Constants
        /// <summary>
        /// The address of the controller block.
        /// </summary>
        public const int ControllerAddress = 1;

        /// <summary>
        /// The offset of the controller's value.
        /// </summary>
        public const int ValueOffset = 0;
        #endregion

        #region Private Fields
        private readonly object m_lock = new object();
        private readonly Dictionary<int, BlockConfiguration> m_blocks = new Dictionary<int, BlockConfiguration>();
        private readonly Dictionary<int, Dictionary<int, object>> m_values = new Dictionary<int, Dictionary<int, object>>();
        #endregion
    }
    #endregion
}
