using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Text.RegularExpressions;
using OpcUaSimApi.OpcUaContract;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace OpcUaSimApi.OpcUa
{
    /// <summary>
    /// Main OPC UA client application which connects to a specified OPC UA server using an <see cref="ApplicationInstance"/>.
    /// </summary>
    public class OpcUaConnection : IOpcUaConnection, IDisposable
    {
        /// <summary>
        /// The OPC UA client instance.
        /// </summary>
        private readonly ApplicationInstance applicationInstance = new ApplicationInstance();
        private ConnectionSettings connectionSettings;
        private bool isDisposed;

        /// <summary>
        /// OPC UA client session controlling the connection to an OPC UA server.
        /// </summary>
        private Session Session { get; set; }

        private CacheManager Cache { get; set; }

        /// <summary>
        /// Logger used to log debug information.
        /// </summary>
        private ISimpleLogger Logger { get; set; }
        
        /// <summary>
        /// Is the server detected to be a Sartorius MFCS element? If so, additional OPC functionality may be available.
        /// </summary>
        public bool MFCSServerWithHistoryAndBatchName { get; internal set; } = false;

        /// <summary>
        /// Tries to open a connection and logs debug messages using the given logger.
        /// </summary>
        /// <param name="connectionSettings">Settings used to establish a connection to the OPC UA server.</param>
        /// <param name="logger">Logger used for debug messages.</param>
        /// <exception cref="ArgumentNullException">The given <see cref="ConnectionSettings"/> is null.</exception>
        public OpenConnectionResult Open(ConnectionSettings connectionSettings, ISimpleLogger logger)
        {
            if (connectionSettings == null)
            {
                throw new ArgumentNullException(nameof(connectionSettings));
            }

            this.Logger = logger;

            // Look after and if necessary, add local NormeTra licenses
            try
            {
                ApplicationLicenseManager.AddProcessLicenses(Assembly.GetCallingAssembly(), "License.lic");
                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(Open), "NormeTra license successfully loaded");
            }
            catch (ApplicationLicenseException ex)
            {
                // If no license can be found, NormeTra Demo mode will activate, which only generates license errors after an hour of use.
                Logger?.LogErrorMessage(nameof(OpcUaConnection) + "." + nameof(Open), $"NormeTra license not found. The application will stop working after 1 hour.\n\n{ex}");
            }

            // Set up security and all certificates needed for communication with server
            Certification.Initiate(applicationInstance, Logger);
            applicationInstance.UntrustedCertificate += OnUntrustedCertificate;

            InitializeSession(connectionSettings);

            // Select endpoint with most advanced security mode (highest encryption), otherwise a client may automatically select
            // the same endpoint for a higher security level, which then results in no more security issues while trying to connect.
            var requestSettings = new RequestSettings { OperationTimeout = connectionSettings.Timeout };

            try
            {
                var endpointToUse = GetMostSecureEndpoint();

                // Connect using the most secure endpoint that is available and that is supported by this client.
                Session.Connect(endpointToUse, requestSettings);
            }
            catch (StatusException ex)
            {
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(Open), $"Could not connect: {ex.StatusCode}. " +
                    $"Tip: unless this has already been done, an administrator might have to approve the SimApi's certificate on the OPC UA server.\n\nTrying fall back to simple connect with SecuritySelection.None...");
                Session.Connect(connectionSettings.EndpointUrl?.ToString(), SecuritySelection.None, requestSettings);
            }
            catch (InvalidOperationException)
            {
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(Open), $"Discovery failed. Found no matching endpoint.\n\nTrying fall back to simple connect with SecuritySelection.None...");
                Session.Connect(connectionSettings.EndpointUrl?.ToString(), SecuritySelection.None, requestSettings);
            }

            var connectionState = Session.ConnectionStatus;

            Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(Open), $"Connection attempted to: {Session.EndpointDescription}");

            if (connectionState != ServerConnectionStatus.Connected)
            {
                return OpenConnectionResult.ConnectionFailed;
            }

            LogServerInformation();

            if (ApplicationLicenseManager.GetAvailableLicense() == null)
            {
                return OpenConnectionResult.NotEnoughFreeLicenses;
            }

            return OpenConnectionResult.Ok;
        }

        private EndpointDescription GetMostSecureEndpoint()
        {
            using (Discovery discovery = new Discovery(applicationInstance))
            {
                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(GetMostSecureEndpoint), $"Querying server using Discovery for known servers and endpoints...");

                var servers = discovery.FindServers(connectionSettings.EndpointUrl?.ToString());

                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(GetMostSecureEndpoint), "Discovery.FindServers: servers:\n" + String.Join("\n", servers.Select(s => s.ApplicationUri)));

                var endpointsOnRemoteHost = discovery.GetEndpoints(connectionSettings.EndpointUrl?.ToString());

                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(GetMostSecureEndpoint), "Discovery.GetEndpoints: endpoints and security modes:\n" + String.Join("\n", endpointsOnRemoteHost));

                var connectionsettingsEndpoint = new EndpointDescription(connectionSettings.EndpointUrl?.ToString());
                var endpoint = endpointsOnRemoteHost
                    // Filter endpoints to include only those that match the iface that the session is currently connected to (e.g. "opc.tcp://localhost:48031") but available on the remote host (stated in the discovery endpoint we connected to, e.g. "opc.tcp://10.0.0.10:4840"). 
                    // Security modes are supposedly server wide, so the specific endpoint does not matter.
                    .Where(e => EndpointsAreEquivalent(e, connectionsettingsEndpoint)
                            // SecurityMode "None" is not supported for Communication with MFCS
                            && e.SecurityMode != MessageSecurityMode.None
                            // SecurityPolicyUri "Aes256Sha256RsaPss" is not supported to MFCS OPC UA
                            && e.SecurityPolicyUri != "http://opcfoundation.org/UA/SecurityPolicy#Aes256_Sha256_RsaPss"
                            // TransportProfileUri "xml" is not supported for MFCS OPC UA
                            && e.TransportProfileUri == "http://opcfoundation.org/UA-Profile/Transport/uatcp-uasc-uabinary")
                    // Order them by security level, ascending
                    .OrderBy(e => e.SecurityLevel)
                    // Take the one with the highest security level from the list
                    .Last();

                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(GetMostSecureEndpoint), $"Most secure, supported endpoint selected: {endpoint}.");

                return endpoint;
            }
        }

        /// <summary>
        /// Determines if the two endpoints are equivalent: same port and path, and one host name starting with the other.
        /// </summary>
        /// <param name="endpoint1">The endpoint1.</param>
        /// <param name="endpoint2">The endpoint2.</param>
        /// <returns>
        /// True if the endpoints are equivalent.
        /// </returns>
        public static bool EndpointsAreEquivalent(EndpointDescription endpoint1, EndpointDescription endpoint2)
        {
            if (endpoint1 == null || endpoint2 == null || endpoint1.EndpointUrl.Length == 0 || endpoint2.EndpointUrl.Length == 0)
            {
                return false;
            }

            var endpointUrl1 = new Regex(@"([\w|\.|\-]+):(\d+)\/*([\w|\/|\-|\.]+)*").Match(endpoint1.EndpointUrl);
            var host1 = endpointUrl1.Groups[1].Value;
            var port1 = endpointUrl1.Groups[2].Value;
            var path1 = endpointUrl1.Groups[3].Value;

            // check for the 'localhost' domain.
            if (SecurityUtils.AreDomainsEqual(host1, "localhost"))
            {
                host1 = Dns.GetHostEntry("localhost").HostName;
            }

            var endpointUrl2 = new Regex(@"([\w|\.|\-]+):(\d+)\/*([\w|\/|\-|\.]+)*").Match(endpoint2.EndpointUrl);
            var host2 = endpointUrl2.Groups[1].Value;
            var port2 = endpointUrl2.Groups[2].Value;
            var path2 = endpointUrl2.Groups[3].Value;

            // check for the 'localhost' domain.
            if (SecurityUtils.AreDomainsEqual(host2, "localhost"))
            {
                host2 = Dns.GetHostEntry("localhost").HostName;
            }

            if (host1.StartsWith(host2, StringComparison.InvariantCultureIgnoreCase)
                || host2.StartsWith(host1, StringComparison.InvariantCultureIgnoreCase))
            {
                if (port1 == port2)
                {
                    return path1 == path2;
                }
            }

            return false;
        }
        

        /// <summary>
        /// Queries and logs information (e.g. information model version, build date, name...) about the connected server.
        /// </summary>
        private void LogServerInformation()
        {
            try
            {
                Logger?.LogDebugMessage(nameof(OpcUaConnection) + "." + nameof(LogServerInformation), $"Querying for server info and version...");
                var infoMessages = Session.Read(new List<ReadValueId>(5)
                {
                    new ReadValueId { NodeId = VariableIds.Server_ServerStatus_BuildInfo_ManufacturerName, AttributeId = Attributes.Value },
                    new ReadValueId { NodeId = VariableIds.Server_ServerStatus_BuildInfo_ProductName, AttributeId = Attributes.Value },
                    new ReadValueId { NodeId = VariableIds.Server_ServerStatus_BuildInfo_SoftwareVersion, AttributeId = Attributes.Value },
                    new ReadValueId { NodeId = VariableIds.Server_ServerStatus_BuildInfo_BuildNumber, AttributeId = Attributes.Value },
                    new ReadValueId { NodeId = VariableIds.Server_ServerStatus_BuildInfo_BuildDate, AttributeId = Attributes.Value }
                });

                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(LogServerInformation), $"Server information and version:\n{String.Join("\n", infoMessages)}");

                // Detect Sartorius MFCS OPC versions that come with additional functionality and note this as part of standard operation
                // According to document "MFCS RD 1.7 OPC UA Profile", the new OPC functionality should be available starting from 
                // MFCS Version 4.14 if correctly installed.
                if (infoMessages[1].ToString() == "Sartorius BioPAT MFCS OPC Server") {
                    string[] mfcsVersionMainParts = infoMessages[3].ToString().Split('.');
                    int mfcsVersionMajor = int.Parse(mfcsVersionMainParts[0], CultureInfo.InvariantCulture);
                    int mfcsVersionMinor = int.Parse(mfcsVersionMainParts[1], CultureInfo.InvariantCulture);
                    if (mfcsVersionMajor > 4 || (mfcsVersionMajor == 4 && mfcsVersionMinor >= 14)) {
                        MFCSServerWithHistoryAndBatchName = true;
                        Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(LogServerInformation),
                            "A Sartorius MFCS server with support for historical data and batch node is detected. Use the node /Server/Units/[UnitName]/Batch as the "
                            + "'batch node' in a project configuration and the node's Name tag as the batch identifier tag in the unit.");
                    } else {
                        Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(LogServerInformation),
                            "The Sartorius MFCS server is too old to support historical data and batch node functionality. This is available starting with MFCS version 4.14.");
                    }
                }

            }
            catch (Exception ex)
            {
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(LogServerInformation), $"Query failed for server information and version:\n{ex}");
            }
        }

        /// <summary>
        /// Called when an untrusted certificate is encountered.
        /// This event handler must be set before <see cref="OpcUaConnection.Open"/> is called, otherwise the connection will fail.
        /// </summary>
        /// <param name="sender">The initiator of the event.</param>
        /// <param name="e">Event with info about the untrusted certificate.</param>
        private void OnUntrustedCertificate(object sender, UntrustedCertificateEventArgs e)
        {
            Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(OnUntrustedCertificate), $"Trusting certificate {e.Certificate.SubjectName}");
            e.Accept = true;
        }

        /// <summary>
        /// Initializes the session and cache.
        /// </summary>
        /// <param name="connectionSettings">The connection settings.</param>
        private void InitializeSession(ConnectionSettings connectionSettings)
        {
            Session = new Session(applicationInstance);
            this.connectionSettings = connectionSettings;

            Logger?.LogDebugMessage(nameof(OpcUaConnection) + "." + nameof(InitializeSession), "Session created");

            // Either use anonymous or UserName/Password
            Session.UserIdentity = new UserIdentity();

            if (string.IsNullOrEmpty(connectionSettings.Username))
            {
                Session.UserIdentity.IdentityType = UserIdentityType.Anonymous;
                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(InitializeSession), "Using anonymous access");
            }
            else
            {
                Logger?.LogInfoMessage(nameof(OpcUaConnection) + "." + nameof(InitializeSession), "User: " + connectionSettings.Username);
                //use password authentication
                Session.UserIdentity.IdentityType = UserIdentityType.UserName;
                Session.UserIdentity.UserName = connectionSettings.Username;
                Session.UserIdentity.Password = connectionSettings.Password;
            }

            // Use close to endpoint url (like ptcp connection settings) rather than a (possibly misconfigured) url returned by discovery
            Session.UseDnsNameAndPortFromDiscoveryUrl = true;

            Cache = new CacheManager(Session);
        }

        /// <summary>
        /// Closes the active connection and disposes the session.
        /// </summary>
        public void Close()
        {
            Session?.Disconnect();
            Session = null;
        }

        /// <summary>
        /// Reads the display name of the node with the specified <see cref="NodeId"/>.
        /// </summary>
        /// <param name="nodeId">NodeId of the node for which the DisplayName should be retrieved.</param>
        /// <returns>DisplayName of the node.</returns>
        public string GetDisplayName(NodeId nodeId)
        {
            var reads = Session.Read(new List<ReadValueId> { new ReadValueId { NodeId = nodeId, AttributeId = Attributes.DisplayName } });

            if (reads?.Count != 1 || reads[0].StatusCode == StatusCodes.BadNodeIdUnknown)
            {
                throw new StatusException(StatusCodes.BadNodeIdUnknown);
            }

            return reads[0].Value.ToString();
        }

        /// <summary>
        /// Returns all child nodes of the node with the specified <see cref="NodeId"/>.
        /// </summary>
        /// <param name="nodeId">Node for which the child nodes should be fetched.</param>
        /// <returns>Child nodes of the given node.</returns>
        public IList<ReferenceDescription> GetNodes(NodeId nodeId)
        {
            return BrowseNodes(nodeId);
        }

        /// <summary>
        /// Returns all child nodes of the node with the specified <see cref="NodeId"/>.
        /// </summary>
        /// <param name="node">Node for which the child nodes should be fetched.</param>
        /// <returns>Child nodes of the given node.</returns>
        public IList<ReferenceDescription> GetNodes(ReferenceDescription node)
        {
            var nodeId = (NodeId)node?.NodeId;
            return BrowseNodes(nodeId);
        }

        /// <summary>
        /// Browses the <see cref="NodeId"/> and returns the child <see cref="ReferenceDescription"/> elements.
        /// </summary>
        /// <param name="nodeId">Node to browse.</param>
        /// <returns>References of the browsed node.</returns>
        private IList<ReferenceDescription> BrowseNodes(NodeId nodeId)
        {
            try
            {
                var browseContext = new BrowseContext
                {
                    ReferenceTypeId = connectionSettings.BrowseReferences,
                    NodeClassMask = (uint)(NodeClass.Variable | NodeClass.Object)
                };

                var requestSettings = new RequestSettings { OperationTimeout = connectionSettings.Timeout };

                var result = Session.Browse(nodeId, browseContext, requestSettings, out var continuationPoint);

                // Result from Browse may be too big. If so, the server returns a coninuationPoint, which must be passed to BrowseNext
                // until all results are fetched
                while (continuationPoint != null)
                {
                    Logger?.LogDebugMessage(nameof(OpcUaConnection) + "." + nameof(BrowseNodes), "Session.BrowseNext will be called because of a continuationPoint");
                    var nextResult = Session.BrowseNext(requestSettings, ref continuationPoint);
                    result.AddRange(nextResult);
                }

                return result;
            }
            catch (Exception ex)
            {
                Logger?.LogErrorMessage(nameof(OpcUaConnection) + "." + nameof(BrowseNodes), $"Failed for NodeId {nodeId}:\n{ex}");
            }

            return new List<ReferenceDescription>();
        }

        /// <summary>
        /// Checks if the Variable type subtype is a subtype of the Variable supertype.
        /// Uses the Cache of the session which references the address space definition (generated from XML).
        /// </summary>
        /// <param name="subTypeId">Variable type.</param>
        /// <param name="superTypeId">Variable super type.</param>
        /// <returns></returns>
        public bool IsVariableSubTypeOf(ExpandedNodeId subTypeId, ExpandedNodeId superTypeId)
        {
            return Session.Cache.IsTypeOf(subTypeId, superTypeId);
        }

        /// <summary>
        /// Determine the number of elements in a node's value array
        /// </summary>
        /// <param name="nodeId">Array data node to query</param>
        /// <returns>Number of array elements or 0 if no array</returns>
        public int GetArrayLength(NodeId nodeId)
        {
            var attributeReads = Session.Read(
                new List<ReadValueId>(3)
                {
                    new ReadValueId { NodeId = nodeId, AttributeId = Attributes.ValueRank },
                    new ReadValueId { NodeId = nodeId, AttributeId = Attributes.ArrayDimensions },
                    new ReadValueId { NodeId = nodeId, AttributeId = Attributes.Value }
                },
                0,
                TimestampsToReturn.Neither,
                new RequestSettings { OperationTimeout = connectionSettings.Timeout }
            );
            if (attributeReads?.Count != 3)
            {
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId}: unable to obtain attributes for node.");
                return 0;
            }
            int valueRank = (attributeReads[0].Value == null) ? ValueRanks.Any : (int)attributeReads[0].Value;
            var arrayDimensions = (int[])attributeReads[1].Value;
            var dataValue = attributeReads[2];

            if (valueRank == ValueRanks.Scalar)
            {
                // Not an array node. This is the simple case.
                return 0;
            }
            if (valueRank >= ValueRanks.TwoDimensions)
            {
                // Data of more than 1 dimension is not supported.
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId} has array data of ValueRank {valueRank}, which is not supported.");
                return 0;
            }
            if (arrayDimensions != null && arrayDimensions.Length > 1)
            {
                // Data of more than 1 dimension is not supported.
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId} has array data of {arrayDimensions.Length} dimensions, which is not supported.");
                return 0;
            }

            if (dataValue?.WrappedValue.IsMatrix == true)
            {
                // Unlikely case, but useful to know.
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId} has matrix data which is not supported.");
                return 0;
            }

            // .ArrayLength is set, .ArrayDimensions is not.
            int arrayLength = Math.Max(arrayDimensions != null && arrayDimensions.Length == 1 ? arrayDimensions[0] : 0, dataValue.WrappedValue.ArrayLength);

            if (arrayLength == 0) {
                Logger?.LogDebugMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId}: could not determine array data: ValueRank: {valueRank}, ArrayDimensions length: {arrayDimensions?.Length}, Value: {dataValue}");
                return 0;
            }

            var dataType = dataValue.WrappedValue.DataType;
            if (dataType == BuiltInType.Byte ||
                dataType == BuiltInType.ByteString)
            {
                // not supported
                Logger?.LogWarningMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId} is an array with values of type {dataValue.WrappedValue.DataType} which is not supported.");
                return 0;
            }

            // Apparently, array data found. Let client handle that.
            Logger?.LogDebugMessage(nameof(OpcUaConnection) + "." + nameof(GetArrayLength), $"Node {nodeId} has one dimensional array data, {arrayLength} array tags will be created for it. ArrayDimensions length: {arrayDimensions?.Length}, data value type {dataValue.WrappedValue.DataType}, length: {dataValue.WrappedValue.ArrayLength}");
            return arrayLength;
        }

        /// <summary>
        /// Triggers a synchronous read operation on the nodes specified in <see cref="nodesToRead"/>.
        /// </summary>
        /// <param name="nodesToRead">Attributes to read from nodes registered to this tag group.</param>
        /// <returns>Result of the read operation.</returns>
        public List<DataValue> ReadCurrentData(List<ReadValueId> nodesToRead)
        {
            return Session.Read(nodesToRead,
                0,
                TimestampsToReturn.Both,
                new RequestSettings { OperationTimeout = connectionSettings.Timeout });
        }

        /// <summary>
        /// Triggers a synchronous read raw operation on the nodes specified in <see cref="nodesToRead"/>.
        /// </summary>
        /// <param name="nodesToRead">Attributes to read from nodes registered to this tag group.</param>
        /// <returns>Result of the read operation.</returns>
        public List<HistoryDataReadResult> ReadHistoricalData(List<HistoryReadValueId> nodesToRead, ReadRawModifiedDetails details)
        {

            return Session.HistoryReadRaw(
                nodesToRead,
                details,
                TimestampsToReturn.Source,
                new RequestSettings { OperationTimeout = connectionSettings.Timeout });
        }

        public List<StatusCode> WriteHistoricalData(IList<WriteValue> nodesToWrite)
        {
            return Session.Write(nodesToWrite);
        }

        /// <summary>
        /// Convert data of the configured contract type to an OPC UA DataValue structure suitable for updates
        /// </summary>
        /// <param name="data">Data value to convert. If null, the default value of the server variable's DataType is used</param>
        /// <param name="nodeId">Target variable's NodeId, used to determine the correct OPC UA DataType</param>
        /// <returns>Data as OPC UA DataValue structure</returns>
        public DataValue ConvertSimApiDataToDataValue(object data, NodeId nodeId)
        {
            // the data type can be any default OPC UA data type or a custom data type from an XML file
            var sourceType = TypeUtils.GetBuiltInType(Cache.GetAttribute<NodeId>(nodeId, Attributes.DataType, null));
            int valueRank = Cache.GetAttribute<int>(nodeId, Attributes.ValueRank, ValueRanks.OneDimension);
            if (!ValueRanks.IsValid(valueRank, ValueRanks.Scalar))
            {
                // Non-scalar type found. Abort.
                throw new InvalidOperationException($"Node {nodeId} has the unsupported non-scalar ValueRank {valueRank} (type {sourceType}).");
            }

            if (data == null)
            {
                return new DataValue
                {
                    StatusCode = StatusCodes.GoodNoData,
                    Value = TypeUtils.GetDefaultValue(sourceType)
                };
            }

            return new DataValue
            {
                Value = TypeUtils.Cast(data, sourceType)
            };
        }

        /// <summary>
        /// Finalizer that cleans up client connection objects.
        /// </summary>
        ~OpcUaConnection()
        {
            Dispose(false);
        }

        /// <summary>
        /// Disposes the client connection and its associated objects.
        /// </summary>
        /// <param name="disposing">True if called from <see cref="Dispose()"/> method.</param>
        protected virtual void Dispose(bool disposing)
        {
            if (!isDisposed)
            {
                Close();

                if (disposing)
                {
                    Session?.Dispose();
                }

                isDisposed = true;
            }
        }

        /// <summary>
        /// Disposes the client connection and its associated objects.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
