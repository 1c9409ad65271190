using System;
using System.Collections.Generic;
using System.Threading;

namespace NormeTra.UaBase
{
    #region ReverseConnectManager Class

    /// <summary>
    /// Manages incoming reverse connections.
    /// </summary>
    public class ReverseConnectManager : ServerBase, IIncomingReverseConnectionManager, IIncomingReverseConnectionEvent
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ReverseConnectManager"/> class.
        /// </summary>
        public ReverseConnectManager()
        {
            m_listeners = new List<ITransportListener>();
            m_transportListeners = new Dictionary<string, ITransportListener>();
            m_lock = new object();
        }
        
        #region ServerBase Members

        /// <summary>
        /// Finds the SDK license.
        /// </summary>
        internal override void FindSdkLicense()
        {
            m_license = ApplicationLicenseManager.FindLicense("LICENSE_CERTIFICATE_PLACEHOLDER");

            // A license that was found must enable the client SDK; when no license is found,
            // neither check applies.
            if (m_license != null && !m_license.ClientSDK)
            {
                throw new ApplicationLicenseException(
                    "License is not enabled for client SDK.");
            }
            
            if (m_license != null && !String.IsNullOrEmpty(m_license.ProductUriClient))
            {
                // The product URI check is skipped while no application is set, which is the case
                // before Start has run.
                if (Application != null && m_license.ProductUriClient != Application.ProductUri)
                {
                    throw new ApplicationLicenseException(
                        "License is restricted to the Product URI '" + m_license.ProductUriClient + "'.");
                }
            }
        }

        /// <summary>
        /// Starts the specified UA application.
        /// </summary>
        /// <param name="application">Application type</param>
        public override void Start(ApplicationInstanceBase application)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("=> ReverseConnect.Start");
            try
            {
                // The argument is checked before any field is assigned, so a null call leaves the
                // previous application and message context unchanged.
                if (application == null) throw new ArgumentNullException(nameof(application));

                m_application = application;
                // The message context must be set before listeners are created, since they are
                // built from the stored application.
                m_messageContext = application.GetServerMessageContext();

                // initialize thread pool.
                InitializeRequestQueue(application);
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("<= ReverseConnect.Start");
            }
        }

        /// <summary>
        /// Initializes the transport listeners with the specified url.
        /// </summary>
        /// <param name="url">The URL.</param>
        public void InitializeTransportListener(string url)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("=> ReverseConnect.InitializeTransportListener");
            try
            {
                lock (m_lock)
                {
                    // One listener is kept per URL string; a repeated call with the same URL
                    // reuses the existing listener and opens no second one.
                    if (!m_transportListeners.TryGetValue(url, out var transportListener))
                    {
                        // If opening fails, the exception propagates and nothing is added to the
                        // dictionary, so a later call with the same URL tries again.
                        transportListener = CreateReverseListener(url);
                        m_transportListeners.Add(url, transportListener);
                    }
                }
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("<= ReverseConnect.InitializeTransportListener");
            }
        }

        /// <summary>
        /// Releases the unmanaged and -optionally- the managed resources.
        /// </summary>
        /// <param name="disposing">if set to <c>true</c> [disposing].</param>
        protected override void Dispose(bool disposing)
        {
            // TransportListeners
            if (m_listeners != null)
            {
                // Handlers are removed before each listener is disposed so that no event reaches
                // this object while it is being torn down.
                for (int ii = 0; ii < m_listeners.Count; ii++)
                {
                    // remove event handlers
                    m_listeners[ii].IncomingReverseConnectionOpened -= OnIncomingReverseConnectionOpened;
                    m_listeners[ii].IncomingReverseConnectionClosed -= OnIncomingReverseConnectionClosed;

                    // dispose of listener.
                    m_listeners[ii].Dispose();
                }

                m_listeners.Clear();
            }
            // After Dispose the list is null, so CreateReverseListener can no longer register a
            // listener.
            m_listeners = null;
            base.Dispose(disposing);
        }

        /// <summary>
        /// Removes the transport listener with the specified url.
        /// </summary>
        /// <param name="url">The URL.</param>
        public void RemoveTransportListener(string url)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("=> ReverseConnect.RemoveTransportListener");
            try
            {
                lock (m_lock)
                {
                    // An unknown URL is ignored without error.
                    if (m_transportListeners.TryGetValue(url, out var transportListener))
                    {
                        // remove event handlers
                        transportListener.IncomingReverseConnectionOpened -= OnIncomingReverseConnectionOpened;
                        transportListener.IncomingReverseConnectionClosed -= OnIncomingReverseConnectionClosed;

                        // close and dispose of the listener
                        transportListener.Close();
                        transportListener.Dispose();

                        m_transportListeners.Remove(url);

                        // remove still open connections belonging to this transport listener.
                        lock (m_connectionGroups)
                        {
                            foreach (var group in m_connectionGroups)
                            {
                                var connections = new List<IncomingReverseConnection>();
                                foreach (var connection in group.Value.Connections)
                                {
                                    // Only connections that are neither disposed nor disconnected are
                                    // kept; the filtered list replaces the group's list.
                                    if (connection.Connection.State != ConnectionState.Disposed && connection.Connection.State != ConnectionState.Disconnected)
                                    {
                                        connections.Add(connection);
                                    }
                                }
                                group.Value.Connections = connections;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("<= ReverseConnect.RemoveTransportListener");
            }
        }

        /// <summary>
        /// Creates a reverse listener.
        /// </summary>
        /// <param name="url">The URL.</param>
        /// <returns>A <see cref="ITransportListener"/> that is listening for the reverse hello.</returns>
        private ITransportListener CreateReverseListener(string url)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow) TraceBase<TraceStackModuleInfo>.ProgramFlow("=> ReverseConnect.CreateReverseListener({0})", url);
            StatusCode statusCode = StatusCodes.Good;

            try
            {
                // create context for requests coming in over the binary connection.
                var messageContext = new MessageContext(m_application.DefaultEndpointConfiguration);

                // The new context shares the namespace table of the static MessageContext, so
                // namespace indexes match those used elsewhere in the application.
                messageContext.NamespaceUris = MessageContext.NamespaceUris;
                messageContext.ServerUris.Add(m_application.ApplicationUri);
                messageContext.Factory = m_application.KnownTypeFactory;

                var transportProfileUri = "http://opcfoundation.org/UA-Profile/Transport/uatcp-uasc-uabinary";

                var transportListener = new UaTcpTransportListener();
                var protocolFactory = m_application.ProtocolFactory;
                // The listener is set to accept only reverse connections; normal incoming connects
                // are switched off.
                var settings = new TransportListenerSettings {
                    ProtocolFactory = protocolFactory,
                    ProtocolSettings = protocolFactory.CreateListenerSettings(m_application, transportProfileUri, new Uri(url)),
                    Configuration = (EndpointConfiguration)m_application.DefaultEndpointConfiguration.Clone(),
                    SecurityProvider = m_application.SecurityProvider,
                    EnableReverseConnect = true,
                    DisableNormalConnect = true,
                    MessageContext = messageContext
                };

                // Handlers are attached before Open so that a reverse hello arriving right after
                // the listener starts is not lost.
                transportListener.IncomingReverseConnectionOpened += OnIncomingReverseConnectionOpened;
                transportListener.IncomingReverseConnectionClosed += OnIncomingReverseConnectionClosed;

                // open the connection.
                transportListener.Open(new Uri(url), settings);
                if (TraceBase<TraceStackModuleInfo>.IncludeInfo) TraceBase<TraceStackModuleInfo>.Info("UaTcpTransportListener for reverse connections opened (" + url + ").");
                // The listener is tracked here so Dispose can detach handlers and dispose it
                // later.
                m_listeners.Add(transportListener);

                return transportListener;
            }
            catch (Exception e)
            {
                var ase = e as AggregateException;
                // An AggregateException with exactly one inner exception is unwrapped and that
                // inner exception is rethrown, so callers see the actual failure; any other
                // exception is rethrown as it is.
                if (ase != null && ase.InnerExceptions.Count == 1)
                {
                    statusCode = new StatusCode(ase.InnerException);

                if (TraceBase<TraceStackModuleInfo>.IncludeError) TraceBase<TraceStackModuleInfo>.Error("Could not initialize reverse listener with StatusCode {0}", statusCode);
                    throw ase.InnerException;
                }

                statusCode = new StatusCode(e);

                if (TraceBase<TraceStackModuleInfo>.IncludeError) TraceBase<TraceStackModuleInfo>.Error("Could not initialize reverse listener with StatusCode {0}", statusCode);
                throw;
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow) TraceBase<TraceStackModuleInfo>.ProgramFlow("<= ReverseConnect.CreateReverseListener");
            }
        }

        #endregion

        #region IIncomingReverseConnectionManager Members

        /// <summary>
        /// Raised on a thread-pool thread after a reverse connection has been added to its group.
        /// </summary>
        public event EventHandler<IncomingReverseConnectionGroupUpdateEventArgs> IncomingConnectionOpened;

        /// <summary>
        /// Raised on a thread-pool thread after a reverse connection has been removed from its
        /// group.
        /// </summary>
        public event EventHandler<IncomingReverseConnectionGroupUpdateEventArgs> IncomingConnectionClosed;

        /// <summary>
        /// Gets the <see cref="IncomingReverseConnectionGroup"/>s for received reverse connections.
        /// </summary>
        /// <value>The <see cref="IncomingReverseConnectionGroup"/>s for received reverse connections.</value>
        public IEnumerable<IncomingReverseConnectionGroup> IncomingReverseConnections
        {
            // The live collection is returned without a copy, so it changes while connections open
            // and close.
            get { return m_connectionGroups.Values; }
        }

        /// <summary>
        /// Handles the IncomingReverseConnectionOpened event of the transport listeners.
        /// </summary>
        /// <param name="sender">The transport listener.</param>
        /// <param name="e">The <see cref="IncomingReverseConnectionOpenedEventArgs"/> instance containing the event data.</param>
        private void OnIncomingReverseConnectionOpened(object sender, IncomingReverseConnectionOpenedEventArgs e)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow) TraceBase<TraceStackModuleInfo>.ProgramFlow("=> ReverseConnect.OnIncomingReverseConnectionOpened");
            try
            {
                IncomingReverseConnectionGroup connectionGroup = null;
                // Normalize EndpointUrl to String
                var endpointUrlNormalized = new Uri(e.ConnectData.EndpointUrl).ToString();

                // Log normalisation under circumstances
                if (TraceBase<TraceStackModuleInfo>.IncludeInfo && endpointUrlNormalized != e.ConnectData.EndpointUrl)
                {
                    TraceBase<TraceStackModuleInfo>.Info("Normalizing EndpointUrl of ReverseHello to {0}", endpointUrlNormalized);
                }
                lock (m_connectionGroups)
                {
                    // A group may already exist without a ServerUri when GetConnectionGroup
                    // created it for a waiting session before any reverse hello arrived; the first
                    // hello then fills in the ServerUri.
                    if (!m_connectionGroups.TryGetValue(endpointUrlNormalized, out connectionGroup))
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeData) TraceBase<TraceStackModuleInfo>.Data("Creating IncomingReverseConnectionGroup for EndpointUrl {0} and ServerUri {1}", endpointUrlNormalized, e.ConnectData.ServerUri);
                        connectionGroup = new IncomingReverseConnectionGroup
                        {
                            ServerUri = e.ConnectData.ServerUri,
                            Connections = new List<IncomingReverseConnection>(),
                        };

                        m_connectionGroups[endpointUrlNormalized] = connectionGroup;
                    }
                    else if (connectionGroup.ServerUri == null)
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeData) TraceBase<TraceStackModuleInfo>.Data("Assigning ServerUri {1} to IncomingReverseConnectionGroup with EndpointUrl {0}", endpointUrlNormalized, e.ConnectData.ServerUri);
                        connectionGroup.ServerUri = e.ConnectData.ServerUri;
                    }
                    else
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeData) TraceBase<TraceStackModuleInfo>.Data("Found IncomingReverseConnectionGroup with EndpointUrl {0} and ServerUri {1}", endpointUrlNormalized, connectionGroup.ServerUri);
                    }
                    // The connection is added to the group and indexed by connection object in one
                    // locked step, so the closed handler can always find the group of a connection
                    // it sees.
                    connectionGroup.Add(endpointUrlNormalized, e.Connection);

                    // This reverse index lets the closed handler find the group without knowing
                    // the endpoint URL of the connection.
                    m_connections[e.Connection] = connectionGroup;
                }

                // Execute callback
                var callback = IncomingConnectionOpened;
                if (callback != null)
                {
                    // Subscribers are called on the thread pool, outside the group lock, so a slow
                    // or blocking handler does not hold up the transport listener or other
                    // connections.
                    ThreadPool.Queue(this, (state, error) =>
                    {
                        // When the queued work item reports a bad status, the handler is skipped
                        // silently.
                        if (error.IsGood())
                        {
                            try
                            {
                                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("CALL IncomingConnectionOpened EventHandler");
                                callback(state, new IncomingReverseConnectionGroupUpdateEventArgs(connectionGroup));
                            }
                            catch (Exception ex)
                            {
                                TraceBase<TraceStackModuleInfo>.Error(ex, "Error raising IncomingReverseConnectionUpdate event.");
                            }
                            finally
                            {
                                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("DONE IncomingConnectionOpened EventHandler");
                            }
                        }
                    });
                }
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow) TraceBase<TraceStackModuleInfo>.ProgramFlow("<= ReverseConnect.OnIncomingReverseConnectionOpened");
            }
        }

        /// <summary>
        /// Handles the IncomingReverseConnectionClosed event of the transport listeners.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="IncomingReverseConnectionClosedEventArgs"/> instance containing the event data.</param>
        private void OnIncomingReverseConnectionClosed(object sender, IncomingReverseConnectionClosedEventArgs e)
        {
            if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow) TraceBase<TraceStackModuleInfo>.ProgramFlow("=> ReverseConnect.OnIncomingReverseConnectionClosed");
            try
            {
                IncomingReverseConnectionGroup group = null;

                lock (m_connectionGroups)
                {
                    // A connection that was never recorded, or was already removed, ends the
                    // handler without raising IncomingConnectionClosed.
                    if (!m_connections.TryGetValue(e.Connection, out group))
                    {
                        if (TraceBase<TraceStackModuleInfo>.IncludeData) TraceBase<TraceStackModuleInfo>.Data("IncomingReverseConnectionGroup with EndpointUrl {0} not found.");
                        return;
                    }

                    for (var ii = 0; ii < group.Connections.Count; ii++)
                    {
                        // Matching is by reference, because the same protocol connection object
                        // was stored when it was opened.
                        if (ReferenceEquals(e.Connection, group.Connections[ii].Connection))
                        {
                            var remaining = new List<IncomingReverseConnection>(group.Connections);
                            remaining.RemoveAt(ii);
                            group.Connections = remaining;
                            if (TraceBase<TraceStackModuleInfo>.IncludeData) TraceBase<TraceStackModuleInfo>.Data("IncomingReverseConnectionGroup with EndpointUrl {0} not removed.");
                            break;
                        }
                    }

                    // Removing the index entry means a second close notification for the same
                    // connection becomes a no-op.
                    m_connections.Remove(e.Connection);
                }

                // Execute callback
                var callback = IncomingConnectionClosed;
                if (callback != null)
                {
                    // The group passed to subscribers is the one the connection belonged to,
                    // already without the closed connection.
                    ThreadPool.Queue(this, (state, error) =>
                    {
                        if (error.IsGood())
                        {
                            try
                            {
                                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("CALL IncomingConnectionClosed EventHandler");
                                callback(state, new IncomingReverseConnectionGroupUpdateEventArgs(group));
                            }
                            catch (Exception ex)
                            {
                                TraceBase<TraceStackModuleInfo>.Error(ex, "Error raising IncomingReverseConnectionUpdate event.");
                            }
                            finally
                            {
                                if (TraceBase<TraceStackModuleInfo>.IncludeInterfaceCall) TraceBase<TraceStackModuleInfo>.InterfaceCall("DONE IncomingConnectionClosed EventHandler");
                            }
                        }
                    });
                }
            }
            finally
            {
                if (TraceBase<TraceStackModuleInfo>.IncludeProgramFlow) TraceBase<TraceStackModuleInfo>.ProgramFlow("<= ReverseConnect.OnIncomingReverseConnectionClosed");
            }
        }

        /// <summary>
        /// Determines whether a <see cref="IncomingReverseConnectionGroup"/> with the specified endpointUrl can be found and stores the result in parameter connectionGroup.
        /// </summary>
        /// <param name="endpointUrl">The endpoint URL.</param>
        /// <param name="connectionGroup">The <see cref="IncomingReverseConnectionGroup"/>.</param>
        /// <returns>
        ///   <c>true</c> if the endpointUrl is contained in the connection group; otherwise, <c>false</c>.
        /// </returns>
        public bool TryGetConnectionGroup(string endpointUrl, out IncomingReverseConnectionGroup connectionGroup)
        {
            // Normalize EndpointUrl to String
            var endpointUrlNormalized = new Uri(endpointUrl).ToString();

            // An input that is not an absolute URI makes the Uri constructor throw instead of
            // returning false.
            return m_connectionGroups.TryGetValue(endpointUrlNormalized, out connectionGroup);
        }

        /// <summary>
        /// Determines whether a <see cref="IncomingReverseConnectionGroup"/> with the specified endpointUrl can be found or creates a new one.
        /// </summary>
        /// <param name="endpointUrl">The endpoint URL.</param>
        /// <returns>A <see cref="IncomingReverseConnectionGroup"/> with the specified endpointUrl or new group for the url.</returns>
        public IncomingReverseConnectionGroup GetConnectionGroup(string endpointUrl)
        {
            IncomingReverseConnectionGroup connectionGroup = null;

            // Only opc.tcp URLs are accepted, matching the UA TCP listener that
            // CreateReverseListener opens.
            if(new Uri(endpointUrl).Scheme != "opc.tcp")
            {
                throw new NotSupportedException("Uri Scheme not supported: " + new Uri(endpointUrl).Scheme);
            }

            var endpointUrlNormalized  = new Uri(endpointUrl).ToString();

            // Creation happens under the same lock the opened handler uses, so a group is never
            // created twice for one normalised URL.
            lock (m_connectionGroups)
            {
                // The URL is normalised a second time inside TryGetConnectionGroup; normalising an
                // already normalised URL yields the same key.
                if (!TryGetConnectionGroup(endpointUrlNormalized, out connectionGroup))
                {
                    // A group created here has no ServerUri until a reverse hello for this URL
                    // arrives.
                    connectionGroup = new IncomingReverseConnectionGroup
                    {
                        Connections = new List<IncomingReverseConnection>()
                    };

                    m_connectionGroups.Add(endpointUrlNormalized, connectionGroup);
                }
            }

            return connectionGroup;
        }
        #endregion

        #region Private Fields

        /// <summary>
        /// Keyed by normalised endpoint URL; guarded by locking on this dictionary itself.
        /// </summary>
        private readonly Dictionary<string, IncomingReverseConnectionGroup> m_connectionGroups = new Dictionary<string, IncomingReverseConnectionGroup>();
        /// <summary>
        /// Maps each open protocol connection to its group; updated only while holding the lock on
        /// m_connectionGroups.
        /// </summary>
        private readonly Dictionary<IProtocolConnection, IncomingReverseConnectionGroup> m_connections = new Dictionary<IProtocolConnection, IncomingReverseConnectionGroup>();
        private readonly Dictionary<string, ITransportListener> m_transportListeners;
        /// <summary>
        /// Guards m_transportListeners.
        /// </summary>
        private readonly object m_lock;
        #endregion
    }
    #endregion

    #region IncomingReverseConnection Class

    /// <summary>
    /// A connection received via reverse connect.
    /// </summary>
    public class IncomingReverseConnection
    {

        /// <summary>
        /// Gets or sets the EndpointUrl.
        /// </summary>
        /// <value>The endpoint URL.</value>
        public string EndpointUrl { get; set; }

        /// <summary>
        /// Gets or sets the protocol connection.
        /// </summary>
        /// <value>The protocol connection received with the reverse hello.</value>
        public IProtocolConnection Connection { get; set; }

        /// <summary>
        /// Gets or sets the time when the reverse connection was received.
        /// </summary>
        /// <value>The date and time when the reverse connection was received.</value>
        public DateTime TimeReceived { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this connection is assigned to a <see cref="IReverseConnectClient"/>.
        /// </summary>
        /// <value>
        ///   <c>true</c> if assigned; otherwise, <c>false</c>.
        /// </value>
        public bool Assigned { get; set; }

        /// <summary>
        /// Gets or sets the user data.
        /// </summary>
        /// <value>
        /// The user data.
        /// </value>
        public object UserData { get; set; }
    }
    #endregion

    #region IncomingReverseConnectionGroup Class

    /// <summary>
    /// A group of <see cref="IncomingReverseConnection"/> for a EndpointUrl.
    /// </summary>
    public class IncomingReverseConnectionGroup : IDisposable
    {
        /// <summary>
        /// Releases the unmanaged and -optionally- the managed resources.
        /// </summary>
        /// <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
        protected virtual void Dispose(bool disposing)
        {
            // Repeated calls do nothing after the first.
            if (!m_disposed)
            {
                if (disposing)
                {
                    // Only the wait event is released; the connections in the group are left as
                    // they are.
                    if (m_event != null)
                    {
                        m_event.Dispose();
                        m_event = null;
                    }
                }
                m_disposed = true;
            }

        }

        #region IDisposable Members

        /// <summary>
        /// Releases unmanaged and - optionally - managed resources.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        /// <summary>
        /// Gets or sets the server URI.
        /// </summary>
        /// <value>The server URI associated with all instances of this group.</value>
        public string ServerUri { get; set; }

        /// <summary>
        /// Gets or sets the connections.
        /// </summary>
        /// <value>The incoming reverse connections associated with an EndpointUrl.</value>
        public List<IncomingReverseConnection> Connections { get; set; }

        /// <summary>
        /// Gets or sets the user data.
        /// </summary>
        /// <value>The user data.</value>
        public object UserData { get; set; }

        /// <summary>
        /// Adds the specified endpoint URL.
        /// </summary>
        /// <param name="endpointUrl">The endpoint URL.</param>
        /// <param name="connection">The connection.</param>
        public void Add(string endpointUrl, IProtocolConnection connection)
        {
            lock (m_lock)
            {
                // The list may have been set to null through the public setter, so it is recreated
                // here before adding.
                if (Connections == null)
                {
                    Connections = new List<IncomingReverseConnection>();
                }

                // TimeReceived uses UTC so the oldest-first ordering in Next does not shift with
                // local clock changes.
                Connections.Add(new IncomingReverseConnection()
                {
                    EndpointUrl = endpointUrl,
                    Connection = connection,
                    TimeReceived = DateTime.UtcNow
                });

                // Waiters are woken only after the new entry is in the list, so a woken waiter's
                // call to Next can see it.
                if (m_event != null)
                {
                    m_event.Set();
                }
            }
        }

        /// <summary>
        /// Waits the next incoming reverse connection.
        /// </summary>
        /// <param name="timeout">The timeout.</param>
        /// <returns>An unassigned connection. </returns>
        public IncomingReverseConnection WaitForConnection(int timeout = Timeout.Infinite)
        {
            // wait until the event is set or there are no other connections.
            while (true)
            {
                lock (m_lock)
                {
                    // Next takes the same lock again; the lock is reentrant for the same thread,
                    // so this nested call does not block.
                    var connection = Next();

                    if (connection != null)
                    {
                        return connection;
                    }

                    // The event is created lazily by the first waiter; until then Add has nothing
                    // to signal and only appends to the list.
                    if (m_event == null)
                    {
                        m_event = new ManualResetEvent(false);
                    }

                    // The event is reset while still holding the lock, after Next found nothing,
                    // so a connection added after this point sets it again and is not missed.
                    m_event.Reset();
                }

                // The wait happens outside the lock so that Add can take the lock and set the
                // event; a wakeup only means the loop should look again, since another waiter may
                // already have claimed the new connection through Next.
                if (!m_event.WaitOne(timeout))
                {
                    // Elapsed waits surface as TimeoutException, never as a null result; with
                    // Timeout.Infinite this path is not reached.
                    throw new TimeoutException();
                }
            }
        }

        /// <summary>
        /// Gets the next connection.
        /// </summary>
        /// <returns>A unassigned conneciton.</returns>
        public IncomingReverseConnection Next()
        {
            lock (m_lock)
            {
                IncomingReverseConnection connection = null;

                // A null Connections list is treated like an empty one, so the result is null
                // rather than an exception.
                if (Connections != null)
                {
                    foreach (var candidate in Connections)
                    {
                        if (candidate.Assigned)
                        {
                            continue;
                        }

                        // Picks the oldest unassigned connection by TimeReceived; when two share
                        // the same time, the one earlier in the list wins because the comparison
                        // is strict.
                        if (connection == null || connection.TimeReceived > candidate.TimeReceived)
                        {
                            connection = candidate;
                        }
                    }

                    // Marking the connection as assigned inside the lock means two callers of Next
                    // or WaitForConnection never receive the same connection.
                    if (connection != null)
                    {
                        connection.Assigned = true;
                    }
                }

                return connection;
            }
        }
        #region Private Fields

        /// <summary>
        /// Guards Connections, the Assigned flags and the wait event.
        /// </summary>
        private readonly object m_lock = new object();
        /// <summary>
        /// Created by the first waiter; manual reset, so it stays set until a waiter resets it
        /// under the lock.
        /// </summary>
        private ManualResetEvent m_event;

        /// <summary>
        /// Stores whether the object has been disposed.
        /// </summary>
        private bool m_disposed;
        #endregion
    }
    #endregion

    #region IncomingReverseConnectionGroupUpdateEventArgs Class

    /// <summary>
    /// Event data for a changed <see cref="IncomingReverseConnectionGroup"/>.
    /// </summary>
    public class IncomingReverseConnectionGroupUpdateEventArgs : EventArgs
    {

        /// <summary>
        /// Initializes a new instance of the <see cref="IncomingReverseConnectionGroupUpdateEventArgs"/> class.
        /// </summary>
        public IncomingReverseConnectionGroupUpdateEventArgs(IncomingReverseConnectionGroup group)
        {
            // The group is passed by reference, so handlers see its current state when they run,
            // not a snapshot.
            ConnectionGroup = group;
        }

        #region Public Properties
        /// <summary>
        /// Gets the connection group that changed.
        /// </summary>
        /// <value>The connection group.</value>
        public IncomingReverseConnectionGroup ConnectionGroup { get; }
        #endregion
    }
    #endregion
}
