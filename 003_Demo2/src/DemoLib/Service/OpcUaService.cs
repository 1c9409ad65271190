/*
 * Acts as a single shared client for the RFID reader objects below DeviceSet on one UA server.
 * ConnectAsync stores the session, and CheckSession makes every later call fail until it has
 * succeeded. GetAllReader fills each Reader's Children map, and all reads, writes and method calls
 * find their nodes through that map, so a reader must be browsed before it is used. Monitored
 * variables and scan events share one subscription, created on the first request. They are kept in
 * m_items under m_lock, keyed by reader and name, and OnDataChanged tells them apart by the type
 * of each item's UserData. Method results are unpacked by output position, with the AutoId
 * operation status taken as the last output.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using AIM.AutoId;
using DemoLib.Model;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace DemoLib.Service
{
    /// <summary>
    /// dataName is the browse name given to AddMonitoredItem, carried through the item's UserData.
    /// </summary>
    public delegate void DataChangeEventHandler(string dataName, DataValue value);

    /// <summary>
    /// The tag carries only the identifier; its sighting is null.
    /// </summary>
    public delegate void NewEventEventHandler(Reader reader, EventInfoArgs infoArgs, RfidTag tag);

    /// <summary>
    /// The UA client of the AutoId RFID reader devices of one server: the devices under Objects/DeviceSet,
    /// their variables (DeviceStatus, LastScanData, ...) and their methods (Scan, ScanStart, ScanStop,
    /// ReadTag, WriteTag). Data changes and scan events arrive off the calling thread.
    /// </summary>
    public sealed class OpcUaService
    {
        private const string DeviceSetName = "DeviceSet";
        private const string BusConfigurationName = "BusConfiguration";
        private const string LastScanDataName = "LastScanData";
        /// <summary>
        /// The severity given to every scan event that OnDataChanged builds.
        /// </summary>
        private const ushort ScanEventSeverity = 500;
        /// <summary>
        /// Used in milliseconds both as the subscription's publishing interval and as each item's
        /// sampling interval.
        /// </summary>
        private const int PublishingInterval = 100;

        /// <summary>
        /// Created eagerly; the private constructor allows no other instance, so every caller
        /// shares one session and one subscription.
        /// </summary>
        private static readonly OpcUaService s_instance = new OpcUaService();
        /// <summary>
        /// Guards m_subscription and m_items together. m_session is read and written outside it.
        /// </summary>
        private readonly object m_lock = new object();
        /// <summary>
        /// Keys are "&lt;reader NodeId&gt;/&lt;browse name&gt;" for variables and "&lt;reader
        /// NodeId&gt;#ScanEvent" for scan events. A LastScanData variable can therefore be
        /// monitored both ways at once without the keys colliding.
        /// </summary>
        private readonly Dictionary<string, MonitoredItem> m_items = new Dictionary<string, MonitoredItem>();
        private Session m_session;
        private Subscription m_subscription;

        private OpcUaService()
        {
        }

        public static OpcUaService Instance
        {
            get { return s_instance; }
        }

        /// <summary>
        /// A monitored variable changed (its browse name and value).
        /// </summary>
        public event DataChangeEventHandler DataChange;

        /// <summary>
        /// A reader whose scan events are monitored has scanned a tag.
        /// </summary>
        public event NewEventEventHandler NewEvent;

        #region Connection
        /// <summary>
        /// Connects to the server at opc.tcp://server:port; false when it cannot be reached.
        /// </summary>
        public Task<bool> ConnectAsync(string server, int port)
        {
            // Runs on the thread pool. Only a StatusException from Connect gives false; any other
            // exception faults the returned task.
            return Task.Run(() =>
            {
                // Drops any previous session and its monitoring before the new attempt, so a
                // failed connect leaves the service disconnected.
                Disconnect();
                Session session = new Session(ApplicationInstance.Default) { UseDnsNameAndPortFromDiscoveryUrl = true };

                try
                {
                    session.Connect("opc.tcp://" + server + ":" + port, SecuritySelection.None);
                }
                catch (StatusException)
                {
                    return false;
                }

                // Stored only after Connect succeeded, so CheckSession keeps failing after a
                // failed attempt.
                m_session = session;
                return true;
            });
        }

        /// <summary>
        /// Closes the session with its subscription.
        /// </summary>
        public void Disconnect()
        {
            // The field is cleared before the session is closed, so calls made meanwhile already
            // see no session.
            Session session = m_session;
            m_session = null;

            lock (m_lock)
            {
                // Only forgets the subscription and items locally, so the next Monitor call
                // creates a fresh subscription on whatever session is current by then.
                m_subscription = null;
                m_items.Clear();
            }

            if (session != null)
            {
                session.Disconnect();
            }
        }

        private Session CheckSession()
        {
            // Read once into a local, so the caller keeps a consistent session even if Disconnect
            // clears the field meanwhile.
            Session session = m_session;

            if (session == null)
            {
                throw new OpcUaServiceException("Not connected to a server.");
            }

            return session;
        }
        #endregion

        #region Readers
        /// <summary>
        /// Browses the reader devices under Objects/DeviceSet with their names, properties, variables and methods.
        /// </summary>
        public ObservableCollection<Reader> GetAllReader()
        {
            Session session = CheckSession();
            ObservableCollection<Reader> readers = new ObservableCollection<Reader>();

            try
            {
                NodeId deviceSet = FindChild(session, NormeTra.UaBase.ObjectIds.ObjectsFolder, DeviceSetName);

                if (deviceSet == null)
                {
                    // A server without DeviceSet gives an empty collection, not an error.
                    return readers;
                }

                // Resolved against the server's namespace table, so it compares equal to the type
                // definitions converted the same way below.
                NodeId readerType = AIM.AutoId.ObjectTypeIds.RfidReaderDeviceType.ToNodeId(session.NamespaceUris);

                foreach (ReferenceDescription reference in Browse(session, deviceSet))
                {
                    // Matches only Object nodes whose type definition equals RfidReaderDeviceType
                    // exactly.
                    if (reference.NodeClass == NodeClass.Object && readerType == reference.TypeDefinition.ToNodeId(session.NamespaceUris))
                    {
                        Reader reader = new Reader(reference.NodeId.ToNodeId(session.NamespaceUris), reference.BrowseName.Name);
                        LoadReader(session, reader);
                        readers.Add(reader);
                    }
                }
            }
            catch (StatusException e)
            {
                // Every StatusException from browsing or reading leaves this method as an
                // OpcUaServiceException with the same message.
                throw new OpcUaServiceException(e.Message, e);
            }

            return readers;
        }

        private static void LoadReader(Session session, Reader reader)
        {
            // Every child goes into Children by browse name (variables, properties and methods
            // alike). If two children share a name, the later one replaces the earlier.
            List<ReferenceDescription> children = Browse(session, reader.NodeId);
            children.ForEach(child => reader.Children[child.BrowseName.Name] = child.NodeId.ToNodeId(session.NamespaceUris));

            // Only HasProperty children are read, all in a single Read request.
            List<ReferenceDescription> properties = children.Where(child => child.ReferenceTypeId == ReferenceTypeIds.HasProperty).ToList();

            if (properties.Count == 0)
            {
                // Skips the Read call when there is nothing to read; Info then stays empty and
                // Name stays the browse name.
                return;
            }

            // The results come back in request order, so values[ii] belongs to properties[ii].
            List<DataValue> values = session.Read(properties.Select(p => new ReadValueId { NodeId = reader.Children[p.BrowseName.Name], AttributeId = Attributes.Value }).ToList());

            for (int ii = 0; ii < properties.Count; ii++)
            {
                string name = properties[ii].BrowseName.Name;
                // A property with a bad status is recorded with a null value, which
                // Convert.ToString turns into an empty string in Info.
                object value = values[ii].StatusCode.IsGood() ? values[ii].Value : null;
                reader.Info.Add(new KeyValuePair<string, string>(name, Convert.ToString(value)));

                // A non-empty DeviceName replaces the browse name as the display name. Antenna is
                // taken only when the value arrives as an Int32.
                if (name == "DeviceName" && !String.IsNullOrEmpty(value as string))
                {
                    reader.Name = (string)value;
                }
                else if (name == "Antenna" && value is int)
                {
                    reader.Antenna = (int)value;
                }
            }
        }

        /// <summary>
        /// The BusConfiguration object of the DeviceSet, or null when the server has none.
        /// </summary>
        public NodeId GetReaderBusConfiguration()
        {
            Session session = CheckSession();

            try
            {
                NodeId deviceSet = FindChild(session, NormeTra.UaBase.ObjectIds.ObjectsFolder, DeviceSetName);
                // Null when either DeviceSet or its BusConfiguration child is missing.
                return deviceSet == null ? null : FindChild(session, deviceSet, BusConfigurationName);
            }
            catch (StatusException e)
            {
                throw new OpcUaServiceException(e.Message, e);
            }
        }

        /// <summary>
        /// Whether the bus configuration holds the reader (a Boolean variable named after the device) as active.
        /// </summary>
        public bool IsBusModeActive(Reader reader, NodeId busConfiguration)
        {
            if (busConfiguration == null)
            {
                // Without a bus configuration the answer is false, and the session is not touched.
                return false;
            }

            Session session = CheckSession();
            // Looks up the reader's BrowseName, not its Name, because Name can be changed by
            // DeviceName.
            NodeId nodeId = FindChild(session, busConfiguration, reader.BrowseName);
            // True only when the variable exists and its value is a boolean true. A missing node,
            // a null or a non-boolean value all give false.
            return nodeId != null && true.Equals(Read(session, nodeId).Value);
        }

        /// <summary>
        /// Sets the active antenna of the reader.
        /// </summary>
        public bool SetAntenna(Reader reader, int antenna)
        {
            // Returns whether the server accepted the write. The Reader object's Antenna property
            // is not updated here.
            return WriteValue(reader, "Antenna", antenna);
        }

        /// <summary>
        /// Sets the device name of the reader.
        /// </summary>
        public bool SetReaderName(Reader reader, string name)
        {
            // As with SetAntenna, the Reader's Name stays unchanged; only the server's DeviceName
            // is written.
            return WriteValue(reader, "DeviceName", name);
        }

        private static List<ReferenceDescription> Browse(Session session, NodeId nodeId)
        {
            byte[] continuationPoint;
            List<ReferenceDescription> references = session.Browse(nodeId, null, null, out continuationPoint);

            // Keeps asking for more while the server returns a continuation point, so a long list
            // of references is collected in full.
            while (continuationPoint != null)
            {
                references.AddRange(session.BrowseNext(null, ref continuationPoint));
            }

            return references;
        }

        private static NodeId FindChild(Session session, NodeId nodeId, string browseName)
        {
            // Takes the first reference with that name and skips references that have no browse
            // name.
            ReferenceDescription child = Browse(session, nodeId).FirstOrDefault(r => r.BrowseName != null && r.BrowseName.Name == browseName);
            return child == null ? null : child.NodeId.ToNodeId(session.NamespaceUris);
        }

        private static NodeId FindNode(Reader reader, string browseName)
        {
            NodeId nodeId;

            // Fails both for a null reader and for a name the reader was not browsed with, for
            // example a method the device does not offer.
            if (reader == null || !reader.Children.TryGetValue(browseName, out nodeId))
            {
                throw new OpcUaServiceException("The reader " + reader + " has no " + browseName + ".");
            }

            return nodeId;
        }
        #endregion

        #region Values
        /// <summary>
        /// The identifier of the last tag the reader scanned (null when none).
        /// </summary>
        public RfidTag GetLastScanResult(Reader reader)
        {
            // An empty array, a missing value or a value that is not a byte array all give null.
            // The sighting is null because LastScanData holds only the identifier.
            byte[] identifier = ReadValue(reader, LastScanDataName) as byte[];
            return identifier == null || identifier.Length == 0 ? null : new RfidTag(identifier, null);
        }

        public int GetLastScanAntenna(Reader reader)
        {
            // Convert.ToInt32 turns a null value into 0.
            return Convert.ToInt32(ReadValue(reader, "LastScanAntenna"));
        }

        public int GetLastScanRssi(Reader reader)
        {
            return Convert.ToInt32(ReadValue(reader, "LastScanRSSI"));
        }

        private object ReadValue(Reader reader, string browseName)
        {
            DataValue value = Read(CheckSession(), FindNode(reader, browseName));

            // Only a bad status throws; an uncertain value is returned as it is.
            if (value.StatusCode.IsBad())
            {
                throw new OpcUaServiceException(browseName + " of " + reader + ": " + value.StatusCode);
            }

            return value.Value;
        }

        private static DataValue Read(Session session, NodeId nodeId)
        {
            try
            {
                return session.Read(new List<ReadValueId> { new ReadValueId { NodeId = nodeId, AttributeId = Attributes.Value } })[0];
            }
            catch (StatusException e)
            {
                throw new OpcUaServiceException(e.Message, e);
            }
        }

        private bool WriteValue(Reader reader, string browseName, object value)
        {
            // The node is looked up before the try, so a missing variable throws from FindNode and
            // never reaches the server.
            WriteValue write = new WriteValue { NodeId = FindNode(reader, browseName), AttributeId = Attributes.Value, Value = new DataValue { WrappedValue = new Variant(value) } };

            try
            {
                return CheckSession().Write(new List<WriteValue> { write })[0].IsGood();
            }
            catch (StatusException e)
            {
                throw new OpcUaServiceException(e.Message, e);
            }
        }
        #endregion

        #region Monitored Items and Scan Events
        /// <summary>
        /// Monitors a variable of the reader; its changes raise DataChange with the browse name.
        /// </summary>
        public void AddMonitoredItem(Reader reader, string browseName)
        {
            // The browse name doubles as the item's UserData, and OnDataChanged passes it on as
            // DataChange's dataName.
            Monitor(reader.NodeId + "/" + browseName, FindNode(reader, browseName), browseName);
        }

        public void RemoveMonitoredItem(Reader reader, string browseName)
        {
            // Does nothing when this variable is not monitored.
            Unmonitor(reader.NodeId + "/" + browseName);
        }

        /// <summary>
        /// Deletes the subscription with all monitored items and scan events.
        /// </summary>
        public void DeleteSubscriptions()
        {
            Subscription subscription;

            lock (m_lock)
            {
                // The subscription is taken and cleared under the lock, but deleted outside it, so
                // Monitor and Unmonitor are not held up by the server call.
                subscription = m_subscription;
                m_subscription = null;
                m_items.Clear();
            }

            try
            {
                if (subscription != null) subscription.Delete();
            }
            catch (StatusException e)
            {
                throw new OpcUaServiceException(e.Message, e);
            }
        }

        public bool HasMonitoredAutoIdScanEvent(Reader reader)
        {
            // Tells only whether a scan event item is registered here; the server is not asked.
            lock (m_lock) return m_items.ContainsKey(ScanEventKey(reader));
        }

        /// <summary>
        /// Raises NewEvent for each tag the reader scans from now on (each new LastScanData).
        /// </summary>
        public void AddMonitoredAutoIdScanEvent(Reader reader)
        {
            // Since records when the events were requested. OnDataChanged compares it with each
            // value's source timestamp so that the initial value is not reported as a scan.
            Monitor(ScanEventKey(reader), FindNode(reader, LastScanDataName), new ScanEventSource { Reader = reader, Since = DateTime.UtcNow });
        }

        public void RemoveAutoIdScanEvent(Reader reader)
        {
            Unmonitor(ScanEventKey(reader));
        }

        private static string ScanEventKey(Reader reader)
        {
            // Throws before any key is built, so no "#ScanEvent" key ever exists without a reader.
            if (reader == null)
            {
                throw new OpcUaServiceException("No reader given.");
            }

            return reader.NodeId + "#ScanEvent";
        }

        /// <summary>
        /// Its type marks an item as a scan event; plain monitored variables carry a string
        /// instead.
        /// </summary>
        private sealed class ScanEventSource
        {
            public Reader Reader;
            public DateTime Since;
        }

        private void Monitor(string key, NodeId nodeId, object userData)
        {
            lock (m_lock)
            {
                // A second request for the same key is ignored, and the first item with its
                // UserData stays in place.
                if (m_items.ContainsKey(key))
                {
                    return;
                }

                try
                {
                    // Created lazily on the first monitored item and then shared by all of them.
                    // It needs a connected session.
                    if (m_subscription == null)
                    {
                        Subscription subscription = new Subscription(CheckSession()) { PublishingInterval = PublishingInterval };
                        subscription.DataChanged += OnDataChanged;
                        subscription.Create();
                        m_subscription = subscription;
                    }

                    DataMonitoredItem item = new DataMonitoredItem(nodeId) { UserData = userData, SamplingInterval = PublishingInterval };
                    StatusCode status = m_subscription.CreateMonitoredItems(new List<MonitoredItem> { item })[0];

                    // The item's own status decides; a refused item is not added to m_items.
                    if (status.IsBad())
                    {
                        throw new OpcUaServiceException("Cannot monitor " + nodeId + ": " + status);
                    }

                    // Registered only after the server accepted it, so a failed request can simply
                    // be repeated.
                    m_items[key] = item;
                }
                catch (StatusException e)
                {
                    throw new OpcUaServiceException(e.Message, e);
                }
            }
        }

        private void Unmonitor(string key)
        {
            lock (m_lock)
            {
                MonitoredItem item;

                if (m_subscription == null || !m_items.TryGetValue(key, out item))
                {
                    return;
                }

                // Removed from the map before the server call, so even a failed delete leaves the
                // key free for a new Monitor.
                m_items.Remove(key);

                try
                {
                    m_subscription.DeleteMonitoredItems(new List<MonitoredItem> { item });
                }
                catch (StatusException e)
                {
                    throw new OpcUaServiceException(e.Message, e);
                }
            }
        }

        /// <summary>
        /// Runs on the subscription's thread, so DataChange and NewEvent handlers are called off
        /// the thread that asked for monitoring.
        /// </summary>
        private void OnDataChanged(Subscription subscription, DataChangedEventArgs e)
        {
            foreach (DataChange change in e.DataChanges)
            {
                ScanEventSource scan = change.MonitoredItem.UserData as ScanEventSource;

                if (scan == null)
                {
                    // For a plain variable, UserData is its browse name.
                    DataChange?.Invoke((string)change.MonitoredItem.UserData, change.Value);
                    continue;
                }

                // the value the reader held before the events were asked for is no new scan.
                byte[] identifier = change.Value.Value as byte[];

                // For example, a value stamped one minute before Since is skipped as the old
                // value, while an empty identifier is not reported at all.
                if (identifier != null && identifier.Length > 0 && change.Value.SourceTimestamp >= scan.Since)
                {
                    RfidTag tag = new RfidTag(identifier, null);
                    // The event's source is the reader's display name, and the message names the
                    // identifier in hexadecimal.
                    EventInfoArgs info = new EventInfoArgs(scan.Reader.Name, change.Value.SourceTimestamp, ScanEventSeverity, "Tag " + tag.IdentiferString + " scanned");
                    NewEvent?.Invoke(scan.Reader, info, tag);
                }
            }
        }
        #endregion

        #region Scans and Tags
        /// <summary>
        /// One scan that ends with the first tags found (dataAvailable) or after one cycle.
        /// </summary>
        public Task<Tuple<OpcUaServiceScanResult, OpcUaStatusCode>> ScanAsync(Reader reader, bool dataAvailable)
        {
            // Passes 0 for duration and cycles, so only dataAvailable or the reader's own cycle
            // limit ends the scan.
            return Task.Run(() => Scan(reader, 0, 0, dataAvailable));
        }

        /// <summary>
        /// One scan that ends after the duration (ms) or the number of cycles, whichever comes first (0: no limit of that kind).
        /// </summary>
        public Task<Tuple<OpcUaServiceScanResult, OpcUaStatusCode>> ScanAsync(Reader reader, int duration, int cycles)
        {
            return Task.Run(() => Scan(reader, duration, cycles, false));
        }

        /// <summary>
        /// The tags with their sightings; the status is that of the call, the reader's own status is in the result.
        /// </summary>
        private Tuple<OpcUaServiceScanResult, OpcUaStatusCode> Scan(Reader reader, int duration, int cycles, bool dataAvailable)
        {
            OpcUaServiceScanResult result = new OpcUaServiceScanResult();
            List<Variant> outputs;

            try
            {
                // The duration goes out as a double and the cycle count as an Int32; these boxed
                // types decide the argument types of the method call.
                outputs = Call(reader, "Scan", (double)duration, cycles, dataAvailable);
            }
            catch (StatusException e)
            {
                // A failed call returns an empty result together with the call's status instead of
                // throwing.
                return Tuple.Create(result, new OpcUaStatusCode(e.StatusCode));
            }

            // The outputs are read by position: identifiers, antennas, strengths and timestamps.
            // The parallel arrays are taken to have equal length.
            byte[][] identifiers = (byte[][])outputs[0].Value;
            int[] antennas = (int[])outputs[1].Value;
            int[] strengths = (int[])outputs[2].Value;
            DateTime[] times = (DateTime[])outputs[3].Value;

            for (int ii = 0; ii < identifiers.Length; ii++)
            {
                result.Tags.Add(new RfidTag(identifiers[ii], new RfidSighting { Antenna = antennas[ii], Strength = strengths[ii], Timestamp = times[ii] }));
            }

            AutoIdOperationStatusEnumeration status = (AutoIdOperationStatusEnumeration)(int)outputs[4].Value;
            // SUCCESS leaves Status empty; any other status is stored under its enumeration name,
            // while the returned code stays Good.
            result.Status = status == AutoIdOperationStatusEnumeration.SUCCESS ? String.Empty : status.ToString();
            return Tuple.Create(result, new OpcUaStatusCode(new StatusCode(StatusCodes.Good)));
        }

        /// <summary>
        /// Starts scanning until ScanStop, or (dataAvailable) until the first tag is found.
        /// </summary>
        public OpcUaStatusCode ScanStart(Reader reader, bool dataAvailable = false)
        {
            // 0.0 and 0 set no limit on duration or cycles, so only ScanStop or dataAvailable ends
            // the scan.
            return Operation(reader, "ScanStart", 0.0, 0, dataAvailable);
        }

        public OpcUaStatusCode ScanStop(Reader reader)
        {
            return Operation(reader, "ScanStop");
        }

        /// <summary>
        /// The reader's operation status, or the status of the call when it failed.
        /// </summary>
        private OpcUaStatusCode Operation(Reader reader, string method, params object[] arguments)
        {
            try
            {
                // The last output of the method is taken as the reader's operation status.
                return new OpcUaStatusCode((AutoIdOperationStatusEnumeration)(int)Call(reader, method, arguments).Last().Value);
            }
            catch (StatusException e)
            {
                return new OpcUaStatusCode(e.StatusCode);
            }
        }

        /// <summary>
        /// Reads length bytes from offset of the tag's memory (tag null: the tag in the field).
        /// </summary>
        public Task<Tuple<byte[], OpcUaStatusCode>> ReadTagAsync(Reader reader, RfidTag tag, int offset, int length)
        {
            return Task.Run(() =>
            {
                // Identifier(tag) sends an empty identifier when tag is null.
                List<Variant> outputs = TagOperation(reader, "ReadTag", Identifier(tag), offset, length);
                // The first output is the data that was read. Any status other than SUCCESS has
                // already thrown in TagOperation, so the code returned here reflects success.
                return Tuple.Create((byte[])outputs[0].Value, new OpcUaStatusCode((AutoIdOperationStatusEnumeration)(int)outputs.Last().Value));
            });
        }

        /// <summary>
        /// Writes the data to the tag's memory from offset (tag null: the tag in the field).
        /// </summary>
        public Task WriteTagAsync(Reader reader, RfidTag tag, int offset, byte[] data)
        {
            // The outputs are discarded; a failed call or a status other than SUCCESS surfaces as
            // a faulted task.
            return Task.Run(() => TagOperation(reader, "WriteTag", Identifier(tag), offset, data));
        }

        private static byte[] Identifier(RfidTag tag)
        {
            return tag == null ? new byte[0] : tag.Identifier;
        }

        /// <summary>
        /// Calls a tag method; a failed call or a status other than SUCCESS (the last output) is thrown.
        /// </summary>
        private List<Variant> TagOperation(Reader reader, string method, params object[] arguments)
        {
            List<Variant> outputs;

            try
            {
                outputs = Call(reader, method, arguments);
            }
            catch (StatusException e)
            {
                throw new OpcUaServiceException(e.Message, e);
            }

            // The status is taken from the last output, whatever the number of outputs before it.
            AutoIdOperationStatusEnumeration status = (AutoIdOperationStatusEnumeration)(int)outputs.Last().Value;

            if (status != AutoIdOperationStatusEnumeration.SUCCESS)
            {
                throw new OpcUaServiceException(status.ToString());
            }

            return outputs;
        }

        private List<Variant> Call(Reader reader, string method, params object[] arguments)
        {
            // Calls the method on the reader object itself, found by browse name, with each
            // argument wrapped in a Variant of its boxed type.
            return CheckSession().Call(reader.NodeId, FindNode(reader, method), arguments.Select(a => new Variant(a)).ToList(), null);
        }
        #endregion
    }
}
