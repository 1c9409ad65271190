// Stand-in for the UA SDK's server base class (the SDK itself is not available): keeps the
// application, its message context and licence, runs the request queue and opens one loopback
// transport listener (stubs/NormeTra/Transport) per endpoint URL of the started application.
using System;
using System.Collections.Generic;

namespace NormeTra.UaBase
{
    /// <summary>
    /// The base of every server object that ApplicationInstanceBase.Start starts.
    /// </summary>
    public class ServerBase : IDisposable
    {
        protected ApplicationInstanceBase m_application;
        protected MessageContext m_messageContext;
        protected ApplicationLicense m_license;
        protected List<ITransportListener> m_listeners;

        /// <summary>
        /// Gets the application the server was started with.
        /// </summary>
        public ApplicationInstanceBase Application
        {
            get { return m_application; }
        }

        /// <summary>
        /// Gets the message context of the server.
        /// </summary>
        protected MessageContext MessageContext
        {
            get { return m_messageContext; }
        }

        /// <summary>
        /// Gets the queue that runs requests and callbacks of the server.
        /// </summary>
        public ApplicationThreadPool ThreadPool { get; private set; }

        /// <summary>
        /// Creates the request queue of the server.
        /// </summary>
        protected void InitializeRequestQueue(ApplicationInstanceBase application)
        {
            ThreadPool = application.ThreadPool ?? new ApplicationThreadPool();
        }

        /// <summary>
        /// Looks for the SDK licence of the server.
        /// </summary>
        internal virtual void FindSdkLicense()
        {
        }

        /// <summary>
        /// Starts the server: opens a listener for every endpoint URL of the application and records
        /// each endpoint's status in the application.
        /// </summary>
        public virtual void Start(ApplicationInstanceBase application)
        {
            if (application == null) throw new ArgumentNullException(nameof(application));

            m_application = application;
            FindSdkLicense();
            m_messageContext = application.GetServerMessageContext();
            InitializeRequestQueue(application);
            m_listeners = new List<ITransportListener>();

            Dictionary<string, StatusCode> opened = new Dictionary<string, StatusCode>();

            foreach (EndpointDescription endpoint in application.Endpoints ?? new List<EndpointDescription>())
            {
                Uri url = new Uri(endpoint.EndpointUrl);
                string key = url.Port.ToString();
                StatusCode status;

                if (!opened.TryGetValue(key, out status))
                {
                    try
                    {
                        UaTcpTransportListener listener = new UaTcpTransportListener();
                        listener.Open(url, new TransportListenerSettings { MessageContext = m_messageContext, RequestHandler = OnRequest });
                        m_listeners.Add(listener);
                        status = StatusCodes.Good;
                    }
                    catch (Exception e)
                    {
                        status = new StatusCode(e);
                    }

                    opened[key] = status;
                }

                application.SetEndpointStatus(endpoint, status);
            }
        }

        /// <summary>
        /// Processes one request that arrived on a listener of this server.
        /// </summary>
        internal virtual void OnRequest(LoopbackConnection connection, LoopbackMessage request, LoopbackMessage response)
        {
            throw new StatusException(StatusCodes.BadServiceUnsupported);
        }

        /// <summary>
        /// Closes the listeners.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Closes the listeners.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing && m_listeners != null)
            {
                foreach (ITransportListener listener in m_listeners)
                {
                    listener.Close();
                    listener.Dispose();
                }

                m_listeners.Clear();
            }
        }
    }
}
