// Stand-in for the UA SDK's client API types (the SDK is not available): connection states, user
// identities, browse settings and the event arguments the Session and Subscription raise.
using System;
using System.Collections.Generic;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// The connection states a Session reports.
    /// </summary>
    public enum ServerConnectionStatus
    {
        Disconnected,
        Connected,
        Connecting,
        ConnectionWarningWatchdogTimeout,
        ConnectionErrorClientReconnecting,
        ServerShutdownInProgress,
        ServerShutdown,
        SessionAutomaticallyRecreated,
        LicenseExpired
    }

    /// <summary>
    /// Which endpoint Connect(url, ...) chooses.
    /// </summary>
    public enum SecuritySelection
    {
        None,
        BestAvailable
    }

    /// <summary>
    /// What Disconnect does with the session's subscriptions.
    /// </summary>
    public enum SubscriptionCleanupPolicy
    {
        Delete,
        Keep
    }

    public enum UserIdentityType
    {
        Anonymous,
        UserName,
        Certificate,
        IssuedToken
    }

    /// <summary>
    /// The user a Session activates with.
    /// </summary>
    public class UserIdentity
    {
        public UserIdentityType IdentityType { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
    }

    /// <summary>
    /// The settings of a browse call.
    /// </summary>
    public class BrowseContext
    {
        public BrowseContext()
        {
            BrowseDirection = BrowseDirection.Forward;
            ReferenceTypeId = ReferenceTypeIds.HierarchicalReferences;
            IncludeSubtypes = true;
            ResultMask = (uint)BrowseResultMask.All;
        }

        public BrowseDirection BrowseDirection { get; set; }
        public NodeId ReferenceTypeId { get; set; }
        public bool IncludeSubtypes { get; set; }
        public uint NodeClassMask { get; set; }
        public uint ResultMask { get; set; }
        public uint MaxReferencesToReturn { get; set; }
    }

    public class ServerConnectionStatusUpdateEventArgs : EventArgs
    {
        public ServerConnectionStatusUpdateEventArgs(ServerConnectionStatus status)
        {
            Status = status;
        }

        public ServerConnectionStatus Status { get; private set; }
    }

    public delegate void ServerConnectionStatusUpdateEventHandler(Session sender, ServerConnectionStatusUpdateEventArgs e);

    /// <summary>
    /// One changed value of a monitored item.
    /// </summary>
    public class DataChange
    {
        public MonitoredItem MonitoredItem { get; internal set; }
        public DataValue Value { get; internal set; }
    }

    public class DataChangedEventArgs : EventArgs
    {
        public DataChangedEventArgs(IList<DataChange> dataChanges)
        {
            DataChanges = dataChanges;
        }

        public IList<DataChange> DataChanges { get; private set; }
    }

    public delegate void DataChangedEventHandler(Subscription subscription, DataChangedEventArgs e);

    public class SubscriptionStatusChangedEventArgs : EventArgs
    {
        public SubscriptionStatusChangedEventArgs(StatusCode status)
        {
            Status = status;
        }

        public StatusCode Status { get; private set; }
    }

    public delegate void SubscriptionStatusChangedEventHandler(Subscription subscription, SubscriptionStatusChangedEventArgs e);
}
