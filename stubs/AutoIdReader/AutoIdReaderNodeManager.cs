// Stand-in for an AutoId RFID reader device's UA server (no device here): serves the simulated readers
// of SimulatedReader.cs through the nodes of AutoIdReader.NodeSet2.xml, on the NormeTra server
// framework stand-in (stubs/NormeTra/UaServer).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using AIM.AutoId;
using NormeTra.Configuration;
using NormeTra.UaBase;
using NormeTra.UaServer;

namespace AutoIdReader
{
    /// <summary>
    /// The nodes of a reader device object: the offsets of their ids from the object's id.
    /// </summary>
    internal enum ReaderNodes
    {
        DeviceName = 1, Manufacturer = 2, Model = 3, SerialNumber = 4, Antenna = 5,
        DeviceStatus = 6, LastScanData = 7, LastScanAntenna = 8, LastScanRSSI = 9,
        Scan = 11, ScanStart = 12, ScanStop = 13, ReadTag = 14, WriteTag = 15
    }

    /// <summary>
    /// The server: creates the reader node manager once the standard nodes exist.
    /// </summary>
    public class AutoIdReaderServer : ServerManager
    {
        protected override void OnRootNodeManagerStarted(RootNodeManager nodeManager)
        {
            new AutoIdReaderNodeManager(this).Startup();
        }
    }

    /// <summary>
    /// The node manager of the reader devices: values from and methods on the simulated readers.
    /// </summary>
    public class AutoIdReaderNodeManager : BaseNodeManager
    {
        private readonly Dictionary<NodeId, SimulatedReader> m_readers = new Dictionary<NodeId, SimulatedReader>();
        private ushort m_namespaceIndex;

        public AutoIdReaderNodeManager(ServerManager server) : base(server)
        {
        }

        public override void Startup()
        {
            base.Startup();
            ImportUaNodeset(Assembly.GetExecutingAssembly(), "AutoIdReader.NodeSet2.xml");
            m_namespaceIndex = AddNamespaceUri(AIM.AutoId.Namespaces.AutoId);

            AddReader(6100, new SimulatedReader("RfidReader1", 1, 3));
            AddReader(6200, new SimulatedReader("RfidReader2", 2, 2));
        }

        private void AddReader(uint id, SimulatedReader reader)
        {
            m_readers[new NodeId(id, m_namespaceIndex)] = reader;

            foreach (ReaderNodes node in Enum.GetValues(typeof(ReaderNodes)).Cast<ReaderNodes>().Where(n => n < ReaderNodes.Scan))
            {
                bool writable = node == ReaderNodes.DeviceName || node == ReaderNodes.Antenna;
                SetVariableConfiguration(new NodeId(id + (uint)node, m_namespaceIndex), writable ? (byte)(AccessLevels.CurrentRead | AccessLevels.CurrentWrite) : AccessLevels.CurrentRead, Tuple.Create(reader, node));
            }
        }

        protected override void Read(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<ReadValueId> settings)
        {
            ReadCompleteEventHandler callback = (ReadCompleteEventHandler)transaction.Callback;

            foreach (NodeAttributeOperationHandle handle in operationHandles)
            {
                var variable = (Tuple<SimulatedReader, ReaderNodes>)handle.NodeHandle.UserData;
                callback(handle, transaction.CallbackData, ReadValue(variable.Item1, variable.Item2), false);
            }
        }

        private static DataValue ReadValue(SimulatedReader reader, ReaderNodes node)
        {
            switch (node)
            {
                case ReaderNodes.DeviceName: return new DataValue(new Variant(reader.DeviceName), DateTime.UtcNow);
                // Manufacturer and Model are fixed strings in this stub, the same for every
                // reader, where a real reader device reports its own.
                case ReaderNodes.Manufacturer: return new DataValue(new Variant("AutoIdReader stand-in"), DateTime.UtcNow);
                case ReaderNodes.Model: return new DataValue(new Variant("Simulated RFID reader"), DateTime.UtcNow);
                case ReaderNodes.SerialNumber: return new DataValue(new Variant(reader.SerialNumber), DateTime.UtcNow);
                case ReaderNodes.Antenna: return new DataValue(new Variant(reader.Antenna), DateTime.UtcNow);
                case ReaderNodes.DeviceStatus: return new DataValue(new Variant((int)reader.Status), reader.StatusTime);
                case ReaderNodes.LastScanData: return new DataValue(new Variant(reader.LastScanData ?? new byte[0]), reader.LastScanTime);
                case ReaderNodes.LastScanAntenna: return new DataValue(new Variant(reader.LastScanAntenna), reader.LastScanTime);
                default: return new DataValue(new Variant(reader.LastScanRssi), reader.LastScanTime);
            }
        }

        protected override void Write(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<WriteValue> settings)
        {
            WriteCompleteEventHandler callback = (WriteCompleteEventHandler)transaction.Callback;

            for (int ii = 0; ii < operationHandles.Count; ii++)
            {
                var variable = (Tuple<SimulatedReader, ReaderNodes>)operationHandles[ii].NodeHandle.UserData;
                callback(operationHandles[ii], transaction.CallbackData, WriteValue(variable.Item1, variable.Item2, settings[ii].Value.Value), false);
            }
        }

        private static StatusCode WriteValue(SimulatedReader reader, ReaderNodes node, object value)
        {
            if (node == ReaderNodes.DeviceName)
            {
                if (!(value is string)) return StatusCodes.BadTypeMismatch;
                reader.DeviceName = (string)value;
            }
            else
            {
                if (!(value is int)) return StatusCodes.BadTypeMismatch;
                if ((int)value < 1 || (int)value > SimulatedReader.AntennaCount) return StatusCodes.BadOutOfRange;
                reader.Antenna = (int)value;
            }

            return StatusCodes.Good;
        }

        /// <summary>
        /// Scan/ScanStart (Double duration ms, Int32 cycles, Boolean dataAvailable), ScanStop (),
        /// ReadTag (ByteString identifier, Int32 offset, Int32 length), WriteTag (ByteString identifier, Int32 offset,
        /// ByteString data); the last output argument is the operation status (Int32).
        /// </summary>
        protected override StatusCode Call(RequestContext context, NodeId objectId, NodeId methodId, IList<Variant> inputArguments, IList<Variant> outputArguments)
        {
            SimulatedReader reader;

            if (!m_readers.TryGetValue(objectId, out reader) || !(methodId.Identifier is uint) || !(objectId.Identifier is uint))
            {
                return StatusCodes.BadMethodInvalid;
            }

            try
            {
                AutoIdOperationStatusEnumeration status;

                switch ((ReaderNodes)((uint)methodId.Identifier - (uint)objectId.Identifier))
                {
                    case ReaderNodes.Scan:
                        List<SimulatedTag> seen = new List<SimulatedTag>();
                        status = reader.Scan(Argument<double>(inputArguments, 0), Argument<int>(inputArguments, 1), Argument<bool>(inputArguments, 2), seen);
                        outputArguments.Add(new Variant(seen.Select(t => t.Identifier).ToArray()));
                        outputArguments.Add(new Variant(seen.Select(t => t.Antenna).ToArray()));
                        outputArguments.Add(new Variant(seen.Select(t => t.Rssi).ToArray()));
                        outputArguments.Add(new Variant(seen.Select(t => reader.LastScanTime).ToArray()));
                        break;

                    case ReaderNodes.ScanStart:
                        status = reader.ScanStart(Argument<double>(inputArguments, 0), Argument<int>(inputArguments, 1), Argument<bool>(inputArguments, 2));
                        break;

                    case ReaderNodes.ScanStop:
                        status = reader.ScanStop();
                        break;

                    case ReaderNodes.ReadTag:
                        byte[] data;
                        status = reader.ReadTag(Argument<byte[]>(inputArguments, 0), Argument<int>(inputArguments, 1), Argument<int>(inputArguments, 2), out data);
                        outputArguments.Add(new Variant(data));
                        break;

                    case ReaderNodes.WriteTag:
                        status = reader.WriteTag(Argument<byte[]>(inputArguments, 0), Argument<int>(inputArguments, 1), Argument<byte[]>(inputArguments, 2));
                        break;

                    default:
                        return StatusCodes.BadMethodInvalid;
                }

                outputArguments.Add(new Variant((int)status));
                return StatusCodes.Good;
            }
            catch (StatusException e)
            {
                return e.StatusCode;
            }
        }

        private static T Argument<T>(IList<Variant> inputArguments, int index)
        {
            if (index >= inputArguments.Count || !(inputArguments[index].Value is T))
            {
                throw new StatusException(StatusCodes.BadInvalidArgument, "Input argument " + index + " must be " + typeof(T).Name + ".");
            }

            return (T)inputArguments[index].Value;
        }
    }
}
