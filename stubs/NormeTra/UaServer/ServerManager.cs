// Stand-in for the UA SDK's server manager (the SDK is not available): builds the address space
// with the root node manager, lets the application add its node managers, and serves the loopback
// transport's services (endpoints, session, browse, read, write, subscriptions, history), routing values
// of configured variables to the node managers' Read and Write overrides.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NormeTra.Configuration;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    /// <summary>
    /// The server object an application starts with ApplicationInstance.Start.
    /// </summary>
    public class ServerManager : ServerBase
    {
        private const int CallbackTimeout = 10000;
        private readonly List<BaseNodeManager> m_nodeManagers = new List<BaseNodeManager>();
        private readonly Dictionary<LoopbackConnection, ServerSession> m_sessions = new Dictionary<LoopbackConnection, ServerSession>();
        private int m_lastSubscriptionId;

        internal AddressSpace AddressSpace { get; private set; }

        internal ServerHistory History { get; private set; }

        /// <summary>
        /// Builds the address space, starts the root node manager and then opens the listeners.
        /// </summary>
        public override void Start(ApplicationInstanceBase application)
        {
            if (application == null) throw new ArgumentNullException(nameof(application));

            m_application = application;
            AddressSpace = new AddressSpace(application.ApplicationUri);
            RootNodeManager root = new RootNodeManager(this);
            root.Startup();
            OnRootNodeManagerStarted(root);
            History = new ServerHistory(this);
            base.Start(application);
        }

        /// <summary>
        /// Called after the root node manager has started; the place to create the application's node managers.
        /// </summary>
        protected virtual void OnRootNodeManagerStarted(RootNodeManager nodeManager)
        {
        }

        /// <summary>
        /// Closes the listeners and sessions and shuts the node managers down.
        /// </summary>
        public void Stop()
        {
            Dispose(true);
            if (History != null) History.Dispose();

            lock (m_sessions)
            {
                foreach (ServerSession session in m_sessions.Values) session.Close();
                m_sessions.Clear();
            }

            BaseNodeManager[] nodeManagers;

            lock (m_nodeManagers)
            {
                nodeManagers = m_nodeManagers.ToArray();
            }

            foreach (BaseNodeManager nodeManager in nodeManagers.Reverse())
            {
                nodeManager.Shutdown();
                nodeManager.Dispose();
            }
        }

        internal void AddNodeManager(BaseNodeManager nodeManager)
        {
            lock (m_nodeManagers) m_nodeManagers.Add(nodeManager);
        }

        internal void RemoveNodeManager(BaseNodeManager nodeManager)
        {
            lock (m_nodeManagers) m_nodeManagers.Remove(nodeManager);
        }

        #region Read and Write
        /// <summary>
        /// Reads attributes; values of ExternalPolled variables come from their node manager's Read override.
        /// </summary>
        internal DataValue[] Read(RequestContext context, IList<ReadValueId> nodesToRead)
        {
            DataValue[] results = new DataValue[nodesToRead.Count];
            var external = new Dictionary<BaseNodeManager, Tuple<List<NodeAttributeOperationHandle>, List<ReadValueId>>>();

            for (int ii = 0; ii < nodesToRead.Count; ii++)
            {
                UaNode node = AddressSpace.Find(nodesToRead[ii].NodeId);

                if (node == null)
                {
                    results[ii] = new DataValue(StatusCodes.BadNodeIdUnknown);
                }
                else if (IsExternal(node, nodesToRead[ii].AttributeId))
                {
                    Collect(external, node, nodesToRead[ii], ii);
                }
                else
                {
                    results[ii] = AddressSpace.ReadAttribute(node, nodesToRead[ii].AttributeId);
                }
            }

            ReadCompleteEventHandler callback = (handle, data, value, doNotBlock) => Complete(data, handle, value);
            Dispatch(external, results, callback, (nm, transaction, handles, settings) => nm.CallRead(context, transaction, handles, settings));

            for (int ii = 0; ii < results.Length; ii++)
            {
                if (results[ii] == null) results[ii] = new DataValue(StatusCodes.BadTimeout);
                if (results[ii].ServerTimestamp == DateTime.MinValue) results[ii].ServerTimestamp = DateTime.UtcNow;
            }

            return results;
        }

        /// <summary>
        /// Writes values; values of ExternalPolled variables go to their node manager's Write override.
        /// </summary>
        internal StatusCode[] Write(RequestContext context, IList<WriteValue> nodesToWrite)
        {
            object[] results = new object[nodesToWrite.Count];
            var external = new Dictionary<BaseNodeManager, Tuple<List<NodeAttributeOperationHandle>, List<WriteValue>>>();

            for (int ii = 0; ii < nodesToWrite.Count; ii++)
            {
                UaNode node = AddressSpace.Find(nodesToWrite[ii].NodeId);

                if (node == null)
                {
                    results[ii] = (StatusCode)StatusCodes.BadNodeIdUnknown;
                }
                else if (IsExternal(node, nodesToWrite[ii].AttributeId))
                {
                    if ((node.AccessLevel & AccessLevels.CurrentWrite) == 0)
                    {
                        results[ii] = (StatusCode)StatusCodes.BadNotWritable;
                    }
                    else
                    {
                        Collect(external, node, nodesToWrite[ii], ii);
                    }
                }
                else
                {
                    results[ii] = AddressSpace.WriteValue(node, nodesToWrite[ii].AttributeId, nodesToWrite[ii].IndexRange, nodesToWrite[ii].Value);
                }
            }

            WriteCompleteEventHandler callback = (handle, data, status, doNotBlock) => Complete(data, handle, status);
            Dispatch(external, results, callback, (nm, transaction, handles, settings) => nm.CallWrite(context, transaction, handles, settings));

            StatusCode[] statuses = results.Select(r => r == null ? (StatusCode)StatusCodes.BadTimeout : (StatusCode)r).ToArray();

            // the history keeps whole values: a write of an index range is kept as the next sample reads it.
            for (int ii = 0; ii < statuses.Length; ii++)
            {
                if (statuses[ii].IsGood() && String.IsNullOrEmpty(nodesToWrite[ii].IndexRange))
                {
                    History.Record(AddressSpace.Find(nodesToWrite[ii].NodeId), nodesToWrite[ii].Value);
                }
            }

            return statuses;
        }

        private static bool IsExternal(UaNode node, uint attributeId)
        {
            return attributeId == Attributes.Value && node.Handle != null && node.Handle.HandleType == NodeHandleType.ExternalPolled;
        }

        private static void Collect<T>(Dictionary<BaseNodeManager, Tuple<List<NodeAttributeOperationHandle>, List<T>>> external, UaNode node, T setting, int index)
        {
            Tuple<List<NodeAttributeOperationHandle>, List<T>> operations;

            if (!external.TryGetValue(node.Handle.NodeManager, out operations))
            {
                external[node.Handle.NodeManager] = operations = Tuple.Create(new List<NodeAttributeOperationHandle>(), new List<T>());
            }

            operations.Item1.Add(new NodeAttributeOperationHandle { NodeHandle = node.Handle, AttributeId = Attributes.Value, Index = index });
            operations.Item2.Add(setting);
        }

        /// <summary>
        /// The results of one service call and the number of callbacks still outstanding.
        /// </summary>
        private sealed class Pending
        {
            public Array Results;
            public CountdownEvent Outstanding;
        }

        private static void Complete(object callbackData, NodeAttributeOperationHandle handle, object result)
        {
            Pending pending = (Pending)callbackData;
            pending.Results.SetValue(result, handle.Index);
            pending.Outstanding.Signal();
        }

        private static void Dispatch<T>(
            Dictionary<BaseNodeManager, Tuple<List<NodeAttributeOperationHandle>, List<T>>> external,
            Array results,
            Delegate callback,
            Action<BaseNodeManager, TransactionHandle, List<NodeAttributeOperationHandle>, List<T>> call)
        {
            foreach (var entry in external)
            {
                using (CountdownEvent outstanding = new CountdownEvent(entry.Value.Item1.Count))
                {
                    TransactionHandle transaction = new TransactionHandle { Callback = callback, CallbackData = new Pending { Results = results, Outstanding = outstanding } };
                    call(entry.Key, transaction, entry.Value.Item1, entry.Value.Item2);
                    outstanding.Wait(CallbackTimeout);
                }
            }
        }
        #endregion

        #region Services
        internal override void OnRequest(LoopbackConnection connection, LoopbackMessage request, LoopbackMessage response)
        {
            ServerSession session = GetSession(connection);

            switch (request.Service)
            {
                case LoopbackService.GetEndpoints:
                    request.ReadString();
                    List<EndpointDescription> endpoints = m_application.Endpoints.ToList();
                    response.Writer.Write(endpoints.Count);
                    endpoints.ForEach(response.WriteEndpoint);
                    return;

                case LoopbackService.FindServers:
                    request.ReadString();
                    response.Writer.Write(1);
                    response.WriteApplication(GetApplicationDescription());
                    return;

                case LoopbackService.ActivateSession:
                    // Only the token type is checked against the endpoints, and the user name is
                    // taken as given with no password or other credential check; under OPC UA, a
                    // server validates the identity token before it activates the session.
                    session.Activate((UserTokenType)request.Reader.ReadInt32(), request.ReadString(), m_application.Endpoints);
                    return;

                case LoopbackService.CloseSession:
                    session.Close();
                    return;
            }

            if (!session.IsActivated)
            {
                throw new StatusException(StatusCodes.BadSessionNotActivated, "The session is not activated.");
            }

            switch (request.Service)
            {
                case LoopbackService.Browse:
                case LoopbackService.BrowseNext:
                    session.Browse(request, response);
                    return;

                case LoopbackService.Read:
                    // The client's maxAge is read only to skip it, so every value here is read
                    // anew; an OPC UA server may instead answer from a cached value that is no
                    // older than maxAge.
                    request.Reader.ReadDouble();
                    TimestampsToReturn timestamps = (TimestampsToReturn)request.Reader.ReadInt32();
                    ReadValueId[] nodesToRead = new ReadValueId[request.Reader.ReadInt32()];
                    for (int ii = 0; ii < nodesToRead.Length; ii++) nodesToRead[ii] = request.ReadReadValueId();
                    DataValue[] values = Read(session.Context, nodesToRead);
                    response.Writer.Write(values.Length);
                    foreach (DataValue value in values) response.WriteDataValue(ApplyTimestamps(value, timestamps));
                    return;

                case LoopbackService.Write:
                    WriteValue[] nodesToWrite = new WriteValue[request.Reader.ReadInt32()];
                    for (int ii = 0; ii < nodesToWrite.Length; ii++) nodesToWrite[ii] = request.ReadWriteValue();
                    StatusCode[] results = Write(session.Context, nodesToWrite);
                    response.Writer.Write(results.Length);
                    foreach (StatusCode result in results) response.Writer.Write(result.Code);
                    return;

                case LoopbackService.Call:
                    List<Variant> outputArguments = Call(session.Context, request);
                    response.Writer.Write(outputArguments.Count);
                    outputArguments.ForEach(argument => response.WriteValue(argument.Value));
                    return;

                case LoopbackService.HistoryReadRaw:
                    History.ReadRaw(request, response);
                    return;

                case LoopbackService.CreateSubscription:
                    ServerSubscription subscription = new ServerSubscription(this, session, (uint)Interlocked.Increment(ref m_lastSubscriptionId));
                    subscription.Modify(request, response);
                    session.Subscriptions[subscription.Id] = subscription;
                    return;

                default:
                    session.FindSubscription(request.Reader.ReadUInt32()).Process(request, response);
                    return;
            }
        }

        /// <summary>
        /// Call (object, method, input arguments): the node manager of the method runs it; a bad result is thrown.
        /// </summary>
        private List<Variant> Call(RequestContext context, LoopbackMessage request)
        {
            NodeId objectId = request.ReadNodeId();
            NodeId methodId = request.ReadNodeId();
            List<Variant> inputArguments = new List<Variant>();
            for (int count = request.Reader.ReadInt32(); count > 0; count--) inputArguments.Add(new Variant(request.ReadValue()));

            UaNode method = AddressSpace.Find(methodId);

            if (AddressSpace.Find(objectId) == null || method == null || method.NodeClass != NodeClass.Method || method.NodeManager == null)
            {
                throw new StatusException(StatusCodes.BadMethodInvalid, "No method " + methodId + " of " + objectId + ".");
            }

            List<Variant> outputArguments = new List<Variant>();
            StatusCode status = method.NodeManager.CallMethod(context, objectId, methodId, inputArguments, outputArguments);

            if (status.IsBad())
            {
                throw new StatusException(status, "The method " + methodId + " returned " + status + ".");
            }

            return outputArguments;
        }

        internal static DataValue ApplyTimestamps(DataValue value, TimestampsToReturn timestamps)
        {
            if (timestamps == TimestampsToReturn.Server || timestamps == TimestampsToReturn.Neither) value.SourceTimestamp = DateTime.MinValue;
            if (timestamps == TimestampsToReturn.Source || timestamps == TimestampsToReturn.Neither) value.ServerTimestamp = DateTime.MinValue;
            return value;
        }

        private ApplicationDescription GetApplicationDescription()
        {
            ApplicationDescription description = new ApplicationDescription
            {
                ApplicationUri = m_application.ApplicationUri,
                ProductUri = m_application.ProductUri,
                ApplicationName = new LocalizedText(m_application.ApplicationName),
                ApplicationType = ApplicationType.Server,
                DiscoveryUrls = new StringCollection()
            };

            description.DiscoveryUrls.AddRange(m_application.Endpoints.Select(e => e.EndpointUrl).Distinct());
            return description;
        }

        private ServerSession GetSession(LoopbackConnection connection)
        {
            lock (m_sessions)
            {
                ServerSession session;

                if (!m_sessions.TryGetValue(connection, out session))
                {
                    m_sessions[connection] = session = new ServerSession(this, connection);
                    connection.Closed += c =>
                    {
                        lock (m_sessions) m_sessions.Remove(c);
                        session.Close();
                    };
                }

                return session;
            }
        }
        #endregion
    }
}
