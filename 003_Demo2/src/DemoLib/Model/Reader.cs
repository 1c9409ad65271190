using System;
using System.Collections.Generic;
using NormeTra.UaBase;

namespace DemoLib.Model
{
    /// <summary>
    /// An RFID reader device of the server: its object, its name and the nodes below it.
    /// </summary>
    public class Reader
    {
        public Reader(NodeId nodeId, string browseName)
        {
            NodeId = nodeId;
            BrowseName = browseName;
            Name = browseName;
            Children = new Dictionary<string, NodeId>();
            Info = new List<KeyValuePair<string, string>>();
        }

        public NodeId NodeId { get; private set; }

        /// <summary>
        /// The browse name of the device object (names the device in the bus configuration).
        /// </summary>
        public string BrowseName { get; private set; }

        /// <summary>
        /// The device name (DeviceName property), else its browse name.
        /// </summary>
        public string Name { get; internal set; }

        /// <summary>
        /// The active antenna.
        /// </summary>
        public int Antenna { get; internal set; }

        /// <summary>
        /// The device properties (name and value) shown by the reader information.
        /// </summary>
        public List<KeyValuePair<string, string>> Info { get; private set; }

        /// <summary>
        /// The variables and methods of the device by browse name.
        /// </summary>
        internal Dictionary<string, NodeId> Children { get; private set; }

        public override string ToString()
        {
            return Name;
        }
    }
}
