// Stand-in for the UA SDK's client session (the SDK is not available): connects over the loopback
// transport (stubs/NormeTra/Transport), activates with the user identity and calls the server's
// browse, read and write services; notifications of its subscriptions arrive on the same connection.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// A session with a server.
    /// </summary>
    public partial class Session : IDisposable
    {
        /// <summary>
        /// Connects to a server over a loopback connection, activates with the user identity and
        /// reads the namespace table, then turns each browse, read, write, call and history request
        /// into a loopback message and decodes the reply. Both CreateRequest and Invoke throw
        /// BadNotConnected while there is no connection, and CreateRequest first drops the
        /// connection once the demo period is over. State changes go through SetStatus, which
        /// raises ConnectionStatusUpdate only when the state actually changes. Notification
        /// messages are routed by the subscription id read from the message to the registered
        /// Subscription and handled on the thread pool.
        /// </summary>
        private const int DefaultTimeout = 60000;
        private readonly Dictionary<uint, Subscription> m_subscriptions = new Dictionary<uint, Subscription>();
        private LoopbackConnection m_connection;
        private ServerConnectionStatus m_status = ServerConnectionStatus.Disconnected;
        private CacheManager m_cache;

        public Session(ApplicationInstanceBase application)
        {
            Application = application;
        }

        public ApplicationInstanceBase Application { get; private set; }

        /// <summary>
        /// Gets the endpoint the session is connected to.
        /// </summary>
        public EndpointDescription EndpointDescription { get; private set; }

        public UserIdentity UserIdentity { get; set; }

        /// <summary>
        /// Gets the cache of the server's nodes and types.
        /// </summary>
        public CacheManager Cache
        {
            get { return m_cache ?? (m_cache = new CacheManager(this)); }
        }

        /// <summary>
        /// Connect to the host and port of the URL given to Connect rather than those of the endpoint the server reports.
        /// </summary>
        public bool UseDnsNameAndPortFromDiscoveryUrl { get; set; }

        /// <summary>
        /// Gets the server's namespace table (read when connecting).
        /// </summary>
        public StringCollection NamespaceUris { get; private set; }

        /// <summary>
        /// Gets the connection state; LicenseExpired once the demo period of the application is over.
        /// </summary>
        public ServerConnectionStatus ConnectionStatus
        {
            get
            {
                CheckDemoPeriod();
                return m_status;
            }
        }

        /// <summary>
        /// Without a licence the SDK runs in demo mode: after the demo period the session is dropped.
        /// </summary>
        private bool CheckDemoPeriod()
        {
            if (m_connection == null || !ApplicationLicenseManager.IsDemoPeriodExpired)
            {
                return false;
            }

            CloseConnection();
            SetStatus(ServerConnectionStatus.LicenseExpired);
            return true;
        }

        public event ServerConnectionStatusUpdateEventHandler ConnectionStatusUpdate;

        #region Connect and Disconnect
        public void Connect(string discoveryUrl, SecuritySelection securitySelection)
        {
            Connect(discoveryUrl, securitySelection, null);
        }

        /// <summary>
        /// Gets the server's endpoints at the URL, chooses one by the security selection and connects to it.
        /// </summary>
        public void Connect(string discoveryUrl, SecuritySelection securitySelection, RequestSettings settings)
        {
            List<EndpointDescription> endpoints;

            using (Discovery discovery = new Discovery(Application))
            {
                endpoints = discovery.GetEndpoints(discoveryUrl);
            }

            EndpointDescription endpoint = securitySelection == SecuritySelection.None
                ? endpoints.FirstOrDefault(e => e.SecurityMode == MessageSecurityMode.None)
                : endpoints.OrderByDescending(e => e.SecurityLevel).FirstOrDefault();

            if (endpoint == null)
            {
                throw new StatusException(StatusCodes.BadSecurityModeRejected, "The server at " + discoveryUrl + " has no endpoint for " + securitySelection + ".");
            }

            if (UseDnsNameAndPortFromDiscoveryUrl)
            {
                UriBuilder url = new UriBuilder(endpoint.EndpointUrl);
                Uri discovery = new Uri(discoveryUrl);
                url.Host = discovery.Host;
                url.Port = discovery.Port;
                endpoint.EndpointUrl = url.Uri.ToString().TrimEnd('/');
            }

            Connect(endpoint, settings);
        }

        /// <summary>
        /// Connects to the endpoint and activates the session with the user identity.
        /// </summary>
        public void Connect(EndpointDescription endpoint, RequestSettings settings)
        {
            if (endpoint == null) throw new ArgumentNullException(nameof(endpoint));

            if (endpoint.SecurityMode != MessageSecurityMode.None)
            {
                // This stub refuses every endpoint that uses message security, whereas an OPC UA
                // secure channel supports signed and encrypted endpoints.
                throw new StatusException(StatusCodes.BadSecurityModeRejected, "The loopback transport has no secure channel; use an endpoint without security.");
            }

            Disconnect();
            SetStatus(ServerConnectionStatus.Connecting);

            try
            {
                m_connection = LoopbackConnection.Connect(new Uri(endpoint.EndpointUrl), Timeout(settings));
                m_connection.MessageReceived += OnNotification;
                m_connection.Closed += OnClosed;
                m_connection.StartReading();

                UserIdentity identity = UserIdentity ?? new UserIdentity();
                LoopbackMessage request = m_connection.CreateRequest(LoopbackService.ActivateSession);
                // Only the identity type and the user name are sent, so the Password of a UserName
                // identity never reaches the server in this stub, unlike an OPC UA user name
                // token, which carries the password.
                request.Writer.Write((int)identity.IdentityType);
                request.WriteString(identity.UserName);
                m_connection.Invoke(request, Timeout(settings));

                EndpointDescription = endpoint;
                NamespaceUris = new StringCollection();
                NamespaceUris.AddRange((string[])Read(new List<ReadValueId> { new ReadValueId { NodeId = new NodeId(2255) } })[0].Value ?? new string[0]);
            }
            catch (Exception)
            {
                CloseConnection();
                SetStatus(ServerConnectionStatus.Disconnected);
                throw;
            }

            SetStatus(ServerConnectionStatus.Connected);
        }

        public void Disconnect()
        {
            Disconnect(SubscriptionCleanupPolicy.Delete, null);
        }

        /// <summary>
        /// Closes the session; with SubscriptionCleanupPolicy.Delete its subscriptions are removed as well.
        /// </summary>
        public void Disconnect(SubscriptionCleanupPolicy policy, RequestSettings settings)
        {
            if (m_connection == null)
            {
                return;
            }

            try
            {
                m_connection.Invoke(m_connection.CreateRequest(LoopbackService.CloseSession), Timeout(settings));
            }
            catch (StatusException)
            {
                // the server is gone already.
            }

            if (policy == SubscriptionCleanupPolicy.Delete)
            {
                lock (m_subscriptions) m_subscriptions.Clear();
            }

            CloseConnection();
            SetStatus(ServerConnectionStatus.Disconnected);
        }

        private void CloseConnection()
        {
            LoopbackConnection connection = m_connection;
            m_connection = null;

            if (connection != null)
            {
                connection.Closed -= OnClosed;
                connection.Dispose();
            }
        }

        private void OnClosed(LoopbackConnection connection)
        {
            if (connection == m_connection)
            {
                m_connection = null;
                SetStatus(ServerConnectionStatus.Disconnected);
            }
        }

        private void SetStatus(ServerConnectionStatus status)
        {
            if (m_status == status) return;

            m_status = status;
            ConnectionStatusUpdate?.Invoke(this, new ServerConnectionStatusUpdateEventArgs(status));
        }
        #endregion

        #region Browse, Read and Write
        /// <summary>
        /// Browses the references of a node; a continuation point is returned when more than MaxReferencesToReturn exist.
        /// </summary>
        public List<ReferenceDescription> Browse(NodeId nodeId, BrowseContext context, RequestSettings settings, out byte[] continuationPoint)
        {
            context = context ?? new BrowseContext();
            LoopbackMessage request = CreateRequest(LoopbackService.Browse);
            request.WriteNodeId(nodeId);
            request.Writer.Write((int)context.BrowseDirection);
            request.WriteNodeId(context.ReferenceTypeId);
            request.Writer.Write(context.IncludeSubtypes);
            request.Writer.Write(context.NodeClassMask);
            request.Writer.Write(context.MaxReferencesToReturn);
            return ReadReferences(Invoke(request, settings), out continuationPoint);
        }

        /// <summary>
        /// Continues a browse; the continuation point is replaced by the next one (null when done).
        /// </summary>
        public List<ReferenceDescription> BrowseNext(RequestSettings settings, ref byte[] continuationPoint)
        {
            LoopbackMessage request = CreateRequest(LoopbackService.BrowseNext);
            request.WriteValue(continuationPoint);
            request.Writer.Write(false);
            return ReadReferences(Invoke(request, settings), out continuationPoint);
        }

        private static List<ReferenceDescription> ReadReferences(LoopbackMessage response, out byte[] continuationPoint)
        {
            List<ReferenceDescription> references = new List<ReferenceDescription>();
            for (int count = response.Reader.ReadInt32(); count > 0; count--) references.Add(response.ReadReference());
            continuationPoint = (byte[])response.ReadValue();
            return references;
        }

        public List<DataValue> Read(List<ReadValueId> nodesToRead)
        {
            return Read(nodesToRead, 0, TimestampsToReturn.Both, null);
        }

        public List<DataValue> Read(List<ReadValueId> nodesToRead, uint maxAge, TimestampsToReturn timestampsToReturn, RequestSettings settings)
        {
            LoopbackMessage request = CreateRequest(LoopbackService.Read);
            request.Writer.Write((double)maxAge);
            request.Writer.Write((int)timestampsToReturn);
            request.Writer.Write(nodesToRead.Count);
            nodesToRead.ForEach(request.WriteReadValueId);

            LoopbackMessage response = Invoke(request, settings);
            List<DataValue> results = new List<DataValue>();
            for (int count = response.Reader.ReadInt32(); count > 0; count--) results.Add(response.ReadDataValue());
            return results;
        }

        public List<StatusCode> Write(IList<WriteValue> nodesToWrite)
        {
            return Write(nodesToWrite, null);
        }

        public List<StatusCode> Write(IList<WriteValue> nodesToWrite, RequestSettings settings)
        {
            LoopbackMessage request = CreateRequest(LoopbackService.Write);
            request.Writer.Write(nodesToWrite.Count);
            foreach (WriteValue nodeToWrite in nodesToWrite) request.WriteWriteValue(nodeToWrite);

            LoopbackMessage response = Invoke(request, settings);
            List<StatusCode> results = new List<StatusCode>();
            for (int count = response.Reader.ReadInt32(); count > 0; count--) results.Add(new StatusCode(response.Reader.ReadUInt32()));
            return results;
        }

        /// <summary>
        /// Calls a method of an object with its input arguments and returns the output arguments; a bad
        /// result of the method is thrown as StatusException.
        /// </summary>
        public List<Variant> Call(NodeId objectId, NodeId methodId, List<Variant> inputArguments, RequestSettings settings)
        {
            LoopbackMessage request = CreateRequest(LoopbackService.Call);
            request.WriteNodeId(objectId);
            request.WriteNodeId(methodId);
            request.Writer.Write(inputArguments.Count);
            inputArguments.ForEach(argument => request.WriteValue(argument.Value));

            LoopbackMessage response = Invoke(request, settings);
            List<Variant> outputArguments = new List<Variant>();
            for (int count = response.Reader.ReadInt32(); count > 0; count--) outputArguments.Add(new Variant(response.ReadValue()));
            return outputArguments;
        }

        /// <summary>
        /// Reads the raw values of a time range from the history of the nodes; a result with a continuation point
        /// is continued by the next call with that point in its HistoryReadValueId.
        /// </summary>
        public List<HistoryDataReadResult> HistoryReadRaw(List<HistoryReadValueId> nodesToRead, ReadRawModifiedDetails details, TimestampsToReturn timestampsToReturn, RequestSettings settings)
        {
            LoopbackMessage request = CreateRequest(LoopbackService.HistoryReadRaw);
            request.Writer.Write(details.StartTime.Ticks);
            request.Writer.Write(details.EndTime.Ticks);
            request.Writer.Write(details.NumValuesPerNode);
            request.Writer.Write(details.ReturnBounds);
            request.Writer.Write((int)timestampsToReturn);
            request.Writer.Write(nodesToRead.Count);

            foreach (HistoryReadValueId nodeToRead in nodesToRead)
            {
                request.WriteNodeId(nodeToRead.NodeId);
                request.WriteValue(nodeToRead.ContinuationPoint);
            }

            LoopbackMessage response = Invoke(request, settings);
            List<HistoryDataReadResult> results = new List<HistoryDataReadResult>();

            for (int count = response.Reader.ReadInt32(); count > 0; count--)
            {
                HistoryDataReadResult result = new HistoryDataReadResult { StatusCode = new StatusCode(response.Reader.ReadUInt32()) };
                result.ContinuationPoint = (byte[])response.ReadValue();
                for (int values = response.Reader.ReadInt32(); values > 0; values--) result.DataValues.Add(response.ReadDataValue());
                results.Add(result);
            }

            return results;
        }
        #endregion

        #region Requests and Notifications
        internal LoopbackMessage CreateRequest(LoopbackService service)
        {
            LoopbackConnection connection = CheckDemoPeriod() ? null : m_connection;

            if (connection == null)
            {
                throw new StatusException(StatusCodes.BadNotConnected, "The session is not connected.");
            }

            return connection.CreateRequest(service);
        }

        internal LoopbackMessage Invoke(LoopbackMessage request, RequestSettings settings)
        {
            LoopbackConnection connection = m_connection;

            if (connection == null)
            {
                throw new StatusException(StatusCodes.BadNotConnected, "The session is not connected.");
            }

            return connection.Invoke(request, Timeout(settings));
        }

        private static int Timeout(RequestSettings settings)
        {
            return settings != null && settings.OperationTimeout > 0 ? settings.OperationTimeout : DefaultTimeout;
        }

        internal void AddSubscription(Subscription subscription)
        {
            lock (m_subscriptions) m_subscriptions[subscription.Id] = subscription;
        }

        internal void RemoveSubscription(Subscription subscription)
        {
            lock (m_subscriptions) m_subscriptions.Remove(subscription.Id);
        }

        private void OnNotification(LoopbackConnection connection, LoopbackMessage message)
        {
            if (message.Service != LoopbackService.Notification) return;

            Subscription subscription;

            lock (m_subscriptions)
            {
                if (!m_subscriptions.TryGetValue(message.Reader.ReadUInt32(), out subscription)) return;
            }

            // handlers may call the session, whose responses arrive on this (the reading) thread.
            ThreadPool.QueueUserWorkItem(state => subscription.OnNotification(message));
        }
        #endregion

        public void Dispose()
        {
            Disconnect();
        }
    }
}
