// Stand-in for the missing NormeTra UA SDK: stack plumbing used by 018 (MessageContext, the stack's
// EndpointConfiguration, ApplicationThreadPool, IProtocolFactory/DefaultProtocolFactory and the reverse connect
// interfaces that ReverseConnectManager implements).
using System;
using System.Collections.Generic;
using NormeTra.UaSchema;

namespace NormeTra.UaBase
{
    #region EndpointConfiguration Class
    /// <summary>
    /// The transport limits of the stack.
    /// </summary>
    public class EndpointConfiguration : ICloneable
    {
        /// <summary>
        /// How long a request may take, in milliseconds.
        /// </summary>
        public int OperationTimeout { get; set; }

        /// <summary>
        /// The largest message, in bytes.
        /// </summary>
        public int MaxMessageSize { get; set; }

        /// <summary>
        /// Sets the default limits.
        /// </summary>
        public void SetDefaults()
        {
            OperationTimeout = 120000;
            MaxMessageSize = 4 * 1024 * 1024;
        }

        /// <summary>
        /// Takes the limits that the transport settings set (non-zero values).
        /// </summary>
        public void Update(TransportSettings settings)
        {
            if (settings == null)
            {
                return;
            }

            if (settings.OperationTimeout > 0)
            {
                OperationTimeout = settings.OperationTimeout;
            }

            if (settings.MaxMessageSize > 0)
            {
                MaxMessageSize = settings.MaxMessageSize;
            }
        }

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
    #endregion

    #region MessageContext Class
    /// <summary>
    /// What the channels need to encode messages: the limits, the known types and the namespace and server tables.
    /// </summary>
    public class MessageContext
    {
        public MessageContext(EndpointConfiguration configuration)
        {
            Configuration = configuration;
            NamespaceUris = new StringCollection();
            ServerUris = new StringCollection();
        }

        public EndpointConfiguration Configuration { get; private set; }

        public EncodeableFactory Factory { get; set; }

        public StringCollection NamespaceUris { get; set; }

        public StringCollection ServerUris { get; set; }
    }
    #endregion

    #region ApplicationThreadPool Class
    /// <summary>
    /// Runs the application's queued work.
    /// </summary>
    public class ApplicationThreadPool
    {
        /// <summary>
        /// Runs the callback on a pool thread with the state and Good; if the work cannot be queued, the callback
        /// runs at once with the error.
        /// </summary>
        public void Queue(object state, Action<object, StatusCode> callback)
        {
            try
            {
                System.Threading.ThreadPool.QueueUserWorkItem(unused => callback(state, StatusCodes.Good));
            }
            catch (Exception e)
            {
                callback(state, new StatusCode(e, StatusCodes.BadInternalError, "Could not queue work."));
            }
        }
    }
    #endregion

    #region Protocol Factory
    /// <summary>
    /// Knows the transport protocols of the application.
    /// </summary>
    public interface IProtocolFactory
    {
        /// <summary>
        /// Sets the transport profile of an endpoint from the scheme of its URL.
        /// </summary>
        void SetTransportProfile(ApplicationInstanceBase application, EndpointDescription endpoint);

        /// <summary>
        /// Returns the settings of a listener for a transport profile and URL.
        /// </summary>
        object CreateListenerSettings(ApplicationInstanceBase application, string transportProfileUri, Uri url);
    }

    /// <summary>
    /// The opc.tcp protocol (UA TCP binary).
    /// </summary>
    public class DefaultProtocolFactory : IProtocolFactory
    {
        public const string UaTcpTransport = "http://opcfoundation.org/UA-Profile/Transport/uatcp-uasc-uabinary";

        public void SetTransportProfile(ApplicationInstanceBase application, EndpointDescription endpoint)
        {
            Uri url;

            if (Uri.TryCreate(endpoint.EndpointUrl, UriKind.Absolute, out url) && url.Scheme == "opc.tcp")
            {
                endpoint.TransportProfileUri = UaTcpTransport;
                return;
            }

            throw new StatusException(StatusCodes.BadTcpEndpointUrlInvalid, "Transport not supported: {0}", endpoint.EndpointUrl);
        }

        public object CreateListenerSettings(ApplicationInstanceBase application, string transportProfileUri, Uri url)
        {
            if (transportProfileUri != UaTcpTransport)
            {
                throw new StatusException(StatusCodes.BadServiceUnsupported, "Transport profile not supported: {0}", transportProfileUri);
            }

            return application.DefaultEndpointConfiguration.Clone();
        }
    }
    #endregion

    #region Reverse Connect Interfaces
    /// <summary>
    /// Gives access to the groups of incoming reverse connections.
    /// </summary>
    public interface IIncomingReverseConnectionManager
    {
        IEnumerable<IncomingReverseConnectionGroup> IncomingReverseConnections { get; }

        bool TryGetConnectionGroup(string endpointUrl, out IncomingReverseConnectionGroup connectionGroup);

        IncomingReverseConnectionGroup GetConnectionGroup(string endpointUrl);
    }

    /// <summary>
    /// Raises the events of incoming reverse connections.
    /// </summary>
    public interface IIncomingReverseConnectionEvent
    {
        event EventHandler<IncomingReverseConnectionGroupUpdateEventArgs> IncomingConnectionOpened;

        event EventHandler<IncomingReverseConnectionGroupUpdateEventArgs> IncomingConnectionClosed;
    }
    #endregion
}
